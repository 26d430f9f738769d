' Writes a two-dimensional array into a named worksheet range, with an optional title, colour
' scheme, borders and column fit, and keeps one shared chart reference. WriteTableToSheet works
' out the target addresses first, then writes the values, and only after that applies the name and
' formatting to that same range. The chart field is touched only through GetChart and SetChart, so
' every caller in the process sees the same chart.
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports Microsoft.Office.Core
Imports System.Drawing
Imports VB = Microsoft.VisualBasic

Partial Public Class cSheetExcelBulkQuotes
    ''' <summary>
    ''' Shared across all instances, so the most recent SetChart call decides what GetChart returns.
    ''' </summary>
    Private Shared m_Chart As Microsoft.Office.Interop.Excel.Chart

    ''' <summary>
    ''' Returns True only when every step finishes. Any exception is shown in a message box, and the
    ''' function then returns False.
    ''' </summary>
    Private Shared Function WriteTableToSheet(ByRef startCell As String, ByRef title As String, ByRef sheetName As String, ByRef data As Object(,), ByRef rangeName As String, ByVal autoFit As Boolean, ByVal tableStyle As velranoEnums.IndexTableStil) As Boolean
        Dim result As Boolean, colCount As Integer, rowCount As Integer, tableAddress As String, lastCell As String, firstCell As String
        Dim colors As Object(), ex As System.Exception
        Try
            rowCount = 0
            colCount = 0
            ' Sizes come from the upper bounds plus one, which assumes zero-based arrays. For
            ' example, data dimensioned (2, 3) gives 3 rows and 4 columns.
            rowCount = UBound(data, 1) + 1
            colCount = UBound(data, 2) + 1
            With MyExcelProperties.MyExcel
                ' The table starts one column to the right of startCell, leaving startCell free
                ' for the title. With startCell "A1", firstCell is "B1", and 3 rows by 4 columns
                ' give lastCell "E3" and tableAddress "B1:E3".
                firstCell = .Range(startCell, Missing.Value).Cells(1, 2).Address(False, False)
                lastCell = .Range(firstCell, Missing.Value).Cells(rowCount, colCount).Address(False, False)
                tableAddress = firstCell & ":" & lastCell
                With .Worksheets(sheetName)
                    ' A Nothing title leaves startCell untouched.
                    If Not title Is Nothing Then .Range(startCell).Value = title
                    With .Range(tableAddress)
                        ' The array sizes were used to build the range, so the values fill it
                        ' exactly.
                        .Value = data
                        If Not rangeName Is Nothing Then .Name = rangeName
                        ' Any style not listed below falls to Case Else. The first hex text
                        ' becomes the fill colour and the second becomes the font colour.
                        If Not tableStyle = velranoEnums.IndexTableStil.IndexTableStillNone Then
                            Select Case tableStyle
                                Case velranoEnums.IndexTableStil.IndexTableStillGreen
                                    colors = VB.Split("06C789:E9FCF7", ":")
                                Case velranoEnums.IndexTableStil.IndexTableStillBlue
                                    colors = VB.Split("058DC7:EBF8FD", ":")
                                Case velranoEnums.IndexTableStil.IndexTableStillYellow
                                    colors = VB.Split("FAC710:FEF8E7", ":")
                                Case Else
                                    colors = VB.Split("202020:FFFFFF", ":")
                            End Select
                            ' The colours are RRGGBB hex texts, not palette indexes.
                            .Interior.Color = ColorTranslator.ToOle(ColorTranslator.FromHtml("#" & colors(0)))
                            ' ToOle converts the parsed colour into the integer form that Excel's
                            ' Color properties take.
                            .Font.Color = ColorTranslator.ToOle(ColorTranslator.FromHtml("#" & colors(1)))
                            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft) 'Place borders on the left face of selected cells
                                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous 'Continous line
                                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin 'Thin border
                                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
                            End With
                            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop) 'Place borders on the top face of selected cells
                                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
                            End With
                            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom) 'Place borders on the bottom face of selected cells
                                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
                            End With
                            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight) 'Place borders on the right face of selected cells
                                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
                            End With
                            ' Only inner vertical lines are drawn, so the rows inside the table
                            ' get no dividing borders.
                            With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical) 'Place borders on the inner vertical edges of selected cells
                                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
                            End With
                        End If
                        ' AutoFit runs after the values are written, so the widths match the new
                        ' contents.
                        If autoFit Then .Columns.AutoFit()
                    End With
                End With
            End With

            ' Setting result at the end means a failure anywhere above leaves it at its default,
            ' False.
            result = True
        Catch ex
            VB.MsgBox(ex.Message, MsgBoxStyle.OkOnly, h.bn(-977708754))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing until SetChart has been called.
    ''' </summary>
    Private Shared Function GetChart() As Microsoft.Office.Interop.Excel.Chart
        Return cSheetExcelBulkQuotes.m_Chart
    End Function

    ''' <summary>
    ''' Replaces the shared reference without touching the chart it held before.
    ''' </summary>
    Private Shared Sub SetChart(ByVal chart As Microsoft.Office.Interop.Excel.Chart)
        cSheetExcelBulkQuotes.m_Chart = chart
    End Sub

End Class
