' Resets, fills and names ranges in the bulk quotes workbook, all through the shared MyExcel
' application object. WriteTableToSheet finds the end of the ticker block with GetTableEndAddress
' and writes a block of values, then formulas, just below it. AddNameRangeToSheetExcel uses
' CheckRangeAddress, which inverts ErrorRange, to delete an existing workbook name before adding
' it again, so a second call replaces the name rather than failing.
Imports BulkQuotesXLLibrary.MyExcelProperties
Imports BulkQuotesXLLibrary.BulkQuotesXLManager
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class cSheetExcelBulkQuotes

#Region "Settings and option"

    ''' <summary>
    ''' Returns the range to Excel's default look: no borders, fill, merging, indent or bold,
    ''' automatic font colour, general bottom alignment, and no contents.
    ''' </summary>
    Private Shared Sub ClearRangeSheet(ByRef sheetName As String, ByRef rangeAddress As String)
        ' xlNone serves both as "no border line" and, below, as "no interior pattern".
        Dim noLine As Integer = Excel.Constants.xlNone
        ' A range can be selected only on the active sheet.
        MyExcel.Worksheets(sheetName).Activate()
        With MyExcel.Worksheets(sheetName).Range(rangeAddress)
            .Select()
            .Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = noLine
            .Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = noLine
            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = noLine
            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = noLine
            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = noLine
            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = noLine
            .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = noLine
            .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = noLine
            With .Interior
                .Pattern = noLine
                .TintAndShade = 0
                .PatternTintAndShade = 0
            End With
            With .Font
                .ColorIndex = Excel.Constants.xlAutomatic
                .TintAndShade = 0
            End With
            ' Unmerging comes before ClearContents, since Excel refuses to clear a range that
            ' covers only part of a merged block.
            .MergeArea.UnMerge()
            .ClearContents()
            .HorizontalAlignment = Excel.Constants.xlGeneral
            .VerticalAlignment = Excel.Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
            .Font.Bold = False
        End With
    End Sub

    ''' <summary>
    ''' Returns True once values and formulas are written; any exception shows a message box and
    ''' returns False. Both arrays are read as zero-based, so element (r, c) lands r rows and c
    ''' columns from the table's top-left cell.
    ''' </summary>
    Private Shared Function WriteTableToSheet(ByRef values As Object(,), ByRef formulas As Object(,), ByVal autoFitColumns As Boolean) As Boolean
        Dim result As Boolean = False
        Try
            Dim tickerAddress As String, columnCount As Integer, lastAddress As String, columnPart As String
            Dim rowCount As Integer, lastRow As Integer
            Dim sheetName As String, firstAddress As String, tableAddress As String
            Dim row As Integer, col As Integer
            Dim cellAddress As String
            rowCount = 0
            columnCount = 0
            ' For example, values declared (4, 2) gives a 5-row, 3-column table.
            rowCount = UBound(values, 1) + 1
            columnCount = UBound(values, 2) + 1
            tickerAddress = MyExcel.Range(BulkQuotes_RangeTicker).Address(False, False)
            sheetName = My.Settings.SettingSheetName
            columnPart = GetTableEndAddress(sheetName, tickerAddress)
            firstAddress = Nothing
            lastAddress = Nothing
            lastRow = 0
            With MyExcel.Worksheets(sheetName)
                ' Counts the rows of the ticker block, from the ticker cell to the end address
                ' returned by GetTableEndAddress.
                lastRow = CInt(.Range(tickerAddress & ":" & columnPart).Rows.Count)
                ' The table starts on the first row below the ticker block, e.g. ticker A2 and a
                ' 10-row block A2:A11 give A12, and spans every row and column of values.
                firstAddress = .Range(tickerAddress).Cells(lastRow + 1, 1).Address(False, False)
                lastAddress = .Range(firstAddress).Cells(rowCount, columnCount).Address(False, False)
                tableAddress = firstAddress & ":" & lastAddress
                With .Range(tableAddress)
                    ' Assigns the whole array in one call instead of cell by cell.
                    .Value = values
                    If autoFitColumns Then .Columns.AutoFit()
                End With

                ' Formulas are written after the values, so a non-empty formula overwrites the
                ' value in the same cell, while empty entries keep the written value. Indices are
                ' shifted by one because Cells is one-based.
                For row = LBound(formulas, 1) To UBound(formulas, 1)
                    For col = LBound(formulas, 2) To UBound(formulas, 2)
                        If Len(formulas(row, col)) > 0 Then
                            cellAddress = .Range(tableAddress).Cells(row + 1, col + 1).Address(False, False)
                            With .Range(cellAddress)
                                .Formula = formulas(row, col)
                            End With
                        End If
                    Next col
                Next row
            End With
            result = True
        Catch ex As Exception
            MsgBox(ex.Message, , "ErrorAddAddressRange 567")

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Only the address text is taken from MyExcel.Range; the name is then bound to SheetName. Any
    ''' exception is swallowed and gives False.
    ''' </summary>
    Public Shared Function AddNameRangeToSheetExcel(ByRef SheetName As String, ByRef addressName As String, ByRef addresRNG As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim r1c1Address As String
            With MyExcel
                r1c1Address = .Range(addresRNG).Address(ReferenceStyle:=Excel.XlReferenceStyle.xlR1C1)
            End With
            If CheckRangeAddress(addressName) Then
                With MyExcel
                    .Names.Item(addressName).Delete()
                End With
            End If

            ' Address defaults to absolute, so the name refers to a fixed block such as
            ' R2C1:R10C3. The sheet name is quoted, as a name with spaces needs.
            MyExcel.ActiveWorkbook.Names.Add(Name:=addressName, RefersToR1C1:="='" & SheetName & "'!" & r1c1Address)
            result = True
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' True whenever the text resolves as a range, whether it is a plain address or a defined name.
    ''' </summary>
    Public Shared Function CheckRangeAddress(ByRef FieldRange As String) As Boolean
        CheckRangeAddress = False
        If ErrorRange(FieldRange) Then
        Else
            CheckRangeAddress = True
        End If
    End Function

    ''' <summary>
    ''' True when MyExcel.Range throws for the text, as with an unknown name or a malformed address,
    ''' and False when it resolves.
    ''' </summary>
    Public Shared Function ErrorRange(ByRef AddressRange As String) As Boolean
        Dim rng As Microsoft.Office.Interop.Excel.Range
        Try
            ErrorRange = True
            rng = MyExcel.Range(AddressRange)
            ErrorRange = False
        Catch ex As System.Exception
            ErrorRange = True
        End Try
    End Function


#End Region


End Class
