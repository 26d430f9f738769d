' Builds or extends a summary table on one sheet from a block of quote output on another sheet.
' The summary block starts at M9: its first row holds headers, and each later row holds one
' sheet-and-ticker's values, labelled through AppendTicker. CreateSummary makes sure the summary
' sheet exists and reads the output block found from StartAddressOutput with
' GetCurrentRegionEndAddress. It then either lays out a fresh table or matches headers against the
' existing one, copying cells with Range.Copy so that formats travel with the values. It returns
' True only when every step finishes without an exception.
Imports System.Runtime.InteropServices

Partial Public Class cSheetExcelBulkQuotes

    Public Shared Function CreateSummary(SheetName As String, Ticker As String, StartAddressOutput As String _
                                         , Order As velranoEnums.Order _
                                         , SheetNameCreateSummary As String) As Boolean

        Dim returnValue As Boolean = False
        Try
            AddSheetIfMissing(SheetNameCreateSummary)

            Dim AddressTickers As String = "M9"
            ' Finds the bottom-right cell of the block of filled cells around M9 on the summary
            ' sheet; when M9 stands alone this is M9 itself, which is how a fresh summary is
            ' detected below.
            Dim TickersEndAddress As String = GetCurrentRegionEndAddress(SheetNameCreateSummary, AddressTickers)
            Dim R As Integer = 1
            Dim C As Integer = 1
            ' Chr(58) is the colon, so totalRange becomes an A1 range such as M9:R12.
            Dim totalRange As String = AddressTickers & Chr(58) & TickersEndAddress
            Dim arSummary(,) As Object = Nothing
            Dim currentCol As Integer
            Dim currentRow As Integer
            Dim rowResult As Integer = 0
            Dim colResult As Integer = 0
            Dim itemCol As Integer = 0
            Dim TickerCol As Integer = 0
            Dim numTickers As Integer = 0
            Dim listCol As New List(Of Integer)
            Dim listCol2 As New List(Of Integer)
            Dim sourceAddress As String = Nothing
            Dim targetAddress As String = Nothing
            With MyExcelProperties.MyExcel

                ' R and C are the row and column counts of totalRange; both equal 1 only when that
                ' range is a single cell.
                R = .Range(totalRange).Rows.Count
                C = .Range(totalRange).Columns.Count
                Dim totalRangeOutput As String = GetCurrentRegionEndAddress(SheetName, StartAddressOutput)
                Dim totalRangeOutputModified As String = StartAddressOutput & Chr(58) & totalRangeOutput
                ' Value of a multi-cell range comes back as a 1-based 2-D array; if the output
                ' block is a single cell, the value is not an array, the assignment throws and the
                ' function returns False.
                Dim arOutput(,) As Object = .Worksheets(SheetName).Range(totalRangeOutputModified).Value

                'Format the Range of DATA to output Summaries, paste headers, then paste tickers
                If R = 1 And C = 1 Then
                    ' Fresh summary: currentRow is used as the column index in Cells(row, col), so
                    ' headers start at column 3 of the block and are not written into columns 1
                    ' and 2, which the AppendTicker calls below are given.
                    currentRow = 3
                    currentCol = 2
                    listCol.Clear()
                    rowResult = 2
                    colResult = 1
                    ' Only runs when the output has a row 2, which holds its headers.
                    If LBound(arOutput, 1) <= rowResult And rowResult <= UBound(arOutput, 1) Then
                        'Looking the headers
                        For j As Integer = LBound(arOutput, 2) To UBound(arOutput, 2)
                            If Not arOutput(rowResult, j) Is Nothing Then
                                sourceAddress = .Worksheets(SheetName).Range(StartAddressOutput).Cells(rowResult, j).Address(False, False)
                                targetAddress = .Worksheets(SheetNameCreateSummary).Range(AddressTickers).Cells(colResult, currentRow).Address(False, False)
                                .Worksheets(SheetName).Range(sourceAddress).Copy(Destination:=.Worksheets(SheetNameCreateSummary).Range(targetAddress))
                                ' listCol keeps, in order, the output columns whose header was
                                ' non-empty; the value copies below reuse it so each value lands
                                ' under its header.
                                listCol.Add(j)
                                currentRow = currentRow + 1
                            End If
                        Next

                        ' For example, with output rows 1 to 10, Ascending picks row 10, the last
                        ' row; otherwise row 3, the first row under the headers, is used.
                        If Order = velranoEnums.Order.Ascending Then
                            rowResult = 1 + UBound(arOutput, 1) - LBound(arOutput, 1)
                        Else
                            rowResult = 3
                        End If

                        colResult = 2
                        currentRow = 3

                        For Each outputCol As Integer In listCol
                            sourceAddress = .Worksheets(SheetName).Range(StartAddressOutput).Cells(rowResult, outputCol).Address(False, False)
                            targetAddress = .Worksheets(SheetNameCreateSummary).Range(AddressTickers).Cells(colResult, currentRow).Address(False, False)
                            .Worksheets(SheetName).Range(sourceAddress).Copy(Destination:=.Worksheets(SheetNameCreateSummary).Range(targetAddress))
                            currentRow = currentRow + 1
                        Next
                    End If

                    ' The two header labels are passed with M9, and the sheet name and ticker with
                    ' M10, the row that just received the values.
                    AppendTicker(SheetNameCreateSummary, AddressTickers, "SummaryHeader", "TickerHeader")
                    Dim aValue As String = .Range(AddressTickers).Cells(2, 1).Address(False, False)
                    AppendTicker(SheetNameCreateSummary, aValue, SheetName, Ticker)
                Else
                    arSummary = .Worksheets(SheetNameCreateSummary).Range(totalRange).Value

                    ' numTickers counts the columns already in the summary block, so a new header
                    ' goes one column past the last.
                    numTickers = UBound(arSummary, 2) - LBound(arSummary, 2) + 1
                    listCol.Clear()
                    listCol2.Clear()
                    rowResult = 2
                    colResult = 1

                    If LBound(arOutput, 1) <= rowResult And rowResult <= UBound(arOutput, 1) Then
                        For j As Integer = LBound(arOutput, 2) To UBound(arOutput, 2)

                            If arOutput(rowResult, j) IsNot Nothing Then

                                TickerCol = -1

                                For k As Integer = LBound(arSummary, 2) To UBound(arSummary, 2)

                                    ' Headers are matched case-insensitively against summary row
                                    ' 1; the first match wins.
                                    If StrComp(CStr(arOutput(rowResult, j)), CStr(arSummary(1, k)), CompareMethod.Text) = 0 Then

                                        TickerCol = k
                                        itemCol = j
                                        Exit For

                                    End If

                                Next

                                ' No match: the header is added as a new column at the right edge,
                                ' and numTickers grows so the next unmatched header goes after it;
                                ' with 5 columns, two new headers land in columns 6 and 7.
                                If TickerCol < 0 Then
                                    TickerCol = numTickers + 1
                                    itemCol = j
                                    sourceAddress = .Worksheets(SheetName).Range(StartAddressOutput).Cells(rowResult, j).Address(False, False)
                                    targetAddress = .Worksheets(SheetNameCreateSummary).Range(AddressTickers).Cells(colResult, TickerCol).Address(False, False)
                                    .Worksheets(SheetName).Range(sourceAddress).Copy(Destination:=.Worksheets(SheetNameCreateSummary).Range(targetAddress))

                                    ' listCol and listCol2 stay the same length and index-aligned:
                                    ' entry i pairs an output column with its summary column.
                                    listCol2.Add(TickerCol)
                                    listCol.Add(itemCol)
                                    numTickers = numTickers + 1
                                Else
                                    listCol2.Add(TickerCol)
                                    listCol.Add(itemCol)
                                End If
                            End If
                        Next

                        If Order = velranoEnums.Order.Ascending Then
                            rowResult = 1 + UBound(arOutput, 1) - LBound(arOutput, 1)
                        Else
                            rowResult = 3
                        End If

                        ' colResult is the summary row that FindTickerRow returns for this sheet
                        ' and ticker; despite its name it is used as a row index.
                        colResult = FindTickerRow(arSummary, SheetName, Ticker)
                        Dim index As Integer = 0

                        For Each outputCol As Integer In listCol
                            sourceAddress = .Worksheets(SheetName).Range(StartAddressOutput).Cells(rowResult, outputCol).Address(False, False)
                            Dim summaryCol As Integer = listCol2(index)
                            targetAddress = .Worksheets(SheetNameCreateSummary).Range(AddressTickers).Cells(colResult, summaryCol).Address(False, False)
                            .Worksheets(SheetName).Range(sourceAddress).Copy(Destination:=.Worksheets(SheetNameCreateSummary).Range(targetAddress))
                            index = index + 1
                        Next

                        ' The sheet name and ticker are passed with column 1 of that same row.
                        Dim aValueTotal As String = .Range(AddressTickers).Cells(colResult, 1).Address(False, False)
                        AppendTicker(SheetNameCreateSummary, aValueTotal, SheetName, Ticker)

                    End If
                End If

                ' The region is measured again because columns and rows may have been added;
                ' AutoFit then sizes every column of the grown block.
                TickersEndAddress = GetCurrentRegionEndAddress(SheetNameCreateSummary, AddressTickers)
                .Worksheets(SheetNameCreateSummary).Range(AddressTickers & Chr(58) & TickersEndAddress).Columns.AutoFit()
            End With
            ' Any exception above skips this line, so the function returns False; cells already
            ' copied stay on the sheets.
            returnValue = True

        Catch ex As Exception

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Adds a worksheet named SheetName to the active workbook when it has none of that name.
    ''' </summary>
    Private Shared Sub AddSheetIfMissing(ByVal SheetName As String)
        ' The name is set on the sheet that Add returns, which is the newly added one.
        If Not CheckSheetExists(SheetName) Then MyExcelProperties.MyExcel.ActiveWorkbook.Worksheets.Add().Name = SheetName
    End Sub

    ''' <summary>
    ''' Returns the address of the bottom-right cell of the block of filled cells around StartAddress
    ''' on SheetName; StartAddress itself when it stands alone.
    ''' </summary>
    Private Shared Function GetCurrentRegionEndAddress(ByVal SheetName As String, ByVal StartAddress As String) As String
        With MyExcelProperties.MyExcel.Worksheets(SheetName).Range(StartAddress).CurrentRegion
            ' Cells(rows, columns) of the region is its bottom-right cell; Address(False, False)
            ' gives it without dollar signs, for example R12 for a region M9:R12.
            Return .Cells(.Rows.Count, .Columns.Count).Address(False, False)
        End With
    End Function


End Class
