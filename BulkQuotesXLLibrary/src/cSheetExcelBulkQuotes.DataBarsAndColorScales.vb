' Adds Excel conditional formatting to a named range on a named sheet of MyExcel: a gradient data
' bar in a caller-chosen colour, or a three-colour scale with fixed colours. Both routines add the
' rule, move it to first priority so that it becomes FormatConditions(1), and then set it up
' through that index. Errors are shown in a message box instead of being thrown. A helper searches
' the first row of a 2-D array for the column whose text matches a fixed ticker.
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
    ''' Adds a data bar to the named range on the named sheet, coloured BarColor, spanning the
    ''' range's lowest to highest value. Any error is shown in a message box and not rethrown, so the
    ''' caller carries on.
    ''' </summary>
    Private Shared Sub AddDataBar(ByRef SheetName As String, ByRef RangeName As String, ByRef BarColor As Integer)
        Try
            Dim DataRange As Excel.Range
            Dim NewRule As Integer

            DataRange = CType(MyExcel.Worksheets(SheetName).Range(RangeName), Excel.Range)

            NewRule = 0
            With DataRange
                .FormatConditions.AddDatabar()
                ' The new bar is taken to be the last rule, so Count gives its index until
                ' SetFirstPriority moves it.
                NewRule = .FormatConditions.Count
                .FormatConditions(NewRule).ShowValue = True
                .FormatConditions(NewRule).SetFirstPriority()
                ' After SetFirstPriority the new bar is at index 1, so NewRule and the literal 1
                ' both point at it. Without this reset, later settings could land on an older rule
                ' already on the range.
                NewRule = 1
                With .FormatConditions(1)
                    ' Bar length is scaled from the range's own minimum to its maximum. The
                    ' smallest value gets the shortest bar and the largest a full bar.
                    .MinPoint.Modify(newtype:=Excel.XlConditionValueTypes.xlConditionValueLowestValue)
                    .MaxPoint.Modify(newtype:=Excel.XlConditionValueTypes.xlConditionValueHighestValue)
                End With
                With .FormatConditions(1).BarColor
                    .Color = BarColor
                    .TintAndShade = 0
                End With
                .FormatConditions(NewRule).BarFillType = Excel.XlDataBarFillType.xlDataBarFillGradient
                .FormatConditions(NewRule).Direction = Excel.Constants.xlContext
                .FormatConditions(NewRule).NegativeBarFormat.ColorType = Excel.XlDataBarNegativeColorType.xlDataBarColor
                .FormatConditions(NewRule).BarBorder.Type = Excel.XlDataBarBorderType.xlDataBarBorderSolid
                .FormatConditions(NewRule).NegativeBarFormat.BorderColorType = Excel.XlDataBarNegativeColorType.xlDataBarColor
                With .FormatConditions(NewRule).BarBorder.Color
                    .Color = BarColor
                    .TintAndShade = 0
                End With
                .FormatConditions(NewRule).AxisPosition = Excel.XlDataBarAxisPosition.xlDataBarAxisAutomatic
                With .FormatConditions(1).AxisColor
                    ' Excel packs colours with red in the low byte, so 0 is black (the axis) and
                    ' 255 is pure red. Negative bars and their borders are therefore red, whatever
                    ' BarColor is.
                    .Color = 0
                    .TintAndShade = 0
                End With
                With .FormatConditions(NewRule).NegativeBarFormat.Color
                    .Color = 255
                    .TintAndShade = 0
                End With
                With .FormatConditions(NewRule).NegativeBarFormat.BorderColor
                    .Color = 255
                    .TintAndShade = 0
                End With
            End With
            DataRange = Nothing
        Catch ex As Exception
            ' Only the message is reported, and the sub then returns normally. Any rule added
            ' before the failure stays on the range.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, m_ERRORASTITLE)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a three-point colour scale to the named range and gives it top priority. Point 1 is the
    ''' lowest value, point 2 the 50th percentile and point 3 the highest value.
    ''' </summary>
    Private Shared Sub AddThreeColorScale(ByRef SheetName As String, ByRef RangeName As String)
        Try
            Dim DataRange As Excel.Range
            Dim NewRule As Integer

            DataRange = CType(MyExcel.Worksheets(SheetName).Range(RangeName), Excel.Range)

            NewRule = 0
            With DataRange
                NewRule = 1
                .FormatConditions.AddColorScale(colorScaleType:=3)
                ' The new scale is the last rule; first priority moves it to index 1.
                .FormatConditions(.FormatConditions.Count).SetFirstPriority()
                .FormatConditions(NewRule).ColorScaleCriteria(1).Type = Excel.XlConditionValueTypes.xlConditionValueLowestValue
                With .FormatConditions(NewRule).ColorScaleCriteria(1).FormatColor
                    .Color = &H7BBE63
                    .TintAndShade = 0
                End With
                .FormatConditions(NewRule).ColorScaleCriteria(2).Type = Excel.XlConditionValueTypes.xlConditionValuePercentile
                ' With the Percentile type, 50 puts the middle colour at the median of the range.
                .FormatConditions(NewRule).ColorScaleCriteria(2).Value = 50
                With .FormatConditions(NewRule).ColorScaleCriteria(2).FormatColor
                    .Color = &H84EBFF
                    .TintAndShade = 0
                End With
                .FormatConditions(NewRule).ColorScaleCriteria(3).Type = Excel.XlConditionValueTypes.xlConditionValueHighestValue
                With .FormatConditions(NewRule).ColorScaleCriteria(3).FormatColor
                    .Color = &H6B69F8
                    .TintAndShade = 0
                End With
            End With
            DataRange = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, m_ERRORASTITLE)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first column index whose row-0 text equals "TSLA", ignoring case, or -1 if none
    ''' does. The array's first dimension must include index 0, and each scanned cell must be
    ''' non-Nothing, because ToString is called on it.
    ''' </summary>
    Private Shared Function FindTickerColumn(ByVal Values(,) As Object) As Integer
        FindTickerColumn = -1
        Dim Count01 As Integer

        ' The bounds come from dimension 2, so any lower bound works. For example, headers
        ' "Date","tsla","TSLA" at 0..2 give 1.
        For Count01 = LBound(Values, 2) To UBound(Values, 2)
            If StrComp(Values(0, Count01).ToString, "TSLA", CompareMethod.Text) = 0 Then
                FindTickerColumn = Count01
                ' If the ticker appears more than once, the first match wins.
                Exit For
            End If
        Next
    End Function


End Class
