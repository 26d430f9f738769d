''' <summary>Download Data and Selective Download, behind the licence check.</summary>
Public Class DownloadTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own quote folder; Dispose deletes it and clears AXDL_DATA_DIR again.
    ''' </summary>
    Private ReadOnly mData As String = Path.Combine(Path.GetTempPath(), "quotes-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mManager As New BulkQuotesXLManager()
    Private ReadOnly mApp As Excel.Application

    ''' <summary>
    ''' A quote folder with a Yahoo history, a Google history and a Yahoo option chain, and a
    ''' settings sheet whose default row sends every table to the sheet "Out".
    ''' </summary>
    Public Sub New()
        ' One folder per source; a ticker with no file, such as ZZZ, makes its row fail with the
        ' 404 text the first test expects.
        Directory.CreateDirectory(Path.Combine(mData, "Yahoo"))
        Directory.CreateDirectory(Path.Combine(mData, "Google"))
        Directory.CreateDirectory(Path.Combine(mData, "YahooOptions"))
        Directory.CreateDirectory(Path.Combine(mData, "CBOE"))
        ' AdjClose is below Close on two of the days, so an adjusted download shows different
        ' prices; on 2024-01-03 the factor is 9 / 12 = 0.75.
        File.WriteAllText(Path.Combine(mData, "Yahoo", "AAA.csv"),
                          "Date,Open,High,Low,Close,Volume,AdjClose" & vbLf & "2024-01-02,10,11,9,10,1000,5" & vbLf &
                          "2024-01-03,12,13,11,12,2000,9" & vbLf & "2024-01-04,14,15,13,14,3000,7" & vbLf)
        File.WriteAllText(Path.Combine(mData, "Google", "BBB.csv"),
                          "Date,Open,High,Low,Close,Volume,AdjClose" & vbLf & "2024-01-03,20,21,19,20,100,20" & vbLf)
        ' One call and one put at the same date and strike 95, so they share a row: the call fills
        ' columns from A and the put from I, its bid 1.1 landing in J.
        File.WriteAllText(Path.Combine(mData, "YahooOptions", "CCC.csv"),
                          "Date,Price,Change,Bid,Ask,Size,Volume" & vbLf & "2024-01-05,100,1.5,99.9,100.1,10,5000" & vbLf &
                          "Type,Expiration,Strike,Symbol,Last,Change,Bid,Ask,Volume,OpenInterest" & vbLf &
                          "Call,2024-02-16,95,CCC240216C95,6.5,0.5,6.4,6.6,120,1000" & vbLf &
                          "Put,2024-02-16,95,CCC240216P95,1.2,-0.1,1.1,1.3,80,900" & vbLf)
        ' Puts at strikes no call has: above the calls of the first date and of the last date; a chain of puts only.
        Dim chain = "Date,Price,Change,Bid,Ask,Size,Volume" & vbLf & "2024-01-05,100,1,99,101,10,5000" & vbLf &
                    "Type,Expiration,Strike,Symbol,Last,Change,Bid,Ask,Volume,OpenInterest" & vbLf
        ' Per date, the strikes are the union of calls and puts: 100, 110 and 120 on the first
        ' date (120 from a put only) and 100 to 130 on the second (130 from a put only).
        ' WriteAllLines ends each line, and the first item begins with the chain text, which
        ' already ends in vbLf.
        File.WriteAllLines(Path.Combine(mData, "YahooOptions", "PPP.csv"),
                           {chain & "Call,2024-02-16,100,C1-100,1,0,1,1,1,1", "Call,2024-02-16,110,C1-110,1,0,1,1,1,1",
                            "Call,2024-03-15,100,C2-100,1,0,1,1,1,1", "Call,2024-03-15,110,C2-110,1,0,1,1,1,1", "Call,2024-03-15,120,C2-120,1,0,1,1,1,1",
                            "Put,2024-02-16,100,P1-100,1,0,1,1,1,1", "Put,2024-02-16,120,P1-120,1,0,1,1,1,1",
                            "Put,2024-03-15,100,P2-100,1,0,1,1,1,1", "Put,2024-03-15,130,P2-130,1,0,1,1,1,1"})
        ' A chain with a single put and no calls, so its row has an empty call side.
        File.WriteAllText(Path.Combine(mData, "YahooOptions", "QQQ.csv"), chain & "Put,2024-02-16,100,Q-100,1,0,1,1,1,1" & vbLf)
        ' The same chain as CCC, stored under the CBOE folder.
        File.Copy(Path.Combine(mData, "YahooOptions", "CCC.csv"), Path.Combine(mData, "CBOE", "DDD.csv"))
        Environment.SetEnvironmentVariable("AXDL_DATA_DIR", mData)
        mApp = Ui.NewExcel()
        BulkQuotesXLManager.LoadAllConstantLanguage()
        ' Called by reflection before Settings is used; the next line already writes to the
        ' settings sheet.
        Ui.Run(Sub() Ui.CallPrivate(mManager, "SetupBulkQuotesProject"))
        ' F2 is the sheet cell of the default row; AddRow leaves the sheet empty, and the tables
        ' of those rows are found on Out.
        Settings.Range("F2").Value = "Out"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("AXDL_DATA_DIR", Nothing)
        Directory.Delete(mData, True)
    End Sub

    Private ReadOnly Property Settings As Excel.Worksheet
        Get
            Return mApp.ActiveWorkbook.Worksheets(Ui.Settings.SettingSheetName)
        End Get
    End Property

    Private ReadOnly Property Out As Excel.Worksheet
        Get
            Return mApp.ActiveWorkbook.Worksheets("Out")
        End Get
    End Property

    ''' <summary>
    ''' Adds a settings row for 2024-01-03 to 2024-01-04, daily, with an empty sheet cell. The rows
    ''' come after the default row in call order, so their statuses show in K3, K4 and K5.
    ''' </summary>
    Private Shared Sub AddRow(ticker As String, source As String, startCell As String, Optional macro As String = "")
        cSheetExcelBulkQuotes.AddNewRecordToSheet(ticker, "2024-01-03", "2024-01-04", "d", "FTB", "", startCell, source, "Date", macro)
    End Sub

    ''' <summary>
    ''' Runs the action; the dialogs it opens go to onDialog, and a download dialog still open after
    ''' ten seconds (a stalled download) is closed.
    ''' </summary>
    Private Shared Function RunWith(action As Action, Optional onDialog As Action(Of Form) = Nothing) As List(Of String)
        Return Ui.Run(action, DialogResult.OK,
                      Sub(form)
                          If TypeOf form Is DownloadForm Then
                              Dim timer As New System.Windows.Forms.Timer With {.Interval = 10000, .Enabled = True}
                              AddHandler timer.Tick, Sub()
                                                         ' Disposing first stops the timer, so Tick closes
                                                         ' the form only once.
                                                         timer.Dispose()
                                                         form.Close()
                                                     End Sub
                          ElseIf onDialog IsNot Nothing Then
                              onDialog(form)
                          End If
                      End Sub)
    End Function

    Private Function RunStep(name As String, Optional onDialog As Action(Of Form) = Nothing) As List(Of String)
        Return RunWith(Sub() Ui.CallPrivate(mManager, name), onDialog)
    End Function

    Private Function HasOut() As Boolean
        Return mApp.ActiveWorkbook.Worksheets.Cast(Of Excel.Worksheet)().Any(Function(sheet) sheet.Name = "Out")
    End Function

    <Fact>
    Public Sub DownloadDataWritesEachRowWhereTheSheetSaysAndItsStatus()
        ' AAA downloads but its macro does not exist, CCC is an option chain, and ZZZ has no file.
        AddRow("AAA", "YAHOO", "A1", "nosuchmacro")
        AddRow("CCC", "YAHOOOPTIONS", "A10")
        AddRow("ZZZ", "YAHOO", "A30")

        Dim shown = RunStep("SetupQuotesData")

        Assert.Empty(shown)
        Assert.StartsWith("AAA", CStr(Out.Range("A1").Value))
        Assert.StartsWith("CCC", CStr(Out.Range("A10").Value))
        Assert.Equal("CCC240216C95", Out.Range("A13").Value)
        Assert.Equal("CCC240216P95", Out.Range("I13").Value)
        Assert.Equal(1.1D, CDec(Out.Range("J13").Value))
        Assert.Null(Out.Range("A30").Value)
        ' AAA's data came, but its status also carries the macro error, so it gets colour index 3,
        ' while the clean CCC row keeps 0.
        Assert.Contains(BulkQuotesXLManager.textDataDownloaded, CStr(Settings.Range("K3").Value))
        Assert.Equal(3, CInt(Settings.Range("K3").Interior.ColorIndex))
        Assert.EndsWith(BulkQuotesXLManager.textDataDownloaded, CStr(Settings.Range("K4").Value))
        ' The missing ZZZ file gives the 404 text followed by the ticker; nothing is written at
        ' A30.
        Assert.StartsWith("The remote server returned an error: (404) Not Found.ZZZ", CStr(Settings.Range("K5").Value))
        Assert.Equal(3, CInt(Settings.Range("K5").Interior.ColorIndex))
        Assert.Equal(0, CInt(Settings.Range("K4").Interior.ColorIndex))
    End Sub

    ''' <summary>Calls and puts merge into one row per date and strike, in date and strike order.</summary>
    <Fact>
    Public Sub OptionChainMergesPutsWithoutCallsInOrder()
        AddRow("PPP", "YAHOOOPTIONS", "A1")
        AddRow("QQQ", "YAHOOOPTIONS", "A20")

        RunStep("SetupQuotesData")

        Assert.EndsWith(BulkQuotesXLManager.textDataDownloaded, CStr(Settings.Range("K3").Value))
        Assert.EndsWith(BulkQuotesXLManager.textDataDownloaded, CStr(Settings.Range("K4").Value))
        ' Rows 4 to 6 hold the first date, row 7 heads the second date.
        Dim rows = {4, 5, 6, 8, 9, 10, 11}
        Assert.Equal({"C1-100", "C1-110", Nothing, "C2-100", "C2-110", "C2-120", Nothing}, rows.Select(Function(r) Out.Cells(r, 1).Value))
        Assert.Equal({"P1-100", Nothing, "P1-120", "P2-100", Nothing, Nothing, "P2-130"}, rows.Select(Function(r) Out.Cells(r, 9).Value))
        ' QQQ starts at A20, so its first option row is 23, and having only a put it leaves A23
        ' empty.
        Assert.Equal({Nothing, "Q-100"}, {Out.Range("A23").Value, Out.Range("I23").Value})
    End Sub

    ''' <summary>A CBOE chain that cannot be written is the row's download error, and the next row runs.</summary>
    <Fact>
    Public Sub AFailedOptionChainIsReportedAndTheNextRowRuns()
        AddRow("DDD", "CBOEOPTIONS", "A1")
        AddRow("AAA", "YAHOO", "A30")

        RunStep("SetupQuotesData")

        ' The failed CBOE row gets the download error and colour 3, and the AAA row after it still
        ' downloads.
        Assert.EndsWith(BulkQuotesXLManager.textDownloadError, CStr(Settings.Range("K3").Value))
        Assert.Equal(3, CInt(Settings.Range("K3").Interior.ColorIndex))
        Assert.EndsWith(BulkQuotesXLManager.textDataDownloaded, CStr(Settings.Range("K4").Value))
    End Sub

    <Fact>
    Public Sub SelectiveDownloadRunsOnlyTheTickedRows()
        AddRow("AAA", "YAHOO", "A1")
        AddRow("CCC", "YAHOOOPTIONS", "A10")
        ' B4 is the second row's start date; the grid shows it as 03.01.2024.
        Settings.Range("B4").Value = #2024-01-03#
        Dim shownDate As Object = Nothing

        Dim shown = RunStep("SetupQuotesDataSelective",
                            Sub(form)
                                Dim selective = DirectCast(form, SelectiveDownloadForm)
                                selective.BeginInvoke(Sub()
                                                          shownDate = selective.DataGridTicker.Rows(2).Cells(1).Value
                                                          selective.DataGridTicker.ClearSelection()
                                                          ' Grid row 2 is the CCC row, settings row 4, so only
                                                          ' CCC downloads: A1 on Out stays empty and K3 is not
                                                          ' written.
                                                          selective.DataGridTicker.Rows(2).Selected = True
                                                          selective.ButtonRun.PerformClick()
                                                          selective.Close()
                                                      End Sub)
                            End Sub)

        Assert.Empty(shown)
        Assert.Equal("03.01.2024", shownDate)
        Assert.Null(Out.Range("A1").Value)
        Assert.Equal("CCC240216C95", Out.Range("A13").Value)
        Assert.Null(Settings.Range("K3").Value)
        Assert.EndsWith(BulkQuotesXLManager.textDataDownloaded, CStr(Settings.Range("K4").Value))
    End Sub

    <Fact>
    Public Sub RunOnlyMacrosDownloadsNothingAndReportsARowWithoutMacro()
        AddRow("AAA", "YAHOO", "A1")
        AddRow("CCC", "YAHOOOPTIONS", "A10")

        RunStep("SetupQuotesDataSelective",
                Sub(form)
                    Dim selective = DirectCast(form, SelectiveDownloadForm)
                    selective.BeginInvoke(Sub()
                                              selective.DataGridTicker.ClearSelection()
                                              selective.DataGridTicker.Rows(2).Selected = True
                                              selective.ButtonRunOnlyMacros.PerformClick()
                                              selective.Close()
                                          End Sub)
                End Sub)

        ' Running only the macros downloads nothing, so no Out sheet is created. The selected CCC
        ' row has no macro and gets TextErrorNoAutoMacro with colour 3, and the unselected AAA row
        ' gets no status.
        Assert.False(HasOut())
        Assert.EndsWith(BulkQuotesXLManager.TextErrorNoAutoMacro, CStr(Settings.Range("K4").Value))
        Assert.Equal(3, CInt(Settings.Range("K4").Interior.ColorIndex))
        Assert.Null(Settings.Range("K3").Value)
    End Sub

    ''' <summary>
    ''' A table is its section title with the headers on the row below and the quotes under them
    ''' (where CreateSummary and TickerHeader read them); an adjusted Yahoo source scales the prices
    ''' by AdjClose / Close; only the days inside the row's dates come. A fields cell that is empty
    ''' selects every column (the field names are hidden texts).
    ''' </summary>
    <Fact>
    Public Sub AdjustedYahooRowWritesAdjustedPricesInsideItsDates()
        ' A 0-based 1 × 11 row given straight to DownloadForm, with start cell B2 and an empty
        ' fields cell. The factor AdjClose / Close gives 12 × 9/12 = 9 for the open of 2024-01-03
        ' in C4, and the adjusted close of 2024-01-04, 7, stays as it is in H5.
        Dim row As Object(,) = {{"AAA", "2024-01-03", "2024-01-04", "d", "FTB", "Out", "B2", "YAHOOADJUSTICLOSEM", "", "", 3}}

        RunWith(Sub()
                    Using form As New DownloadForm With {.MasRun = row, .MethodProcessExecute = velranoEnums.ProcessExecute.ExecuteDownloadAndRunMacro}
                        form.ShowDialog()
                    End Using
                End Sub)

        Assert.StartsWith("AAA", CStr(Out.Range("B2").Value))
        Assert.Equal(Ui.Settings.HeadersDate, Out.Range("B3").Value)
        Assert.Equal(Ui.Settings.HeadersOpen, Out.Range("C3").Value)
        Assert.Equal(Ui.Settings.HeadersAdjClose, Out.Range("H3").Value)
        Assert.Equal(#1/3/2024#, CDate(Out.Range("B4").Value))
        Assert.Equal(9D, CDec(Out.Range("C4").Value))
        Assert.Equal(7D, CDec(Out.Range("H5").Value))
        ' 2024-01-02 is outside the row's dates, so only two quotes come and B6 is empty.
        Assert.Null(Out.Range("B6").Value)
        Assert.EndsWith(BulkQuotesXLManager.textDataDownloaded, CStr(Settings.Range("K3").Value))
    End Sub

    ''' <summary>Each check of a sheet row names the bad cell and stops before any download.</summary>
    <Theory>
    <InlineData("A4", "")>
    <InlineData("B4", "2024-02-01")>
    <InlineData("D4", "hourly")>
    <InlineData("E4", "up")>
    <InlineData("G4", "no cell")>
    <InlineData("H4", "BING")>
    <InlineData("I4", "Date,Price")>
    Public Sub EachRowCheckNamesTheBadCellAndStops(cell As String, value As String)
        AddRow("AAA", "YAHOO", "A1")
        AddRow("BBB", "GOOGLE", "A10")
        ' Row 4 is the second row, BBB; each case spoils one of its cells, and the first dialog
        ' shown must name that cell.
        Settings.Range(cell).Value = value

        Dim shown = RunStep("SetupQuotesData")

        Assert.Equal(BulkQuotesXLManager.TextErrorDataValue & " " & cell, shown(0))
    End Sub

    <Fact>
    Public Sub SheetChecksStopWithTheirOwnMessage()
        ' No rows are added, so only the default row is there. Then the BulkQuotes_RangeTicker
        ' name is deleted, then the sheet is renamed. The third run has both faults and still
        ' reports the sheet, so the sheet check runs before the range check.
        Dim tooFew = RunStep("SetupQuotesData")
        mApp.ActiveWorkbook.Names.Item(BulkQuotesXLManager.BulkQuotes_RangeTicker).Delete()
        Dim noRange = RunStep("SetupQuotesData")
        Settings.Name = "Other"
        Dim noSheet = RunStep("SetupQuotesData")

        ' The two texts are private shared fields of BulkQuotesXLManager, read through reflection.
        Dim text = Function(field As String) CStr(GetType(BulkQuotesXLManager).GetField(field, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing))
        Assert.Equal({"Error: no address on sheet " & Ui.Settings.SettingSheetName}, tooFew)
        Assert.Equal({text("TextErrorRange")}, noRange)
        Assert.Equal({text("TextErrorSheetName")}, noSheet)
    End Sub
End Class
