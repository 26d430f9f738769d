' Helpers for the bulk-quotes sheet that all work through the shared Excel application in
' MyExcelProperties.MyExcel. They clear a range, copy a source column to one or more output
' sheets, write a ticker label beside the field headers, append a record row through
' WriteTableToSheet, and turn numeric flags and colour values into display values. The public
' methods catch every exception and return only a Boolean, so a caller gets False instead of an
' error. CopyData uses fiFirstFreeRow to decide whether to copy and sheetBase62Encode1 to tidy
' each destination name.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.CompilerServices

Partial Public Class cSheetExcelBulkQuotes

    ''' <summary>
    ''' Replaces the four Profitunity flag numbers in place with their text labels, reading only row
    ''' 0 when bycolumn is True and only column 0 otherwise. Because the array is passed ByRef, the
    ''' caller sees the labels afterwards.
    ''' </summary>
    Private Shared Sub ConvertMatrixData(ByRef updatedRng As Object(,), ByVal bycolumn As Boolean)
        Dim i As Integer
        If bycolumn = True Then
            'each field for different dates in a row
            For i = LBound(updatedRng, 2) To UBound(updatedRng, 2)
                ' Empty entries are skipped, so a gap in the data never reaches the comparisons.
                If updatedRng(0, i) Is Nothing = True Then
                    Continue For
                End If
                ' Only numeric entries are compared. A number that matches none of the four flags,
                ' or any text, is left exactly as it was.
                If IsNumeric(updatedRng(0, i)) Then
                    If updatedRng(0, i) = TA4Net.CTAFunctions.axltaBillWilliamsProfitunityFlag.Green Then
                        updatedRng(0, i) = BulkQuotesXLManager.textBillWilliamsProfitunity_Green
                    ElseIf updatedRng(0, i) = TA4Net.CTAFunctions.axltaBillWilliamsProfitunityFlag.Fade Then
                        updatedRng(0, i) = BulkQuotesXLManager.textBillWilliamsProfitunity_Fade
                    ElseIf updatedRng(0, i) = TA4Net.CTAFunctions.axltaBillWilliamsProfitunityFlag.Fake Then
                        updatedRng(0, i) = BulkQuotesXLManager.textBillWilliamsProfitunity_Fake
                    ElseIf updatedRng(0, i) = TA4Net.CTAFunctions.axltaBillWilliamsProfitunityFlag.Squat Then
                        updatedRng(0, i) = BulkQuotesXLManager.textBillWilliamsProfitunity_Squat
                    End If
                End If
            Next
        Else
            'each field for different dates in a column
            For i = LBound(updatedRng, 1) To UBound(updatedRng, 1)

                If updatedRng(i, 0) Is Nothing = True Then
                    Continue For
                End If
                If IsNumeric(updatedRng(i, 0)) Then
                    If updatedRng(i, 0) = TA4Net.CTAFunctions.axltaBillWilliamsProfitunityFlag.Green Then
                        updatedRng(i, 0) = BulkQuotesXLManager.textBillWilliamsProfitunity_Green
                    ElseIf updatedRng(i, 0) = TA4Net.CTAFunctions.axltaBillWilliamsProfitunityFlag.Fade Then
                        updatedRng(i, 0) = BulkQuotesXLManager.textBillWilliamsProfitunity_Fade
                    ElseIf updatedRng(i, 0) = TA4Net.CTAFunctions.axltaBillWilliamsProfitunityFlag.Fake Then
                        updatedRng(i, 0) = BulkQuotesXLManager.textBillWilliamsProfitunity_Fake
                    ElseIf updatedRng(i, 0) = TA4Net.CTAFunctions.axltaBillWilliamsProfitunityFlag.Squat Then
                        updatedRng(i, 0) = BulkQuotesXLManager.textBillWilliamsProfitunity_Squat
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Looks up an integer colour value and returns an Excel palette index for it. Several inputs
    ''' share one index: for example, both -8372160 and -8372224 give 53, and both -8355840 and
    ''' -8355776 give 12.
    ''' </summary>
    Private Shared Function ReturnFontColor(ByVal iColor As Integer) As Integer
        Dim iRet As Integer
        Select Case iColor
            Case -16777216
                iRet = 1
            Case -32640
                iRet = 38
            Case -65536
                iRet = 3
            Case -8372160
                iRet = 53
            Case -8388608
                iRet = 9
            Case -12582912
                iRet = 30
            Case -128
                iRet = 36
            Case -256
                iRet = 6
            Case -32704
                iRet = 46
            Case -32768
                iRet = 45
            Case -8372224
                iRet = 53
            Case -8355840
                iRet = 12
            Case -8323200
                iRet = 4
            Case -8323328
                iRet = 43
            Case -16711936
                iRet = 50
            Case -16744448
                iRet = 10
            Case -16760832
                iRet = 51
            Case -8355776
                iRet = 12
            Case -16711808
                iRet = 4
            Case -16711872
                iRet = 43
            Case -16744320
                iRet = 14
            Case -16744384
                iRet = 10
            Case -16760768
                iRet = 51
            Case -8355712
                iRet = 16
            Case -8323073
                iRet = 8
            Case -16711681
                iRet = 28
            Case -16760704
                iRet = 11
            Case -16776961
                iRet = 5
            Case -16777088
                iRet = 11
            Case -12550016
                iRet = 14
            Case -16744193
                iRet = 41
            Case -16744256
                iRet = 23
            Case -8355585
                iRet = 39
            Case -16777056
                iRet = 11
            Case -16777152
                iRet = 25
            Case -4144960
                iRet = 15
            Case -8355648
                iRet = 37
            Case -8388544
                iRet = 9
            Case -8388480
                iRet = 29
            Case -12582848
                iRet = 21
            Case -32513
                iRet = 38
            Case -65281
                iRet = 7
            Case -65408
                iRet = 26
            Case -8388353
                iRet = 13
            Case -12582784
                iRet = 21
            ' -1 is the only listed value that returns 2.
            Case -1
                iRet = 2
            ' Both xlColorIndexNone and any value not listed map to no colour.
            Case Excel.XlColorIndex.xlColorIndexNone
                iRet = Excel.XlColorIndex.xlColorIndexNone
            Case Else
                iRet = Excel.XlColorIndex.xlColorIndexNone

        End Select

        Return iRet
    End Function

    ''' <summary>
    ''' Writes one record through WriteTableToSheet and returns its result, or False if anything
    ''' throws. The ByRef arguments are only read here.
    ''' </summary>
    Public Shared Function AddNewRecordToSheet(ByRef Ticker As String, ByRef StartDate As String, ByRef EndDate As String, ByRef Periodicity As String,
                                                ByRef DataDirection As String, ByRef DataLocation As String, ByRef DataBeginning As String,
                                                ByRef DataSource As String, ByRef DataFields As String, ByRef AutorunMacro As String) As Boolean

        Dim Ret As Boolean = False


        Try
            ' The ten fields are followed by an extra empty string, so the row is eleven columns
            ' wide.
            Dim filedItems() As String = New String() {Ticker, StartDate, EndDate, Periodicity, DataDirection,
                   DataLocation, DataBeginning, DataSource, DataFields, AutorunMacro, String.Empty}
            Dim empties As String() = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty,
                 String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}

            Dim vicVal2(,) As Object
            ' UBound is 10, so this gives one row with indexes 0 to 10, one column per entry in
            ' filedItems.
            ReDim vicVal2(0, UBound(filedItems))
            Dim irec As Integer = 0

            For Each oneItem As String In filedItems
                vicVal2(0, irec) = oneItem
                irec = irec + 1
            Next

            Dim vicVal1(,) As Object
            ReDim vicVal1(0, UBound(empties))
            irec = 0

            ' Only non-empty strings are copied into the second array. Since every entry here is
            ' empty, all its cells stay Nothing.
            For Each oneItem As String In empties
                If Len(oneItem) > 0 Then
                    vicVal1(0, irec) = oneItem
                End If
                irec = irec + 1
            Next

            ' The False flag and the all-Nothing second array are passed on unchanged, and their
            ' use is decided inside WriteTableToSheet.
            Ret = cSheetExcelBulkQuotes.WriteTableToSheet(vicVal2, vicVal1, False)

        Catch ex As Exception

        End Try

        Return Ret
    End Function

    ''' <summary>
    ''' Clears the given address on the named sheet of the application's workbooks. It returns True
    ''' only if the lookup and the Clear both succeed, so a missing sheet or a bad address gives
    ''' False.
    ''' </summary>
    Public Shared Function ClearRNG(ByRef SheetName As String, ByRef AddressRun As String) As Boolean

        Dim myret As Boolean = False
        Try

            Dim shSrc As Object
            shSrc = MyExcelProperties.MyExcel.Worksheets(SheetName)

            ' Range.Clear removes formats as well as values, not just the contents.
            shSrc.Range(AddressRun).Clear()

            shSrc = Nothing

            myret = True
        Catch ex As Exception

        End Try

        Return myret

    End Function

    ''' <summary>
    ''' Copies a whole source column to the same cell on every sheet in a "*"-separated list, but
    ''' only when the column's filled block ends above the row that fiFirstFreeRow reports.
    ''' </summary>
    Public Shared Function CopyData(ByVal Source_Columns As Integer,
                                     ByVal Destination_sheet As String,
                                     ByVal Destination_cell As String,
                                     ByVal Source_SheetName As String) As Boolean
        Dim Ret As Boolean = False

        Try
            Dim SourceSheet As Worksheet


            Dim myEx As Excel.Application = MyExcelProperties.MyExcel

            SourceSheet = CType(myEx.Worksheets(Source_SheetName), Excel.Worksheet)

            Dim rowStart As Integer = fiFirstFreeRow(Source_SheetName)

            ' End is taken from the column's top cell, so maxRow is the last row of the unbroken
            ' block that starts in row 1.
            Dim maxRow As Integer = SourceSheet.Columns(Source_Columns, Type.Missing).End(Excel.XlDirection.xlDown).Row

            ' When the condition is false nothing is copied, yet the method still returns True.
            If maxRow < rowStart Then
                ' For example, "Quotes* Summary" gives "Quotes" and " Summary", and the second is
                ' trimmed to "Summary" before the lookup.
                For Each OutputShtName As String In Destination_sheet.Split(New Char() {"*"c})
                    Dim OneSheet As String = OutputShtName
                    Dim DestSheet As String = cSheetExcelBulkQuotes.sheetBase62Encode1(OneSheet)

                    SourceSheet.Columns(Source_Columns, Type.Missing).Copy(myEx.Worksheets(DestSheet).Range(Destination_cell))

                Next
            End If

            myEx = Nothing
            Ret = True
        Catch ex As Exception

        End Try

        Return Ret

    End Function

    ''' <summary>
    ''' Returns one sheet name of a "*"-separated list as the sheet is named, without the spaces
    ''' written around it. For example, " Sheet2 " gives "Sheet2".
    ''' </summary>
    Private Shared Function sheetBase62Encode1(ByVal SheetName As String) As String
        Return SheetName.Trim()
    End Function

    ''' <summary>
    ''' Starts at the sheet's last used cell, moves down with End(xlDown) and subtracts one. It
    ''' returns 1 if the sheet can't be found or any step throws.
    ''' </summary>
    Private Shared Function fiFirstFreeRow(ByRef SheetName As String) As Integer
        Dim iFirstRowFree As Integer = 1

        Try
            Dim Sh As Object
            Sh = MyExcelProperties.MyExcel.ActiveWorkbook.Worksheets(SheetName)

            ' SpecialCells on a single cell searches the whole used range, so starting from A1
            ' still finds the sheet's last used cell.
            iFirstRowFree = Sh.Cells(1, 1).SpecialCells(Excel.XlCellType.xlCellTypeLastCell).End(Excel.XlDirection.xlDown).Row - 1

            Sh = Nothing
        Catch ex As Exception

        End Try
        Return iFirstRowFree
    End Function

    ''' <summary>
    ''' Works like fiFirstFreeRow but moves right instead of down and doesn't subtract one.
    ''' </summary>
    Private Shared Function fiFirstBlankRow(ByRef SheetName As String) As Integer
        Dim iFirstRowFree As Integer = 1

        Try
            Dim Sh As Object
            Sh = MyExcelProperties.MyExcel.ActiveWorkbook.Worksheets(SheetName)

            ' End(xlToRight) never changes the row, so the result is the row of the last used
            ' cell.
            iFirstRowFree = Sh.Cells(1, 1).SpecialCells(Excel.XlCellType.xlCellTypeLastCell).End(Excel.XlDirection.xlToRight).Row

            Sh = Nothing
        Catch ex As Exception

        End Try
        Return iFirstRowFree
    End Function

    ''' <summary>
    ''' Writes the ticker one row below and to the right of the output start, in the column of the
    ''' last data field.
    ''' </summary>
    Public Shared Function TickerHeader(ByVal SheetName As String,
                                        ByVal Ticker As String,
                                        ByVal StartAddressOutput As String,
                                        ByVal DataFields As String) As Boolean
        Dim Ret As Boolean = False

        Try
            ' The field count is the number of ";"-separated parts, so a trailing ";" counts an
            ' extra empty field: "Open;High;" gives 3.
            Dim OneField() As String = DataFields.Split(New Char() {";"c})
            Dim iDataFields As Integer = OneField.Length

            Dim OutputSh As String


            Dim myEx As Excel.Application = MyExcelProperties.MyExcel


            ' Only the relative address is kept. For example, a start of "B5" with three fields
            ' gives Cells(2, 3), which is "D6".
            OutputSh = myEx.Range(StartAddressOutput).Cells(2, iDataFields).Address(False, False)


            ' The address string is applied to SheetName, even though it was worked out from a
            ' range on the application's active sheet.
            myEx.Worksheets(SheetName).Range(OutputSh).Value = Ticker
            myEx = Nothing
            Ret = True
        Catch ex As Exception

        End Try

        Return Ret
    End Function


End Class
