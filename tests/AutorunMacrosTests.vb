''' <summary>The autorun macros and the tool functions.</summary>
Public Class AutorunMacrosTests
    ''' <summary>
    ''' The number of quotes NewHistory writes; with the section line in row 1 and the headers in
    ''' row 2 they fill rows 3 to 42, which is where addresses such as H3:H42, H42 and M42 below
    ''' come from.
    ''' </summary>
    Private Const Rows As Integer = 40

    ''' <summary>
    ''' A fixed close series, a sine wave on a rising trend, so every expected indicator value can
    ''' be recomputed from the same formula instead of being read back from the sheet; for example
    ''' CloseAt(0) = 100 because Sin(0) = 0.
    ''' </summary>
    Private Shared Function CloseAt(i As Integer) As Double
        Return 100 + 5 * Math.Sin(i / 3.0) + i * 0.3
    End Function

    ''' <summary>
    ''' High is 1 to 3 above the close (i Mod 3 gives 0, 1 or 2) and low is 1 or 2 below it, so each
    ''' high is above each low of the same day; for i = 0 this gives high 101 and low 99.
    ''' </summary>
    Private Shared Function HighAt(i As Integer) As Double
        Return CloseAt(i) + 1 + (i Mod 3)
    End Function

    Private Shared Function LowAt(i As Integer) As Double
        Return CloseAt(i) - 1 - (i Mod 2)
    End Function

    ''' <summary>
    ''' A fresh workbook whose sheet "IBM" holds a daily history as a download writes it: a section
    ''' line in A1, the headers on row 2 and 40 quotes from row 3, oldest first (or newest first).
    ''' </summary>
    Private Shared Function NewHistory(Optional newestFirst As Boolean = False) As Excel.Worksheet
        Dim app = Ui.NewExcel()
        BulkQuotesXLManager.LoadAllConstantLanguage()
        Dim sheet As Excel.Worksheet = app.ActiveWorkbook.Worksheets(1)
        sheet.Name = "IBM"
        Dim s = Ui.Settings
        ' Written to columns A to G in this order, the same order as the field list RunMacro
        ' passes, so Close is column E and Adj.Close column G.
        Dim headers = {s.HeadersDate, s.HeadersOpen, s.HeadersHigh, s.HeadersLow, s.HeadersClose, s.HeadersVolume, s.HeadersAdjClose}
        sheet.Range("A1").Value = "IBM daily"
        For c = 0 To 6
            sheet.Cells(2, c + 1).Value = headers(c)
        Next
        For i = 0 To Rows - 1
            ' Quote i goes to row i + 3, or to row 42 - i when newestFirst; the date still grows
            ' with i, so for example i = 0 lands in row 3 oldest first and in row 42 newest first.
            Dim r = If(newestFirst, Rows - 1 - i, i) + 3
            sheet.Cells(r, 1).Value = New Date(2024, 1, 1).AddDays(i)
            ' Open is always half a point under the close, and the adjusted close equals the
            ' close, so the two close columns hold the same numbers.
            sheet.Cells(r, 2).Value = CloseAt(i) - 0.5
            sheet.Cells(r, 3).Value = HighAt(i)
            sheet.Cells(r, 4).Value = LowAt(i)
            sheet.Cells(r, 5).Value = CloseAt(i)
            sheet.Cells(r, 6).Value = 1000 + i
            sheet.Cells(r, 7).Value = CloseAt(i)
        Next
        Return sheet
    End Function

    ''' <summary>
    ''' Every call reads the same table: section line at A1, ticker IBM, all seven fields and daily
    ''' periodicity; the default order matches the oldest-first layout NewHistory writes by default.
    ''' </summary>
    Private Shared Sub RunMacro(macros As String, Optional order As velranoEnums.Order = velranoEnums.Order.Ascending, Optional sheetName As String = "IBM")
        Dim start = "A1", ticker = "IBM", fields = "Date;Open;High;Low;Close;Volume;Adj.Close", periodicity = "d"
        cRumMacros.RunMacro(sheetName, start, macros, order, ticker, fields, periodicity)
    End Sub

    ''' <summary>
    ''' The reference EMA seeds with the plain average of the first p closes (indices 0 to p - 1),
    ''' then smooths with the factor 2 / (p + 1) from index p up to i. For p = 12 the factor is
    ''' 2/13; for i = p - 1 the loop does not run and the seed is returned, so at i = 25 Ema(26, 25)
    ''' is the plain average of the first 26 closes.
    ''' </summary>
    Private Shared Function Ema(p As Integer, i As Integer) As Double
        Dim e = Enumerable.Range(0, p).Average(Function(k) CloseAt(k))
        For k = p To i
            e += 2 / (p + 1) * (CloseAt(k) - e)
        Next
        Return e
    End Function

    <Fact>
    Public Sub IndicatorMacrosWriteTheirColumnsRightOfTheTable()
        Dim sheet = NewHistory()

        ' The four macros, split on semicolons, fill the free columns right of the table in list
        ' order: H, I, J and K. The header in row 2 names each indicator with its parameters and a
        ' trailing comma, and williamsralert, given no arguments, shows 14, -80 and -20 there.
        RunMacro("rsi 14;movavg 5;macd 12,26;williamsralert")

        Assert.Equal({"RSI:14,", "MovAvg:5,", "MACD:12,26,", "WilliamsRAlert:14,-80,-20,"},
                     {sheet.Range("H2").Value, sheet.Range("I2").Value, sheet.Range("J2").Value, sheet.Range("K2").Value})
        For i = 0 To Rows - 1
            Dim row = sheet.Range("A" & (i + 3))
            ' RSI 14 needs 14 changes, each against the day before, so quotes 0 to 13 stay blank
            ' and the first value is at i = 14, built from the changes k = 1 to 14. The expected
            ' value is the plain ratio of the summed gains to the summed moves, with no smoothing.
            If i < 14 Then
                Assert.True(String.IsNullOrEmpty(CStr(row.Cells(1, 8).Value)))
            Else
                Dim gains = Enumerable.Range(i - 13, 14).Sum(Function(k) Math.Max(CloseAt(k) - CloseAt(k - 1), 0))
                Dim losses = Enumerable.Range(i - 13, 14).Sum(Function(k) Math.Max(CloseAt(k - 1) - CloseAt(k), 0))
                Assert.Equal(100 * gains / (gains + losses), CDbl(row.Cells(1, 8).Value), 9)
            End If
            ' The 5-day average first appears at i = 4, over closes 0 to 4; rows for i = 0 to 3
            ' stay blank.
            If i < 4 Then
                Assert.True(String.IsNullOrEmpty(CStr(row.Cells(1, 9).Value)))
            Else
                Assert.Equal(Enumerable.Range(i - 4, 5).Average(Function(k) CloseAt(k)), CDbl(row.Cells(1, 9).Value), 9)
            End If
            ' MACD 12,26 first appears when the 26-day EMA has its seed, at i = 25; its value is
            ' the 12-day EMA minus the 26-day EMA on the same day.
            If i < 25 Then
                Assert.True(String.IsNullOrEmpty(CStr(row.Cells(1, 10).Value)))
            Else
                Assert.Equal(Ema(12, i) - Ema(26, i), CDbl(row.Cells(1, 10).Value), 9)
            End If
            ' Williams %R looks at the 14 highs and lows up to day i, so the first value is at i =
            ' 13. r runs from -100 to 0. At -80 or below the cell shows alert text 1, at -20 or
            ' above text 2, otherwise text 0; for example r = -85 gives ArrayAlertFunctions(1).
            If i < 13 Then
                Assert.True(String.IsNullOrEmpty(CStr(row.Cells(1, 11).Value)))
            Else
                Dim hh = Enumerable.Range(i - 13, 14).Max(Function(k) HighAt(k))
                Dim ll = Enumerable.Range(i - 13, 14).Min(Function(k) LowAt(k))
                Dim r = -100 * (hh - CloseAt(i)) / (hh - ll)
                Dim level = If(r <= -80, 1, If(r >= -20, 2, 0))
                Assert.Equal(BulkQuotesXLManager.ArrayAlertFunctions(level), CStr(row.Cells(1, 11).Value))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Average gains and average changes are two indicators with their own headers; on a falling
    ''' series the average gain is a real 0 right after its warm-up, not a blank.
    ''' </summary>
    <Fact>
    Public Sub AverageGainsAndAverageChangesKeepTheirOwnHeadersAndWarmUp()
        Dim sheet = NewHistory()
        For i = 0 To Rows - 1
            ' Overwrites the closes with 198, 197, … so that every day's change is exactly -1.
            sheet.Cells(i + 3, 5).Value = 200 - i
        Next

        RunMacro("averagepositivechanges 3;averagechanges 3")

        ' The two macros keep separate headers in H and I. H5 (i = 2) is still blank, while H6 (i
        ' = 3) is the first value, over the changes k = 1 to 3. No change is a gain, so the
        ' average gain is 0, and the average change is -1.
        Assert.Equal({"AverageGains:3,", "AverageChanges:3,"}, {sheet.Range("H2").Value, sheet.Range("I2").Value})
        Assert.True(String.IsNullOrEmpty(CStr(sheet.Range("H5").Value)))
        ' The generic Equal(Of Object) compares against the Double 0.0 itself, so a blank or
        ' empty-string cell would fail here, where CDbl would have turned it into 0.
        Assert.Equal(Of Object)(0.0, sheet.Range("H6").Value)
        Assert.Equal(-1.0, CDbl(sheet.Range("I6").Value))
    End Sub

    ''' <summary>The data bar goes on the result even where the column already has a conditional format.</summary>
    <Fact>
    Public Sub DataBarFormatsTheResultOverAnEarlierCondition()
        Dim sheet = NewHistory()
        ' Puts a cell-value condition on the result column before the macro runs; the assertions
        ' then require the data bar to be FormatConditions(1) of that range all the same.
        sheet.Range("H3:H42").FormatConditions.Add(Excel.XlFormatConditionType.xlCellValue, Excel.XlFormatConditionOperator.xlEqual, "0")

        ' Ui.Run returns the texts of the dialogs shown during the action, so an empty list means
        ' the macro showed no message.
        Dim shown = Ui.Run(Sub() RunMacro("movavg 5"))

        Assert.Empty(shown)
        Dim bar As Object = sheet.Range("H3:H42").FormatConditions(1)
        Assert.True(CBool(bar.ShowValue))
        Assert.Equal(5287936, CInt(bar.BarColor.Color))
    End Sub

    <Fact>
    Public Sub RunOnlyMacrosWritesEachRowsStatusWithExcelsErrorForAnUnknownMacro()
        Dim sheet = NewHistory()
        Dim manager As New BulkQuotesXLManager()
        Ui.Run(Sub() Ui.CallPrivate(manager, "SetupBulkQuotesProject"))
        ' A 1-based 4 × 11 array, like the one Range.Value returns. Row 1 stays empty and rows 2
        ' to 4 get the default row and two IBM rows, so each array row number is the row number in
        ' the settings range where its status is written: the movavg row reports in row 3 and
        ' nosuchmacro in row 4.
        Dim rows = CType(Array.CreateInstance(GetType(Object), {4, 11}, {1, 1}), Object(,))
        Dim values = {({"Default", Nothing, Nothing, "d", "FBT", "IBM", "A1", "YAHOO", "DOHLCVA", Nothing, Nothing}),
                      ({"IBM", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "movavg 5", Nothing}),
                      ({"IBM", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "nosuchmacro", Nothing})}
        For r = 0 To 2
            For c = 0 To 10
                rows(r + 2, c + 1) = values(r)(c)
            Next
        Next

        ' The dialog is modal, so onDialog receives it while it is open. BeginInvoke posts the
        ' selection and click to the form's message loop, so they run once the dialog is up, and
        ' the closing lets ShowDialog return.
        Ui.Run(Sub()
                   Using form As New SelectiveDownloadForm With {.MasValues = rows}
                       form.ShowDialog()
                   End Using
               End Sub,
               onDialog:=Sub(form)
                             If TypeOf form Is SelectiveDownloadForm Then
                                 form.BeginInvoke(Sub()
                                                      Dim selective = CType(form, SelectiveDownloadForm)
                                                      ' Grid rows 1 and 2 are the two IBM rows; grid row 0
                                                      ' is the default row, which is not run.
                                                      selective.DataGridTicker.Rows(1).Selected = True
                                                      selective.DataGridTicker.Rows(2).Selected = True
                                                      selective.ButtonRunOnlyMacros.PerformClick()
                                                      form.Close()
                                                  End Sub)
                             End If
                         End Sub)

        Dim settings As Excel.Worksheet = MyExcelProperties.MyExcel.Worksheets(Ui.Settings.SettingSheetName)
        Dim status = settings.Range(BulkQuotesXLManager.BulkQuotes_RangeTicker)
        Assert.EndsWith(BulkQuotesXLManager.TextMacroExecuted, CStr(status.Cells(3, 11).Value))
        Assert.Equal("MovAvg:5,", sheet.Range("H2").Value)
        ' The unknown macro's row gets Excel's own error text and colour index 3, while the
        ' executed row keeps colour index 0.
        Assert.Contains("Cannot run the macro 'nosuchmacro'", CStr(status.Cells(4, 11).Value))
        Assert.Equal(3, CInt(status.Cells(4, 11).Interior.ColorIndex))
        Assert.Equal(0, CInt(status.Cells(3, 11).Interior.ColorIndex))
        Ui.Settings.Reload()
    End Sub

    <Fact>
    Public Sub ArgumentsFollowTheNameAndEmptyItemsAreSkipped()
        Dim sheet = NewHistory()

        RunMacro("  RSI 21 ;; movavg  M2 , 3 ;")

        Assert.Equal("RSI:21,", sheet.Range("H2").Value)
        Assert.True(String.IsNullOrEmpty(CStr(sheet.Range("H23").Value)))
        Assert.NotNull(sheet.Range("H24").Value)
        Assert.Null(sheet.Range("I2").Value)
        Assert.Equal("MovAvg:3,", sheet.Range("M2").Value)
        ' M42 holds the last quote, i = 39, so the 3-day average there covers closes 37 to 39.
        Assert.Equal((CloseAt(37) + CloseAt(38) + CloseAt(39)) / 3, CDbl(sheet.Range("M42").Value), 9)
    End Sub

    <Fact>
    Public Sub NewestFirstTableHasItsWarmUpAtTheBottom()
        Dim sheet = NewHistory(newestFirst:=True)

        ' With Descending order the newest quote in row 3 is i = 39, so H3 averages closes 35 to
        ' 39. Row 38 holds i = 4, the oldest day with a full window, and rows 39 to 42, the
        ' warm-up, stay blank.
        RunMacro("movavg 5", velranoEnums.Order.Descending)

        Assert.Equal(Enumerable.Range(35, 5).Average(Function(k) CloseAt(k)), CDbl(sheet.Range("H3").Value), 9)
        Assert.Equal(Enumerable.Range(0, 5).Average(Function(k) CloseAt(k)), CDbl(sheet.Range("H38").Value), 9)
        Assert.True(String.IsNullOrEmpty(CStr(sheet.Range("H39").Value)))
    End Sub

    Private Shared Function Failure(macros As String, Optional sheetName As String = "IBM") As String
        ' Runs the macros expecting BulkQuotesXLFunParametersNotValidException and returns its
        ' message so that each case can check the reason text.
        Return Assert.Throws(Of BulkQuotesXLFunParametersNotValidException)(Sub() RunMacro(macros, sheetName:=sheetName)).Message
    End Function

    <Fact>
    Public Sub AFailingMacroThrowsItsReasonAndStopsTheList()
        Dim sheet = NewHistory()
        ' A sheet with no table, used below to reach the error for missing fields.
        MyExcelProperties.MyExcel.ActiveWorkbook.Worksheets.Add().Name = "Empty"

        ' The list stops at the first failure: movavg before it has written H2, and rsi after it
        ' has not written I2. The message names the macro without its arguments, as the next case
        ' with "1, 2" also shows.
        Assert.StartsWith("Cannot run the macro 'nosuchmacro'", Failure("movavg 5;nosuchmacro;rsi 14"))
        Assert.Equal("MovAvg:5,", sheet.Range("H2").Value)
        Assert.Null(sheet.Range("I2").Value)
        Assert.StartsWith("Cannot run the macro 'nosuchmacro'", Failure("nosuchmacro 1, 2"))
        ' Williams %R with only two of its three numbers fails with the indicator name followed by
        ' the invalid-parameters text.
        Assert.Equal("WilliamsRAlert:" & BulkQuotesXLManager.TextParametersAreNotValid, Failure("williamsralert 14,-80"))
        Assert.EndsWith(BulkQuotesXLManager.TextErrorNotFieldsForRunMacros, Failure("rsi 14", "Empty"))
        ' A sheet that does not exist fails with a message that contains the sheet's name.
        Assert.Contains("Missing", Failure("rsi 14", "Missing"))
    End Sub

    <Fact>
    Public Sub ClearRngClearsTheRange()
        Dim sheet = NewHistory()

        ' Clears only the given range: the quotes in rows 3 to 42 go, while the header in A2
        ' stays.
        Assert.True(cSheetExcelBulkQuotes.ClearRNG("IBM", "A3:G42"))

        Assert.Null(sheet.Range("A3").Value)
        Assert.Null(sheet.Range("G42").Value)
        Assert.Equal(Ui.Settings.HeadersDate, sheet.Range("A2").Value)
    End Sub

    <Fact>
    Public Sub CopyDataCopiesTheColumnToEachListedSheet()
        NewHistory()
        Dim sheets = MyExcelProperties.MyExcel.ActiveWorkbook.Worksheets
        sheets.Add().Name = "Closes"
        sheets.Add().Name = "More"

        ' Copies column 5 (Close) to every sheet named in the '*'-separated list, with the same
        ' layout from B1: the header lands in B2 and the last close, CloseAt(39), in B42.
        Assert.True(cSheetExcelBulkQuotes.CopyData(5, "Closes * More", "B1", "IBM"))

        For Each name In {"Closes", "More"}
            Assert.Equal(Ui.Settings.HeadersClose, sheets(name).Range("B2").Value)
            Assert.Equal(CloseAt(39), CDbl(sheets(name).Range("B42").Value))
        Next
    End Sub

    <Fact>
    Public Sub TickerHeaderWritesTheTickerAboveTheLastField()
        Dim sheet = NewHistory()

        Assert.True(cSheetExcelBulkQuotes.TickerHeader("IBM", "IBM", "A1", "Date;Open;High;Low;Close"))

        ' E2 is the header cell of the fifth and last listed field, Close, so the ticker takes the
        ' place of that header.
        Assert.Equal("IBM", sheet.Range("E2").Value)
    End Sub

    <Fact>
    Public Sub CreateSummaryAddsOneRowOfLastValuesPerTicker()
        Dim sheet = NewHistory()
        Dim other As Excel.Worksheet = MyExcelProperties.MyExcel.ActiveWorkbook.Worksheets.Add()
        other.Name = "MSFT"
        ' The MSFT sheet is a copy of the IBM table whose last close is changed to 55.5, so the
        ' two summary rows can be told apart.
        sheet.Range("A1:G42").Copy(other.Range("A1"))
        other.Range("E42").Value = 55.5

        Assert.True(cSheetExcelBulkQuotes.CreateSummary("IBM", "IBM", "A1", velranoEnums.Order.Ascending, "Summary"))
        Assert.True(cSheetExcelBulkQuotes.CreateSummary("MSFT", "MSFT", "A1", velranoEnums.Order.Ascending, "Summary"))

        Dim summary As Excel.Worksheet = MyExcelProperties.MyExcel.ActiveWorkbook.Worksheets("Summary")
        ' The header sits in row 9 and each call adds the next row (IBM 10, MSFT 11). M and N hold
        ' the two names passed in, so the seven fields start at O and Close, the fifth, lands in
        ' S.
        Assert.Equal(Ui.Settings.HeadersClose, summary.Range("S9").Value)
        Assert.Equal({"IBM", "IBM"}, {summary.Range("M10").Value, summary.Range("N10").Value})
        Assert.Equal(CloseAt(39), CDbl(summary.Range("S10").Value))
        Assert.Equal({"MSFT", "MSFT"}, {summary.Range("M11").Value, summary.Range("N11").Value})
        Assert.Equal(55.5, CDbl(summary.Range("S11").Value))
    End Sub

    <Fact>
    Public Sub ExportDataWritesTheTickersFile()
        NewHistory()
        ' A new temporary folder for each run, removed in the Finally block even when an assertion
        ' fails.
        Dim folder = Path.Combine(Path.GetTempPath(), "export-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Try
            Assert.True(cSheetExcelBulkQuotes.ExportData("IBM", "ibm", "A1", velranoEnums.typeDataFormatExportData.CSV, folder, "daily"))

            ' The ticker is passed in lower case, yet the file is named IBM.D.csv, and it holds
            ' exactly one line per quote with no header line.
            Dim lines = File.ReadAllLines(Path.Combine(folder, "IBM.D.csv"))
            Assert.Equal(40, lines.Length)
            ' The first quote, i = 0: close 100, open 99.5, high 101, low 99 and volume 1000,
            ' separated by apostrophes; the adjusted close is not written.
            Assert.Equal("01/01/2024'99.5'101'99'100'1000", lines(0))

            ' A row whose date cell is empty keeps every later field in its place.
            MyExcelProperties.MyExcel.Worksheets("IBM").Range("A5").Value = Nothing
            Assert.True(cSheetExcelBulkQuotes.ExportData("IBM", "ibm", "A1", velranoEnums.typeDataFormatExportData.Metastock, folder, "daily"))
            ' The Metastock file starts with one header line, which Skip(1) drops; A5 is quote i =
            ' 2, so its line is rows(2).
            Dim rows = File.ReadAllLines(Path.Combine(folder, "IBM.D.txt")).Skip(1).Select(Function(line) line.Split("'"c)).ToList()
            Assert.Equal(40, rows.Count)
            Assert.All(rows, Sub(fields) Assert.Equal(10, fields.Length))
            ' The empty date turns into "NULL" and an empty field in positions 2 and 3, and the
            ' line still has ten fields like the others.
            Assert.Equal({"NULL", ""}, rows(2).Skip(2).Take(2))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub TransposeDataWritesTheDatesOnceAndARowPerTicker()
        NewHistory()
        Dim sheet As Excel.Worksheet = MyExcelProperties.MyExcel.ActiveWorkbook.Worksheets.Add()
        sheet.Name = "Transposed"
        Dim dates = {New Date(2024, 1, 1), New Date(2024, 1, 2), New Date(2024, 1, 3)}

        Dim shown = Ui.Run(Sub()
                               ' The first call writes the three dates once in D1:F1 above the
                               ' values and puts the ticker in C2 with its values in D2:F2; the
                               ' second call, at C3, adds only the MSFT row.
                               Assert.True(cSheetExcelBulkQuotes.TransposeData("IBM", "Transposed", "C2", "TimePeriod", dates, {1.5, 2.5, 3.5}))
                               Assert.True(cSheetExcelBulkQuotes.TransposeData("MSFT", "Transposed", "C3", "TimePeriod2", dates, {7.0, 8.0, 9.0}))
                           End Sub)

        ' The default table style colours the dates in its own colours.
        Assert.Empty(shown)
        Assert.Equal(Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(&H5, &H8D, &HC7)), CInt(sheet.Range("D1:F1").Interior.Color))

        Assert.Equal(New Date(2024, 1, 1), CDate(sheet.Range("D1").Value))
        Assert.Equal(New Date(2024, 1, 3), CDate(sheet.Range("F1").Value))
        Assert.Equal({"IBM", "MSFT"}, {sheet.Range("C2").Value, sheet.Range("C3").Value})
        Assert.Equal({1.5, 3.5, 7.0, 9.0}, {CDbl(sheet.Range("D2").Value), CDbl(sheet.Range("F2").Value), CDbl(sheet.Range("D3").Value), CDbl(sheet.Range("F3").Value)})
        ' G1 is empty, so the second call did not add the dates again.
        Assert.Null(sheet.Range("G1").Value)
    End Sub

    <Fact>
    Public Sub StockChartBuildsThePriceAndVolumeCharts()
        Dim sheet = NewHistory()
        Dim d = "A3:A42", o = "B3:B42", h = "C3:C42", l = "D3:D42", c = "E3:E42", v = "F3:F42"

        Assert.True(cSheetExcelBulkQuotes.StockChart("IBM", "A1", 8, "OHLC", 15, 30, sheet, d, o, h, l, c, v, Nothing, Nothing, Nothing))

        Dim charts = sheet.ChartObjects()
        ' Two chart objects are made, the price chart first; the OHLC chart's four series are
        ' open, high, low and close.
        Assert.Equal(2, charts.Count)
        Dim price As Excel.Chart = charts(1).Chart
        Assert.Equal(Excel.XlChartType.xlStockOHLC, price.ChartType)
        Assert.Equal(4, price.SeriesCollection().Count)
        ' The left and top offsets move the price chart from below row 1; it is drawn without a legend.
        Dim a1 = sheet.Range("A1")
        Assert.Equal({CDbl(a1.Left) + 15, CDbl(a1.Top) + CDbl(a1.Height) + 30}, {CDbl(charts(1).Left), CDbl(charts(1).Top)})
        Assert.False(price.HasLegend)
    End Sub
End Class
