' Stands in for the maker's quote loader (AxdlLibrary.MainLoader), which reads local CSV files here instead of calling the quote servers.

Namespace AxdlLibrary

    ''' <summary>
    ''' Answers each StartLoad... call on a worker thread: OnRequestStart, then the request's file
    ''' is read into its response, then OnRequestFinished. The quotes of a ticker are in
    ''' DataFolder/source/TICKER.csv (source Yahoo, Google, PIFIN, YahooDividends, YahooOptions or
    ''' CBOE; the ticker upper-cased), a header line first, numbers and dates (yyyy-MM-dd) in the
    ''' invariant culture:
    ''' Yahoo and Google: Date,Open,High,Low,Close,Volume,AdjClose;
    ''' PIFIN: Date,Open,High,Low,Close,Volume,OpenInterest;
    ''' YahooDividends: Date,Dividend;
    ''' YahooOptions and CBOE: the header Date,Price,Change,Bid,Ask,Size,Volume and the underlying
    ''' stock's line (Yahoo reads neither), then the header
    ''' Type,Expiration,Strike,Symbol,Last,Change,Bid,Ask,Volume,OpenInterest and one line per
    ''' option, Type being Call or Put.
    ''' A ticker without a file (or a file that cannot be read) raises OnRequestWebExceprion, and
    ''' OnRequestFinished then hands over the request with no response. Nothing times out here, so
    ''' OnRequestTimeOut is never raised.
    ''' </summary>
    Public Class MainLoader

        Public Event OnRequestStart(ByVal request As AxdlRequest)
        Public Event OnRequestFinished(ByVal request As AxdlRequest)
        Public Event OnRequestTimeOut(ByVal request As AxdlRequest)
        Public Event OnRequestWebExceprion(ByVal e As WebException, ByVal request As AxdlRequest)

        ''' <summary>
        ''' The folder named by the environment variable AXDL_DATA_DIR, else the folder AxdlData
        ''' beside this assembly.
        ''' </summary>
        Public Shared ReadOnly Property DataFolder As String
            Get
                Dim folder As String = Environment.GetEnvironmentVariable("AXDL_DATA_DIR")
                If String.IsNullOrEmpty(folder) Then
                    folder = Path.Combine(Path.GetDirectoryName(GetType(MainLoader).Assembly.Location), "AxdlData")
                End If
                Return folder
            End Get
        End Property

        ''' <summary>
        ''' Daily bars from startDate to endDate, newest first; period "w" or "m" (any case) makes
        ''' weekly or monthly bars of them, any other value leaves them daily.
        ''' </summary>
        Public Sub StartLoadYahooHistoricalData(ByVal startDate As Date, ByVal endDate As Date, ByVal ticker As String, ByVal period As String)
            Start(New LoadYahooHistoricalDataRequest, "Yahoo", ticker,
                  Function(lines) New LoadYahooHistoricalDataResponse With {
                      .HistoricalData = New YahooHistoricalData With {.TickerName = ticker,
                          .ParameterList = NewestFirst(ReadHistory(Of YahooHistoricalParameter)(lines, startDate, endDate, period))}})
        End Sub

        ''' <summary>
        ''' As StartLoadYahooHistoricalData, from the Google files.
        ''' </summary>
        Public Sub StartLoadGoogleHistoricalData(ByVal startDate As Date, ByVal endDate As Date, ByVal ticker As String, ByVal period As String)
            Start(New LoadGoogleHistoricalDataRequest, "Google", ticker,
                  Function(lines) New LoadGoogleHistoricalDataResponse With {
                      .HistoricalData = New GoogleHistoricalData With {.TickerName = ticker,
                          .ParameterList = NewestFirst(ReadHistory(Of GoogleHistoricalParameter)(lines, startDate, endDate, period))}})
        End Sub

        ''' <summary>
        ''' Daily bars from startDate to endDate, oldest first.
        ''' </summary>
        Public Sub StartLoadPifinHistoricalData(ByVal ticker As String, ByVal startDate As Date, ByVal endDate As Date)
            Start(New LoadPIFINHistoricalDataRequest, "PIFIN", ticker,
                  Function(lines) New LoadPIFINHistoricalDataResponse With {
                      .PIFINHistoricalData = New PIFINHistoricalData With {.TickerName = ticker,
                          .ParameterList = ReadHistory(Of PIFINHistoricalParameter)(lines, startDate, endDate, Nothing)}})
        End Sub

        ''' <summary>
        ''' Dividends paid from startDate to endDate, oldest first.
        ''' </summary>
        Public Sub StartLoadYahooDividendsData(ByVal ticker As String, ByVal startDate As Date, ByVal endDate As Date)
            Start(New LoadYahooDividendsDataRequest, "YahooDividends", ticker,
                  Function(lines) New LoadYahooDividendsDataResponse With {
                      .YahooDividendData = New YahooDividendData With {.TickerName = ticker,
                          .Dividends = CsvRecord.Table(lines, 0).
                              Select(Function(record) New YahooDividend With {.DividendDate = record.Day("Date"), .Dividend = record.Number("Dividend")}).
                              Where(Function(dividend) dividend.DividendDate.Date >= startDate.Date AndAlso dividend.DividendDate.Date <= endDate.Date).
                              OrderBy(Function(dividend) dividend.DividendDate).ToList()}})
        End Sub

        Public Sub StartLoadYahooOptionsData(ByVal ticker As String)
            Start(New LoadYahooOptionsDataRequest, "YahooOptions", ticker,
                  Function(lines) New LoadYahooOptionsDataResponse With {
                      .YahooOptionData = New YahooOptionsData With {.Name = ticker,
                          .CallOptions = Chain(lines, "Call").Select(Function(record) New YahooOption(record)).ToList(),
                          .PutOptions = Chain(lines, "Put").Select(Function(record) New YahooOption(record)).ToList()}})
        End Sub

        Public Sub StartLoadCBOEOptionsData(ByVal ticker As String)
            Start(New LoadCBOEOptionDataRequest, "CBOE", ticker,
                  Function(lines)
                      Dim stock As New CsvRecord(lines(0), lines(1))
                      Return New LoadCBOEOptionDataResponse With {
                          .Stock = New CBOEStock With {.Name = ticker,
                              .StockDate = stock.Day("Date"),
                              .Price = stock.Number("Price"),
                              .Net = stock.Number("Change"),
                              .Bid = stock.Number("Bid"),
                              .Ask = stock.Number("Ask"),
                              .Size = stock.Number("Size"),
                              .Volume = stock.Number("Volume"),
                              .CallOptions = Chain(lines, "Call").Select(Function(record) New CBOEOption(record)).ToList(),
                              .PutOptions = Chain(lines, "Put").Select(Function(record) New CBOEOption(record)).ToList()}}
                  End Function)
        End Sub

        ''' <summary>
        ''' Runs the request on a worker thread: answer turns the file's non-blank lines into the
        ''' response.
        ''' </summary>
        Private Sub Start(ByVal request As AxdlRequest, ByVal source As String, ByVal ticker As String, ByVal answer As Func(Of String(), Object))
            request.GetRequestUrl = Path.Combine(DataFolder, source, ticker.ToUpperInvariant() & ".csv")
            Task.Run(Sub()
                         RaiseEvent OnRequestStart(request)
                         Try
                             If Not File.Exists(request.GetRequestUrl) Then
                                 Throw New WebException("The remote server returned an error: (404) Not Found.", Nothing, WebExceptionStatus.ProtocolError, Nothing)
                             End If
                             request.Response = answer(File.ReadAllLines(request.GetRequestUrl).Where(Function(line) line.Trim() <> String.Empty).ToArray())
                         Catch e As Exception
                             RaiseEvent OnRequestWebExceprion(If(TryCast(e, WebException), New WebException(e.Message, e)), request)
                         End Try
                         RaiseEvent OnRequestFinished(request)
                     End Sub)
        End Sub

        ''' <summary>
        ''' The days from startDate to endDate, oldest first, made into bars of period ("w" a bar per
        ''' week from Monday, "m" per calendar month, else per day); a bar has its first day's date.
        ''' </summary>
        Private Shared Function ReadHistory(Of T As {HistoricalParameter, New})(ByVal lines() As String, ByVal startDate As Date, ByVal endDate As Date, ByVal period As String) As List(Of T)
            Dim days As New List(Of T)
            For Each record As CsvRecord In CsvRecord.Table(lines, 0)
                Dim day As New T
                day.Read(record)
                If day.QuoteDate.Date >= startDate.Date AndAlso day.QuoteDate.Date <= endDate.Date Then days.Add(day)
            Next

            Dim bars As New List(Of T)
            For Each day As T In days.OrderBy(Function(quote) quote.QuoteDate)
                If bars.Count > 0 AndAlso PeriodStart(bars.Last().QuoteDate, period) = PeriodStart(day.QuoteDate, period) Then
                    bars.Last().Merge(day)
                Else
                    bars.Add(day)
                End If
            Next
            Return bars
        End Function

        ''' <summary>
        ''' The first day of the week (Monday) or month that day falls in, for period "w" or "m";
        ''' the day itself otherwise.
        ''' </summary>
        Private Shared Function PeriodStart(ByVal day As Date, ByVal period As String) As Date
            Select Case LCase(period)
                Case "w"
                    Return day.Date.AddDays(-((CInt(day.DayOfWeek) + 6) Mod 7))
                Case "m"
                    Return New Date(day.Year, day.Month, 1)
                Case Else
                    Return day.Date
            End Select
        End Function

        Private Shared Function NewestFirst(Of T)(ByVal bars As List(Of T)) As List(Of T)
            bars.Reverse()
            Return bars
        End Function

        ''' <summary>
        ''' The options of kind (Call or Put) from the option lines (after the stock's two lines),
        ''' in ascending order of expiration, then strike.
        ''' </summary>
        Private Shared Function Chain(ByVal lines() As String, ByVal kind As String) As IEnumerable(Of CsvRecord)
            Return CsvRecord.Table(lines, 2).
                Where(Function(record) String.Equals(record.Text("Type"), kind, StringComparison.OrdinalIgnoreCase)).
                OrderBy(Function(record) record.Day("Expiration")).
                ThenBy(Function(record) record.Number("Strike"))
        End Function

    End Class

End Namespace
