Imports Microsoft.Office.Interop
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports BulkQuotesXLLibrary.MyExcelProperties
Imports System.ServiceModel
Imports System.ServiceModel.Description

Partial Public Class cSheetExcelBulkQuotes

    ' Title of the message boxes that report a formatting error.
    Private Const m_ERRORASTITLE As String = "Error"

    ''' <summary>
    ''' Adds a data bar to the named range on the named sheet, coloured pqpCol, spanning the range's
    ''' lowest to highest value. Any error is shown in a message box and not rethrown, so the caller
    ''' carries on.
    ''' </summary>
    Private Shared Sub pqpDTSQ(ByRef pqpSheet As String, ByRef pqpTDS As String, ByRef pqpCol As Integer)
        Try
            Dim DataSQ As Excel.Range
            Dim NewRuleDTSQ As Integer

            DataSQ = CType(MyExcel.Worksheets(pqpSheet).Range(pqpTDS), Excel.Range)

            NewRuleDTSQ = 0
            With DataSQ
                .FormatConditions.AddDatabar()
                ' The new rule is the last one in the collection, so Count gives its index.
                NewRuleDTSQ = .FormatConditions.Count
                .FormatConditions(NewRuleDTSQ).ShowValue = True
                .FormatConditions(NewRuleDTSQ).SetFirstPriority()
                ' SetFirstPriority moves the new rule to index 1, which is why index 1 is used
                ' from here on.
                NewRuleDTSQ = 1
                With .FormatConditions(1)
                    ' Bar length scales from the range's lowest to its highest value rather than
                    ' from zero.
                    .MinPoint.Modify(newtype:=Excel.XlConditionValueTypes.xlConditionValueLowestValue)
                    .MaxPoint.Modify(newtype:=Excel.XlConditionValueTypes.xlConditionValueHighestValue)
                End With
                With .FormatConditions(1).BarColor
                    .Color = pqpCol
                    .TintAndShade = 0
                End With
                .FormatConditions(NewRuleDTSQ).BarFillType = Excel.XlDataBarFillType.xlDataBarFillGradient
                .FormatConditions(NewRuleDTSQ).Direction = Excel.Constants.xlContext
                .FormatConditions(NewRuleDTSQ).NegativeBarFormat.ColorType = Excel.XlDataBarNegativeColorType.xlDataBarColor
                .FormatConditions(NewRuleDTSQ).BarBorder.Type = Excel.XlDataBarBorderType.xlDataBarBorderSolid
                .FormatConditions(NewRuleDTSQ).NegativeBarFormat.BorderColorType = Excel.XlDataBarNegativeColorType.xlDataBarColor
                With .FormatConditions(NewRuleDTSQ).BarBorder.Color
                    .Color = pqpCol
                    .TintAndShade = 0
                End With
                .FormatConditions(NewRuleDTSQ).AxisPosition = Excel.XlDataBarAxisPosition.xlDataBarAxisAutomatic
                With .FormatConditions(1).AxisColor
                    .Color = 0
                    .TintAndShade = 0
                End With
                With .FormatConditions(NewRuleDTSQ).NegativeBarFormat.Color
                    .Color = 255
                    .TintAndShade = 0
                End With
                With .FormatConditions(NewRuleDTSQ).NegativeBarFormat.BorderColor
                    .Color = 255
                    .TintAndShade = 0
                End With
            End With
            DataSQ = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, m_ERRORASTITLE)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a three-colour scale to the named range. Errors are shown in a message box and not
    ''' rethrown.
    ''' </summary>
    Private Shared Sub pqpDTS(ByRef pqpSheet As String, ByRef pqpTDS As String)
        Try
            Dim DataSQ As Excel.Range
            Dim NewRuleDTSQ As Integer

            DataSQ = CType(MyExcel.Worksheets(pqpSheet).Range(pqpTDS), Excel.Range)

            NewRuleDTSQ = 0
            With DataSQ
                NewRuleDTSQ = 1
                ' A value of 3 gives a three-point scale with low, middle and high criteria.
                .FormatConditions.AddColorScale(colorScaleType:=3)
                ' The new scale is the last rule; first priority moves it to index 1.
                .FormatConditions(.FormatConditions.Count).SetFirstPriority()
                .FormatConditions(NewRuleDTSQ).ColorScaleCriteria(1).Type = Excel.XlConditionValueTypes.xlConditionValueLowestValue
                With .FormatConditions(NewRuleDTSQ).ColorScaleCriteria(1).FormatColor
                    .Color = &H7BBE63
                    .TintAndShade = 0
                End With
                ' The middle colour sits at the 50th percentile, for example 50 for the values 10,
                ' 50 and 90.
                .FormatConditions(NewRuleDTSQ).ColorScaleCriteria(2).Type = Excel.XlConditionValueTypes.xlConditionValuePercentile
                .FormatConditions(NewRuleDTSQ).ColorScaleCriteria(2).Value = 50
                With .FormatConditions(NewRuleDTSQ).ColorScaleCriteria(2).FormatColor
                    .Color = &H84EBFF
                    .TintAndShade = 0
                End With
                .FormatConditions(NewRuleDTSQ).ColorScaleCriteria(3).Type = Excel.XlConditionValueTypes.xlConditionValueHighestValue
                With .FormatConditions(NewRuleDTSQ).ColorScaleCriteria(3).FormatColor
                    .Color = &H6B69F8
                    .TintAndShade = 0
                End With
            End With
            DataSQ = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, m_ERRORASTITLE)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first column in row 0 whose text matches the ticker literal, ignoring case, or
    ''' -1 if none does.
    ''' </summary>
    Private Shared Function pqpSL(ByVal pqpValues(,) As Object) As Integer
        pqpSL = -1
        Dim Count01 As Integer

        For Count01 = LBound(pqpValues, 2) To UBound(pqpValues, 2)
            If StrComp(pqpValues(0, Count01).ToString, "TSLA", CompareMethod.Text) = 0 Then
                pqpSL = Count01
                Exit For
            End If
        Next
    End Function


End Class
