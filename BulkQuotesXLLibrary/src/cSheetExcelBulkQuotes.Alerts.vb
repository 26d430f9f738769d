' Applies Excel conditional formatting to worksheet ranges and converts numbers in an array to
' alert entries. Three shared routines each take a Range ByRef, build format conditions through
' Excel interop, then set the caller's variable to Nothing. Their errors are shown in a message
' box and not rethrown. The data bar routine keeps any existing conditions and relies on moving
' its bar to first priority, while the two filter routines delete all conditions first so that
' fixed indexes address the rules they add. ConvertMatrixData rewrites one row or column of an
' array in place, picking an entry of BulkQuotesXLManager.ArrayAlertFunctions by comparing each
' number with two thresholds.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Partial Public Class cSheetExcelBulkQuotes

    ''' <summary>
    ''' Adds a gradient data bar to the range without removing conditions already there. Because
    ''' targetRange is ByRef, clearing it at the end also clears the caller's variable.
    ''' </summary>
    Private Shared Sub FormatConditionsRange(ByRef targetRange As Microsoft.Office.Interop.Excel.Range)
        Try
            Dim conditionIndex As Integer = 0
            With targetRange
                conditionIndex = 1
                .FormatConditions.AddDatabar()
                ' The new data bar is the last condition until first priority moves it to index 1.
                .FormatConditions(.FormatConditions.Count).ShowValue = True
                .FormatConditions(.FormatConditions.Count).SetFirstPriority()
                ' After SetFirstPriority the data bar sits at index 1, so conditionIndex 1
                ' addresses it however many conditions existed before.
                With .FormatConditions(conditionIndex)
                    ' Min and max follow the lowest and highest cell values, so the bar lengths
                    ' rescale whenever the data changes.
                    .MinPoint.Modify(NewType:=XlConditionValueTypes.xlConditionValueLowestValue)
                    .MaxPoint.Modify(NewType:=XlConditionValueTypes.xlConditionValueHighestValue)
                End With
                With .FormatConditions(conditionIndex).BarColor
                    .Color = 5287936
                    .TintAndShade = 0
                End With
                With .FormatConditions(conditionIndex)
                    .BarFillType = XlDataBarFillType.xlDataBarFillGradient
                    .Direction = Excel.Constants.xlContext
                    ' The negative-bar fill uses a color of its own, set below to a separate value
                    ' from the positive bar color.
                    .NegativeBarFormat.ColorType = XlDataBarNegativeColorType.xlDataBarColor
                    .BarBorder.Type = XlDataBarBorderType.xlDataBarBorderNone
                    .AxisPosition = XlDataBarAxisPosition.xlDataBarAxisAutomatic
                    With .AxisColor
                        .Color = 0
                        .TintAndShade = 0
                    End With
                    With .NegativeBarFormat.Color
                        .Color = 255
                        .TintAndShade = 0
                    End With
                End With
            End With
            targetRange = Nothing
            ' DoEvents lets the Windows Forms message loop process pending messages before
            ' returning.
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        Catch ex As Exception
            ' Any interop failure is reported to the user and swallowed, so the caller gets no
            ' signal that formatting stopped part way.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Marks cells whose value equals "-" or "+" with a vertical three-stop gradient that has the
    ''' theme's Dark1 color at both edges and a different color at the midpoint for each sign.
    ''' </summary>
    Private Shared Sub SetAutoFilterAlert(ByRef targetRange As Microsoft.Office.Interop.Excel.Range)
        Try
            Dim conditionIndex As Integer = 0
            With targetRange
                conditionIndex = 1
                .HorizontalAlignment = Excel.Constants.xlRight

                ' Deleting every condition first is what makes indexes 1 and 2 below refer to the
                ' "-" and "+" rules added here.
                .FormatConditions.Delete()
                .FormatConditions.Add(XlFormatConditionType.xlCellValue, XlFormatConditionOperator.xlEqual, "-")

                With .FormatConditions(1).Interior
                    .Pattern = XlPattern.xlPatternLinearGradient
                    .Gradient.Degree = 90
                    ' Clearing the default stops leaves exactly the three stops added next, at
                    ' positions 0, 0.5 and 1.
                    .Gradient.ColorStops.Clear()
                End With

                With .FormatConditions(1).Interior.Gradient.ColorStops.Add(0)
                    .ThemeColor = XlThemeColor.xlThemeColorDark1
                    .TintAndShade = 0
                End With

                With .FormatConditions(1).Interior.Gradient.ColorStops.Add(0.5)
                    .Color = 5287936
                    .TintAndShade = 0
                End With

                With .FormatConditions(1).Interior.Gradient.ColorStops.Add(1)
                    .ThemeColor = XlThemeColor.xlThemeColorDark1
                    .TintAndShade = 0
                End With

                .FormatConditions.Add(XlFormatConditionType.xlCellValue, XlFormatConditionOperator.xlEqual, "+")

                ' The "+" rule repeats the "-" layout and differs only in its midpoint color.
                With .FormatConditions(2).Interior
                    .Pattern = XlPattern.xlPatternLinearGradient
                    .Gradient.Degree = 90
                    .Gradient.ColorStops.Clear()
                End With

                With .FormatConditions(2).Interior.Gradient.ColorStops.Add(0)
                    .ThemeColor = XlThemeColor.xlThemeColorDark1
                    .TintAndShade = 0
                End With

                With .FormatConditions(2).Interior.Gradient.ColorStops.Add(0.5)
                    .Color = 255
                    .TintAndShade = 0
                End With

                With .FormatConditions(2).Interior.Gradient.ColorStops.Add(1)
                    .ThemeColor = XlThemeColor.xlThemeColorDark1
                    .TintAndShade = 0
                End With
            End With
            targetRange = Nothing
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Colors cells whose text contains one of four BulkQuotesXLManager marker strings, with one
    ''' fill color per marker.
    ''' </summary>
    Private Shared Sub SetAutoFilterProfitunity(ByRef targetRange As Microsoft.Office.Interop.Excel.Range)
        Try
            With targetRange
                ' After the delete, each Add lands at the next index, so indexes 1 to 4 follow the
                ' order of the Add calls.
                .FormatConditions.Delete()
                .FormatConditions.Add(Type:=XlFormatConditionType.xlTextString, String:=BulkQuotesXLManager.textBillWilliamsProfitunity_Squat, TextOperator:=XlContainsOperator.xlContains)
                With .FormatConditions(1).Interior
                    .PatternColorIndex = Excel.Constants.xlAutomatic
                    .Color = 255
                    .TintAndShade = 0
                End With
                .FormatConditions.Add(Type:=XlFormatConditionType.xlTextString, String:=BulkQuotesXLManager.textBillWilliamsProfitunity_Green, TextOperator:=XlContainsOperator.xlContains)
                With .FormatConditions(2).Interior
                    .PatternColorIndex = Excel.Constants.xlAutomatic
                    .Color = 65280
                    .TintAndShade = 0
                End With
                .FormatConditions.Add(Type:=XlFormatConditionType.xlTextString, String:=BulkQuotesXLManager.textBillWilliamsProfitunity_Fake, TextOperator:=XlContainsOperator.xlContains)
                With .FormatConditions(3).Interior
                    .PatternColorIndex = Excel.Constants.xlAutomatic
                    .Color = 15773696
                    .TintAndShade = 0
                End With
                .FormatConditions.Add(Type:=XlFormatConditionType.xlTextString, String:=BulkQuotesXLManager.textBillWilliamsProfitunity_Fade, TextOperator:=XlContainsOperator.xlContains)
                With .FormatConditions(4).Interior
                    .PatternColorIndex = Excel.Constants.xlAutomatic
                    .Color = 49407
                    .TintAndShade = 0
                End With
                ' Clearing the variable inside the With block is harmless because With keeps its
                ' own reference to the range until End With.
                targetRange = Nothing
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Replaces numbers in one line of a 2-D array with entries of ArrayAlertFunctions chosen by
    ''' two thresholds. The thresholds are only read, even though they are passed ByRef.
    ''' </summary>
    Private Shared Sub ConvertMatrixData(ByRef dataArray(,) As Object, ByRef sLowLevel As Double, ByRef sHighLevel As Double, ByVal verticalArray As Boolean)
        Dim h As Integer, v As Integer
        ' True walks the first row (index 0 of dimension 1) across dimension 2. False walks the
        ' first column. Index 0 must exist in the fixed dimension, or the access throws.
        If verticalArray Then
            For h = LBound(dataArray, 2) To UBound(dataArray, 2)
                ' Nothing and non-numeric values are left as they are.
                If dataArray(0, h) Is Nothing Then Continue For
                If IsNumeric(dataArray(0, h)) Then
                    ' With low 10 and high 20, 15 becomes ArrayAlertFunctions(0), 10 or 5 becomes
                    ' (1), and 20 or 25 becomes (2). If low is not below high, this test can never
                    ' pass, and values at or below low take (1) before the high test is reached.
                    If sLowLevel < CDbl(dataArray(0, h)) And CDbl(dataArray(0, h)) < sHighLevel Then
                        dataArray(0, h) = BulkQuotesXLManager.ArrayAlertFunctions(0)
                    ElseIf CDbl(dataArray(0, h)) <= sLowLevel Then
                        dataArray(0, h) = BulkQuotesXLManager.ArrayAlertFunctions(1)
                    ElseIf CDbl(dataArray(0, h)) >= sHighLevel Then
                        dataArray(0, h) = BulkQuotesXLManager.ArrayAlertFunctions(2)
                    End If
                End If
            Next h
        Else
            For v = LBound(dataArray, 1) To UBound(dataArray, 1)
                If dataArray(v, 0) Is Nothing Then Continue For
                If IsNumeric(dataArray(v, 0)) Then
                    ' Same three-way choice as the row branch, applied down the column.
                    If sLowLevel < CDbl(dataArray(v, 0)) And CDbl(dataArray(v, 0)) < sHighLevel Then
                        dataArray(v, 0) = BulkQuotesXLManager.ArrayAlertFunctions(0)
                    ElseIf CDbl(dataArray(v, 0)) <= sLowLevel Then
                        dataArray(v, 0) = BulkQuotesXLManager.ArrayAlertFunctions(1)
                    ElseIf CDbl(dataArray(v, 0)) >= sHighLevel Then
                        dataArray(v, 0) = BulkQuotesXLManager.ArrayAlertFunctions(2)
                    End If
                End If
            Next v
        End If
    End Sub

End Class
