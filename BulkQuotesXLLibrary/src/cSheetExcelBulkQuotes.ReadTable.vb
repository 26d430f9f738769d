Imports Microsoft.Office.Interop

Partial Public Class cSheetExcelBulkQuotes
    ' Joins two cell addresses into a range address.
    Private Const GetSplitterRange As String = ":"
    ' Last cell of a sheet that holds nothing beyond its first cell.
    Private Const cLastCellFromSheet As String = "A1"
    ' A cell holding only a blank counts as empty.
    Private Const cEmptyCell As String = " "
    ' Find pattern that matches any cell with content.
    Private Const cEndAddressEMPTY As String = "*"
    ''' <summary>
    ''' Собираются адреса рядов таблицы и какие типы котировок являются доступными ПОЛЕ;Адрес ряда которые будут добавляться в состав запроса
    ''' </summary>
    ''' <param name="SheetName">Имя рабочего листа в котором требуется собрать информацию</param>
    ''' <param name="StartAddress">Стартовый адрес начала диапазона по которому требуется собрать данные</param>
    ''' <param name="AddressDate">Адрес ряда таблицы размещения котировок Дата</param>
    ''' <param name="AddressOpen">Адрес ряда таблицы размещения котировок Открытие</param>
    ''' <param name="AddressHigh">Адрес ряда таблицы размещения котировок Максимум</param>
    ''' <param name="AddressLow">Адрес ряда таблицы размещения котировок Минимум</param>
    ''' <param name="AddressClose">Адрес ряда таблицы размещения котировок Закрытие</param>
    ''' <param name="AddressVolume">Адрес ряда таблицы размещения котировок Объем</param>
    ''' <param name="AddressAdjClose">Адрес ряда таблицы размещения котировок Скорректированная цена закрытия</param>
    ''' <param name="AddressOpenInt">Адрес ряда таблицы размещения котировок Открытый интерес</param>
    ''' <param name="AddressEmptyRange">Адрес ячейки таблицы размещения запроса</param>
    ''' <returns>Текст ошибки или Nothing, если данные собраны</returns>
    Public Shared Function ObrabotkaActiveWorkBookWorkSheet(ByRef SheetName As String, ByRef StartAddress As String,
                                                            ByRef AddressDate As String, ByRef AddressOpen As String,
                                                            ByRef AddressHigh As String, ByRef AddressLow As String,
                                                            ByRef AddressClose As String, ByRef AddressVolume As String,
                                                            ByRef AddressAdjClose As String, ByRef AddressOpenInt As String,
                                                            ByRef AddressEmptyRange As String, ByRef AddressDividend As String) As String
        ObrabotkaActiveWorkBookWorkSheet = Nothing

        Dim TextError As String = Nothing
        Try
            'Обработка ошибки если рабочий лист по найдет
            'Ошибка отображается ND поэтому Replace его заменяем на имя искомого варианта
            TextError = Replace(BulkQuotesXLManager.TextErrorSheet, BulkQuotesXLManager.TEXTREPLICATE, SheetName)
            Dim rnum As Integer
            Dim cnum As Integer
            '---------------------------------------------------------

            Dim xlWorkSheets As Excel.Worksheet = Nothing
            xlWorkSheets = MyExcelProperties.MyExcel.ActiveWorkbook.Worksheets(SheetName)

            Dim EndAddress As String = Nothing
            Dim PosEndPointRaw As Integer = -1
            Dim PosEndPointColumn As Integer = -1
            Dim xlCellType As String = Nothing
            Dim PosEndPointRawEmptyString As Integer = 4 ' 4 строка в 3mk листах
            Dim EndAddressEmptyString As Integer = -1
            If xlWorkSheets IsNot Nothing Then
                With xlWorkSheets
                    'Определение конечного диапазона
                    TextError = BulkQuotesXLManager.TextErrorAddres

                    EndAddress = cSheetExcelBulkQuotes.GetTableEndAddress(.Name, StartAddress)

                    ' These are the row and column of the last cell counted from StartAddress, as
                    ' the loops and Cells() use them as offsets from StartAddress.
                    PosEndPointRaw = .Range(EndAddress, Type.Missing).Row - .Range(StartAddress).Row + 1
                    PosEndPointColumn = .Range(EndAddress, Type.Missing).Column - .Range(StartAddress).Column + 1

                    'Обработка данных в строках и колонках ряда
                    For rnum = 1 To PosEndPointRaw
                        'Обработка данных в строках
                        For cnum = 1 To PosEndPointColumn
                            ' Both sides are upper-cased, so header matching ignores case.
                            xlCellType = UCase(.Range(StartAddress).Cells(rnum, cnum).Value)
                            Select Case xlCellType
                                Case UCase(My.Settings.HeadersDate) 'Дата
                                    ' Holds the row of the first header found, and later headers
                                    ' do not move it. The request cell is placed one row below
                                    ' this row.
                                    If EndAddressEmptyString = -1 Then EndAddressEmptyString = rnum
                                    ' Data starts one row under the header and runs to the last
                                    ' row. For example, with StartAddress A1, "Date" at row 2,
                                    ' column 3 and last row 100, this gives C3, the splitter, then
                                    ' C100. If a header appears twice, the cell scanned later
                                    ' overwrites the earlier address.
                                    AddressDate = .Range(StartAddress).Cells(rnum + 1, cnum).Address(False, False) & cSheetExcelBulkQuotes.GetSplitterRange & .Range(StartAddress).Cells(PosEndPointRaw, cnum).Address(False, False)
                                Case UCase(My.Settings.HeadersOpen) ' Открытие
                                    If EndAddressEmptyString = -1 Then EndAddressEmptyString = rnum
                                    AddressOpen = .Range(StartAddress).Cells(rnum + 1, cnum).Address(False, False) & cSheetExcelBulkQuotes.GetSplitterRange & .Range(StartAddress).Cells(PosEndPointRaw, cnum).Address(False, False)
                                Case UCase(My.Settings.HeadersHigh) 'Максимум
                                    If EndAddressEmptyString = -1 Then EndAddressEmptyString = rnum
                                    AddressHigh = .Range(StartAddress).Cells(rnum + 1, cnum).Address(False, False) & cSheetExcelBulkQuotes.GetSplitterRange & .Range(StartAddress).Cells(PosEndPointRaw, cnum).Address(False, False)
                                Case UCase(My.Settings.HeadersLow) 'Минимум
                                    If EndAddressEmptyString = -1 Then EndAddressEmptyString = rnum
                                    AddressLow = .Range(StartAddress).Cells(rnum + 1, cnum).Address(False, False) & cSheetExcelBulkQuotes.GetSplitterRange & .Range(StartAddress).Cells(PosEndPointRaw, cnum).Address(False, False)
                                Case UCase(My.Settings.HeadersClose) 'Закрытие
                                    If EndAddressEmptyString = -1 Then EndAddressEmptyString = rnum
                                    AddressClose = .Range(StartAddress).Cells(rnum + 1, cnum).Address(False, False) & cSheetExcelBulkQuotes.GetSplitterRange & .Range(StartAddress).Cells(PosEndPointRaw, cnum).Address(False, False)
                                Case UCase(My.Settings.HeadersVolume) 'Объем
                                    If EndAddressEmptyString = -1 Then EndAddressEmptyString = rnum
                                    AddressVolume = .Range(StartAddress).Cells(rnum + 1, cnum).Address(False, False) & cSheetExcelBulkQuotes.GetSplitterRange & .Range(StartAddress).Cells(PosEndPointRaw, cnum).Address(False, False)
                                Case UCase(My.Settings.HeadersAdjClose) 'Скорректированная цена закрытия
                                    If EndAddressEmptyString = -1 Then EndAddressEmptyString = rnum
                                    AddressAdjClose = .Range(StartAddress).Cells(rnum + 1, cnum).Address(False, False) & cSheetExcelBulkQuotes.GetSplitterRange & .Range(StartAddress).Cells(PosEndPointRaw, cnum).Address(False, False)
                                Case UCase(My.Settings.HeadersOpenInterest) 'Открытый интерес
                                    If EndAddressEmptyString = -1 Then EndAddressEmptyString = rnum
                                    AddressOpenInt = .Range(StartAddress).Cells(rnum + 1, cnum).Address(False, False) & cSheetExcelBulkQuotes.GetSplitterRange & .Range(StartAddress).Cells(PosEndPointRaw, cnum).Address(False, False)
                                Case UCase(My.Settings.HeadersDividend) 'Дивидент
                                    If EndAddressEmptyString = -1 Then EndAddressEmptyString = rnum
                                    AddressDividend = .Range(StartAddress).Cells(rnum + 1, cnum).Address(False, False) & cSheetExcelBulkQuotes.GetSplitterRange & .Range(StartAddress).Cells(PosEndPointRaw, cnum).Address(False, False)
                            End Select
                        Next cnum

                        ' Only the header rows are scanned: the exit comes after the row is
                        ' processed, so rows 1 to 5 are searched. A header lower down is never
                        ' found.
                        If rnum > PosEndPointRawEmptyString Then Exit For
                    Next rnum

                    'Поиск адреса в который требуется вписать сформированный запрос
                    If EndAddressEmptyString > 0 Then
                        ' The request goes in the first column right of the table, from under the
                        ' header row to the last row. For example, with header row 2, last column
                        ' 9 and last row 100, this gives J3 to J100.
                        AddressEmptyRange = .Range(StartAddress).Cells(EndAddressEmptyString + 1, PosEndPointColumn + 1).Address(False, False) &
                                            cSheetExcelBulkQuotes.GetSplitterRange &
                                            .Range(StartAddress).Cells(PosEndPointRaw, PosEndPointColumn + 1).Address(False, False)
                        TextError = Nothing
                        ObrabotkaActiveWorkBookWorkSheet = TextError
                    Else
                        ' No known header was found in the scanned rows, so there are no fields to
                        ' build a request from.
                        TextError = BulkQuotesXLManager.TextErrorNotFieldsForRunMacros
                        ObrabotkaActiveWorkBookWorkSheet = TextError
                    End If
                End With
                xlWorkSheets = Nothing
            End If
        Catch ex As Exception
            ObrabotkaActiveWorkBookWorkSheet = TextError
        End Try
    End Function

    Private Shared Function GetTableEndAddress(ByVal SheetName As String, ByVal StartAddress As String) As String
        ' This is the default result. If anything fails, Err_Exit leaves the last value assigned,
        ' which is StartAddress unless a later assignment ran.
        GetTableEndAddress = StartAddress

        'Определение диапазона таблицы
        On Error GoTo Err_Exit
        Dim xlCellType As Integer = 11 '11=xlCellTypeLastCell
        Dim xlDirectionTypeSearch As Integer = 1 '1=xlByRows
        Dim xlDirectionTypeSearch2 As Integer = 2 '2=xlByColumns
        Dim xlSearchDirectionTypePrevious As Integer = 2 '2=xlPrevious
        Dim PosEndPointRaw As Integer
        Dim PosEndPointColumn As Integer

        'Определение конечного диапазона
        Dim xlWorkSheets As Excel.Worksheet = Nothing
        xlWorkSheets = MyExcelProperties.MyExcel.Worksheets(SheetName)

        Dim EndAddress As String = Nothing
        With xlWorkSheets
            ' Relative A1-style address with no $ signs, so it can be joined with the splitter and
            ' passed to Range.
            EndAddress = .Range(StartAddress).SpecialCells(xlCellType).Address(False, False, Excel.XlReferenceStyle.xlA1, Type.Missing, Type.Missing)
            Dim ValueLastCell As String = .Range(EndAddress, Type.Missing).Value

            If EndAddress = cSheetExcelBulkQuotes.cLastCellFromSheet Then
                GetTableEndAddress = EndAddress
            ElseIf ValueLastCell = String.Empty Or ValueLastCell = cSheetExcelBulkQuotes.cEmptyCell Then
                'Определение адреса последней ячейки если она была заканчивается пустой ячейкой
                PosEndPointRaw = .Cells.Find(cSheetExcelBulkQuotes.cEndAddressEMPTY,
                                             .Cells.SpecialCells(xlCellType),
                                             Type.Missing, Type.Missing,
                                             SearchOrder:=xlDirectionTypeSearch,
                                             SearchDirection:=xlSearchDirectionTypePrevious).Row
                PosEndPointColumn = .Cells.Find(cSheetExcelBulkQuotes.cEndAddressEMPTY,
                                                .Cells.SpecialCells(xlCellType),
                                                Type.Missing, Type.Missing,
                                                SearchOrder:=xlDirectionTypeSearch2,
                                                SearchDirection:=xlSearchDirectionTypePrevious).Column
                GetTableEndAddress = .Cells(PosEndPointRaw, PosEndPointColumn).Address(False, False)
            Else
                'Определение адреса последней ячейки если она нормально была обозначена
                GetTableEndAddress = .Range(StartAddress).SpecialCells(xlCellType).Address(False, False, Excel.XlReferenceStyle.xlA1, Type.Missing, Type.Missing)
            End If
        End With
        xlWorkSheets = Nothing
        ' This keeps the normal path from falling into the error handler.
        Exit Function

Err_Exit:
        ' The error is cleared so it does not leak to the caller through Err.
        Err.Clear()
        Exit Function
    End Function

    ''' <summary>
    ''' Запись диапазона таблицы в массив
    ''' </summary>
    ''' <returns>Массив значений с данными из таблицы</returns>
    Public Shared Function GetMasValuesSheet() As Object
        Try
            'Адрес стартового рабочего листа
            Dim TempSheetName As String = My.Settings.SettingSheetName
            Dim TempStartAddress As String

            Dim TempAddress As String = Nothing
            ' The end corner of the ticker table is the last cell found from the ticker range
            ' start.
            TempStartAddress = cSheetExcelBulkQuotes.GetTableEndAddress(TempSheetName, BulkQuotesXLManager.BulkQuotes_RangeTicker) 'Start_Address

            Dim PosEndPointRaw As Integer = 0
            ' The array always runs to the status-message column, whatever the used width is.
            Dim PosEndPointColumn As Integer = velranoEnums.ColumnNameTable.ColumnLastStatusMessage
            Dim ColxlDirection As Excel.Range = Nothing
            Dim TempSheetLoadLastAddress As String = Nothing
            Dim Temp_Value As Object(,) = Nothing

            With MyExcelProperties.MyExcel
                TempAddress = .Range(BulkQuotesXLManager.BulkQuotes_RangeTicker, Type.Missing).Address(False, False, Excel.XlReferenceStyle.xlA1, Type.Missing, Type.Missing)
                Dim xlWorkSheets = .Worksheets(TempSheetName)
                ColxlDirection = xlWorkSheets.Range(TempAddress & cSheetExcelBulkQuotes.GetSplitterRange & TempStartAddress)
                'получение размера массива 
                PosEndPointRaw = ColxlDirection.Rows.Count
                'Определение адреса последней ячейки в листе 
                TempSheetLoadLastAddress = ColxlDirection.Cells(PosEndPointRaw, PosEndPointColumn).Address(False, False)
                ' Value of a multi-cell range comes back as a 1-based two-dimensional Object
                ' array.
                Temp_Value = xlWorkSheets.Range(TempAddress & cSheetExcelBulkQuotes.GetSplitterRange & TempSheetLoadLastAddress).Value
                xlWorkSheets = Nothing
            End With

            ' On any exception the Catch swallows it and the function returns Nothing.
            GetMasValuesSheet = Temp_Value
        Catch ex As Exception
        End Try
    End Function

    Private Shared Sub SetOurFilterExcel(ByRef dateend As Integer, ByRef dateNT As Integer)
        Dim TempSheetName As String = My.Settings.SettingSheetName
        Dim TEMPADR As String

        With MyExcelProperties.MyExcel
            Dim xlWorkSheets = .Worksheets(TempSheetName)
            ' Existing filters are cleared first so the new filter does not stack on an old one.
            xlWorkSheets.RemoveAllFilters()

            ' dateend is the field, the column index within the ticker range. dateNT is the
            ' criterion.
            TEMPADR = xlWorkSheets.Range(BulkQuotesXLManager.BulkQuotes_RangeTicker).Address(False, False)
            xlWorkSheets.Range(TEMPADR).AutoFilter(dateend, dateNT)
            xlWorkSheets = Nothing
        End With

    End Sub

End Class
