' Downloads quotes, dividends or option chains for a list of tickers one at a time and writes each
' result into an Excel sheet, or runs only a macro for each ticker. Callers set MasRun to a
' two-dimensional array with one row per ticker, plus options such as decimal places and option
' layout, and then show the form. Form_Shown resets the state and starts either
' NextIndexQueonstQuotes or NextIndexRunMacro. Each download goes through mLoader, and
' OnRequestFinished marshals the finished request to the UI thread. There a handler for that
' source builds a sheet array, writes it and a status message, increments indexTicker and calls
' NextIndexQueonstQuotes again, so the tickers form one chain of requests. The array builders and
' the sheet writers share the ColumnFormats list, so each builder must run right before the write
' that uses its formats.
Imports AxdlLibrary
Imports AxdlLibrary.Api.Requests
Imports AxdlLibrary.Api.Data
Imports AxdlLibrary.Api.Responses
Imports AxdlLibrary.Enums

''' <summary>
''' Holds the run settings as properties that the caller fills before Show, and the current position
''' in MasRun as indexTicker, which every handler reads to find its row.
''' </summary>
Public Class DownloadForm

    ''' <summary>
    ''' Raises the request events that the constructor subscribes to. Every download in this class
    ''' starts through one of its StartLoad methods in NextIndexQueonstQuotes.
    ''' </summary>
    Private ReadOnly mLoader As MainLoader
    ''' <summary>
    ''' Layout for option chains. Only the Classic value takes the grouped-by-expiration path in the
    ''' CBOE and Yahoo option handlers; any other value writes the flat 18-column table.
    ''' </summary>
    Private mTypeViewOptions As velranoEnums.TypeViewOptions
    ''' <summary>
    ''' Source of the current ticker, decoded per row in NextIndexQueonstQuotes. It picks the
    ''' StartLoad call and, through NameDataCource, the source name used in section titles and error
    ''' texts.
    ''' </summary>
    Private mServerID As velranoEnums.TypeWebRequest
    Private mIndexTableStil As velranoEnums.IndexTableStil
    ''' <summary>
    ''' Number of zeros the array builders append to the base number format for price columns. With
    ''' 2 the format ends in two zeros; with 0, the constructor default, none are added.
    ''' </summary>
    Private mDecimalPlace As Integer
    ''' <summary>
    ''' Rows of the run list, one per ticker, read as MasRun(row, column). Columns are found through
    ''' getindex, and indexTicker chooses the row.
    ''' </summary>
    Private mMasRun As Object
    ''' <summary>
    ''' Row of MasRun for the ticker being processed. Form_Shown resets it, and each response
    ''' handler adds one before starting the next ticker.
    ''' </summary>
    Private mIndexTicker As Integer
    ''' <summary>
    ''' Set per ticker from the data source column. When True, the Yahoo history builder scales
    ''' open, high, low and close by AdjClose divided by Close.
    ''' </summary>
    Private mIndexAdjustValues As Boolean
    ''' <summary>
    ''' Chosen by the caller before showing the form. Form_Shown uses it to pick the download chain
    ''' or the macro-only loop, and RunAutoRunMacro reports a missing macro name only in macro-only
    ''' mode.
    ''' </summary>
    Private mMethodProcessExecute As velranoEnums.ProcessExecute
    ''' <summary>
    ''' Total number of tickers, set in Form_Shown from MasRun's first dimension.
    ''' </summary>
    Private mSummCountTickers As Long = 0
    ''' <summary>
    ''' Count of tickers shown so far. outputcurrentTicker receives it ByRef and increments it
    ''' before updating the progress bar and the counter label.
    ''' </summary>
    Private mCurrentCountTickers As Long = 0
    ''' <summary>
    ''' One number format per output column. Whichever array builder ran last clears and refills it,
    ''' and it is then handed to the sheet writer, so its order must match the column order of the
    ''' array being written.
    ''' </summary>
    Private ColumnFormats As New ArrayList

#Region "Constructor"
    ''' <summary>
    ''' Every AddHandler here needs a matching RemoveHandler in Form_Disposed.
    ''' </summary>
    Public Sub New()

        ' Загрузка формы
        InitializeComponent()

        ' Инициализация класса загрузки
        mLoader = New MainLoader

        ' Подписываемся на событие
        AddHandler mLoader.OnRequestFinished, AddressOf OnRequestFinished
        ' Requests are sent only after the form is shown, so all handlers are attached before any
        ' event can arrive. The timeout and web-exception handlers only store text; the finished
        ' handler is what moves the run on.
        AddHandler mLoader.OnRequestStart, AddressOf OnRequestStart
        AddHandler mLoader.OnRequestTimeOut, AddressOf Loader_OnRequestTimeOut
        AddHandler mLoader.OnRequestWebExceprion, AddressOf Loader_OnRequestWebExceprion

        ' Точность по умолчанию
        mDecimalPlace = 0

        ' Устанавливаем стиль листа по умолчанию
        mIndexTableStil = velranoEnums.IndexTableStil.IndexTableStillNone

        ' Обработчик локализации
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub
#End Region

#Region "VariableTypeViewOptions"
    ''' <summary>
    ''' Set by the caller before the form is shown and compared with Classic when option data
    ''' arrives.
    ''' </summary>
    Public Property typeViewOptions() As velranoEnums.TypeViewOptions
        Get
            Return mTypeViewOptions
        End Get
        Set(ByVal value As velranoEnums.TypeViewOptions)
            mTypeViewOptions = value
        End Set
    End Property
#End Region

#Region "VariableTypeWebRequest"
    Private Property VariableTypeWebRequest() As velranoEnums.TypeWebRequest
        Get
            Return mServerID
        End Get
        Set(ByVal value As velranoEnums.TypeWebRequest)
            mServerID = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the integer value of VariableTypeWebRequest as an index into
    ''' BulkQuotesXLManager.ArrayDataSource. A value greater than ArrayDataSource.Count returns
    ''' Nothing, which then appears as nothing in titles and error texts.
    ''' </summary>
    Public ReadOnly Property NameDataCource() As String
        Get
            If CInt(VariableTypeWebRequest) <= BulkQuotesXLManager.ArrayDataSource.Count Then
                Return BulkQuotesXLManager.ArrayDataSource(CInt(VariableTypeWebRequest))
            Else
                Return Nothing
            End If
        End Get
    End Property
#End Region

#Region "VariableIndexTableStil"
    Public Property StyleTableExcel() As velranoEnums.IndexTableStil
        Get
            Return mIndexTableStil
        End Get
        Set(ByVal value As velranoEnums.IndexTableStil)
            mIndexTableStil = value
        End Set
    End Property
#End Region

#Region "DecimalPlaceFormat"
    ''' <summary>
    ''' Feeds the New String call in each builder. A negative value makes that call throw, and each
    ''' builder's Catch then returns Nothing instead of an array.
    ''' </summary>
    Public Property DecimalPlaceFormat() As Integer
        Get
            Return mDecimalPlace
        End Get
        Set(ByVal value As Integer)
            mDecimalPlace = value
        End Set
    End Property
#End Region

#Region "MasRun"
    ''' <summary>
    ''' Must hold a two-dimensional array before the form is shown. Form_Shown counts its first
    ''' dimension as UBound minus LBound plus one, so bounds 1 to 5 give 5 tickers, and every
    ''' handler reads its row by indexTicker.
    ''' </summary>
    Public Property MasRun() As Object
        Get
            Return mMasRun
        End Get
        Set(ByVal value As Object)
            mMasRun = value
        End Set
    End Property
#End Region

#Region "IndexTicker"
    ''' <summary>
    ''' Advanced by the response handlers, by PassCBEODate, by OnRequestFinished and by
    ''' NextIndexRunMacro. NextIndexQueonstQuotes ends the chain once it reaches the row count.
    ''' </summary>
    Public Property indexTicker() As Integer
        Get
            Return mIndexTicker
        End Get
        Set(ByVal value As Integer)
            mIndexTicker = value
        End Set
    End Property
#End Region

#Region "property indexAdjustValues"
    ''' <summary>
    ''' Decoded from the data source column for each ticker before the request is sent, then read by
    ''' the Yahoo history builder when the response arrives.
    ''' </summary>
    Public Property AdjustValues() As Boolean
        Get
            Return mIndexAdjustValues
        End Get
        Set(ByVal value As Boolean)
            mIndexAdjustValues = value
        End Set
    End Property
#End Region

#Region "Property MethodProcessExecute"
    Public Property MethodProcessExecute() As velranoEnums.ProcessExecute
        Get
            Return mMethodProcessExecute
        End Get
        Set(ByVal value As velranoEnums.ProcessExecute)
            mMethodProcessExecute = value
        End Set
    End Property
#End Region

#Region "Property StopProcess"
    ''' <summary>
    ''' Form_Shown clears it, and running out of rows sets it. Because it is public, a True value
    ''' set from outside makes NextIndexQueonstQuotes close the form after it has started the
    ''' current request.
    ''' </summary>
    Public Property stopProcess() As Boolean
    ''' <summary>
    ''' Ticker text of the current row, set by both run loops and used in the progress label and in
    ''' the web-exception text.
    ''' </summary>
    Public Property currentTicker() As String
#End Region

#Region "VariableDescriptionTypeDataSource"
    ''' <summary>
    ''' Status text from the loader's timeout or web-exception event. Both run loops reset it to
    ''' Nothing, and OnRequestFinished writes it to the status cell when no handler took the
    ''' response.
    ''' </summary>
    Private Property VariableDescriptionTypeDataSource() As String
#End Region

#Region "Loader_OnRequestWebExceprion"
    ''' <summary>
    ''' Builds a status text from the exception message, the current ticker and the source name. It
    ''' keeps that text for OnRequestFinished instead of showing it at once.
    ''' </summary>
    Private Sub Loader_OnRequestWebExceprion(ByVal e As System.Net.WebException, _
                                             ByVal Request As AxdlRequest)

        VariableDescriptionTypeDataSource = e.Message & _
                                            ml_string(165, bcLiterals(165)) & _
                                            currentTicker & _
                                            ml_string(166, bcLiterals(166)) & _
                                            NameDataCource

    End Sub
#End Region

#Region "Loader_OnRequestTimeOut Time Out"
    ''' <summary>
    ''' Builds a status text from the current date and time, the request URL and the source name.
    ''' Like the web-exception handler, it only prepares the text that OnRequestFinished writes.
    ''' </summary>
    Private Sub Loader_OnRequestTimeOut(ByVal request As AxdlRequest)

        VariableDescriptionTypeDataSource = FormatDateTime(Now, DateFormat.GeneralDate) & _
                                            " " & _
                                            request.GetRequestUrl.ToString & _
                                            ml_string(167, bcLiterals(167)) & _
                                            ml_string(166, bcLiterals(166)) & _
                                            NameDataCource

    End Sub
#End Region

#Region "On Request Start"
    Private Sub OnRequestStart(ByVal e As AxdlRequest)
    End Sub
#End Region

#Region "On Request Finished"
    ''' <summary>
    ''' Picks a handler by the request's type. A handler is marshalled to the UI thread with
    ''' Me.Invoke only when a response exists and InvokeRequired is True; that handler writes the
    ''' result and starts the next ticker. In every other case isfind stays True, and this method
    ''' writes the stored status text, advances indexTicker and starts the next ticker itself, so
    ''' the chain moves on either way.
    ''' </summary>
    Private Sub OnRequestFinished(ByVal Request As AxdlRequest)
        Dim isfind As Boolean
        Dim mresu As LoadYahooHistoricalDataResponse
        Dim google As LoadGoogleHistoricalDataResponse
        Dim pifin As LoadPIFINHistoricalDataResponse
        Dim mresuToDiv As LoadYahooDividendsDataResponse
        Dim mresuCallOpt As LoadYahooOptionsDataResponse
        Dim mresuCboeOptions As LoadCBOEOptionDataResponse

        Try

            ' True means no handler was called. Each branch sets it to False just before handing
            ' its response over.
            isfind = True

            ' The TypeOf tests run in order, and only the first match is handled. Each assignment
            ' below casts Response to the response class of that request type.
            If TypeOf Request Is LoadYahooHistoricalDataRequest Then
                If Not Request.Response Is Nothing Then
                    mresu = Request.Response
                    If Not mresu Is Nothing Then
                        If Me.InvokeRequired Then
                            isfind = False
                            ' Control.Invoke blocks this thread until the handler has run to its
                            ' end on the UI thread, including its call that starts the next
                            ' ticker.
                            Me.Invoke(New LoadYahooHistoricalData(AddressOf ReceiveYahooHistoricalData), New Object() {mresu})
                        End If
                    End If
                End If

            ElseIf TypeOf Request Is LoadGoogleHistoricalDataRequest Then
                If Not Request.Response Is Nothing Then
                    google = Request.Response
                    If Not google Is Nothing Then
                        If Me.InvokeRequired Then
                            isfind = False
                            Me.Invoke(New LoadGoogleHistoricalData(AddressOf ReceivedGoogleHistoricalData), New Object() {google})
                        End If
                    End If
                End If

            ElseIf TypeOf Request Is LoadPIFINHistoricalDataRequest Then
                If Not Request.Response Is Nothing Then
                    pifin = Request.Response
                    If Not pifin Is Nothing Then
                        If Me.InvokeRequired Then
                            isfind = False
                            Me.Invoke(New LoadPifinHistoricalData(AddressOf ReceivedPifinHistoricalData), New Object() {pifin})
                        End If
                    End If

                End If
            ElseIf TypeOf Request Is LoadYahooDividendsDataRequest Then

                If Not Request.Response Is Nothing Then
                    mresuToDiv = Request.Response
                    If Not mresuToDiv Is Nothing Then
                        If Me.InvokeRequired Then
                            isfind = False
                            Me.Invoke(New LoadYahooDividendsData(AddressOf ReceiveYahooDividendsData), New Object() {mresuToDiv})
                        End If
                    End If
                End If
            ElseIf TypeOf Request Is LoadOptionExpirationDatesRequest Then
                ' Expiration-date responses are not read. PassCBEODate records the ticker as a
                ' download error and moves on.
                If Me.InvokeRequired Then
                    isfind = False
                    Me.Invoke(New LoadOptionsExpirationDateData(AddressOf PassCBEODate))
                End If

            ElseIf TypeOf Request Is LoadYahooOptionsDataRequest Then
                ' In this branch only Request.Response is tested; the cast value is passed on to
                ' the handler as it is.
                If Not Request.Response Is Nothing Then
                    mresuCallOpt = Request.Response
                    If Me.InvokeRequired Then
                        isfind = False
                        Me.Invoke(New LoadYahooOptionsData(AddressOf ReceiveYahooOptionsData), New Object() {mresuCallOpt})
                    End If
                End If
            ElseIf TypeOf Request Is LoadCBOEOptionDataRequest Then

                If Not Request.Response Is Nothing Then
                    mresuCboeOptions = Request.Response
                    If Not mresuCboeOptions Is Nothing Then
                        If Me.InvokeRequired Then
                            isfind = False
                            Me.Invoke(New LoadCBOEOptionData(AddressOf ReceivedCBOEOptionData), New Object() {mresuCboeOptions})
                        End If
                    End If
                End If

            End If

            ' Если запрос не обработан, выводим сообщение и переходим к следующему тикеру
            If isfind Then
                ' Writes the text left by the timeout or web-exception handler. If neither ran,
                ' the text is still the Nothing that NextIndexQueonstQuotes set.
                OutputMessageToCell(VariableDescriptionTypeDataSource)
                ' Lets the form repaint and handle pending messages before the next ticker starts.
                Application.DoEvents()
                indexTicker += 1
                ' This point can be reached on the UI thread or on another one. From the owning
                ' thread, Control.Invoke runs the delegate directly.
                Me.Invoke(New LoadNextQueonstQuotes(AddressOf NextIndexQueonstQuotes))
            End If

        Catch err As Exception
            ' Errors are shown in a message box, and the chain is not continued from here.
            MsgBox(err.Message, , bcLiterals(168))
        End Try

    End Sub
#End Region

#Region "Form_Disposed"
    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        RemoveHandler mLoader.OnRequestFinished, AddressOf OnRequestFinished
        RemoveHandler mLoader.OnRequestStart, AddressOf OnRequestStart
        RemoveHandler mLoader.OnRequestTimeOut, AddressOf Loader_OnRequestTimeOut
        RemoveHandler mLoader.OnRequestWebExceprion, AddressOf Loader_OnRequestWebExceprion
        ' LanguageChanged is raised by MlRuntime, not by this form or by mLoader. Without this
        ' removal it could still call ml_UpdateControls on the disposed form.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub
#End Region

#Region "Form_Shown"
    ''' <summary>
    ''' Starts the work only once the form is visible, so the progress label and bar can be seen
    ''' while the first ticker runs.
    ''' </summary>
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Сбрасываем флаг остановки
        stopProcess = False

        ' Получаем количество тикеров
        If IsArray(MasRun) Then
            ' Row count of the first dimension; for example, UBound 4 and LBound 0 give 5 tickers.
            ' If MasRun is not an array, the count keeps its earlier value.
            mSummCountTickers = UBound(MasRun) - LBound(MasRun) + 1
        End If

        ' Инициализируем прогресс бар
        With ProgressBarProcess
            .Minimum = 0
            ' The bar runs from 0 to the ticker count, and outputcurrentTicker moves it by one per
            ' ticker.
            .Maximum = CInt(mSummCountTickers)
        End With
        ' Both chains read MasRun rows starting at index 0.
        indexTicker = 0

        ' Запускаем в зависимости от требуемого выполнения
        Select Case MethodProcessExecute

            ' Download mode starts the first request, and the response handlers continue the
            ' chain. A MethodProcessExecute value other than these two cases starts nothing and
            ' leaves the form open.
            Case velranoEnums.ProcessExecute.ExecuteDownloadAndRunMacro
                NextIndexQueonstQuotes()

            Case velranoEnums.ProcessExecute.ExecuteRunMacro
                NextIndexRunMacro()

        End Select

    End Sub
#End Region

#Region "Next Quotes"
    ''' <summary>
    ''' Converts a ColumnNameTable member to a zero-based MasRun column by subtracting one, so a
    ''' member with value 3 reads column 2. The argument is ByRef but is not changed.
    ''' </summary>
    Private Shared Function getindex(ByRef namecolumn As velranoEnums.ColumnNameTable) As Integer
        getindex = CInt(namecolumn) - 1
    End Function

    ''' <summary>
    ''' Starts the request for the ticker at indexTicker and returns. The response handler calls
    ''' this method again after advancing indexTicker, so the rows are processed as a chain, one
    ''' request at a time. Once indexTicker reaches the row count, stopProcess is set and the form
    ''' closes through StopLoadHistory.
    ''' </summary>
    Private Sub NextIndexQueonstQuotes()
        Dim enddate As Date
        Dim lPeriodicity As String
        Dim usdate As Date

        Try

            ' Обновляем наименование типа выборки
            VariableDescriptionTypeDataSource = Nothing

            ' Проверяем значение индекса тикера
            If indexTicker < (UBound(MasRun) - LBound(MasRun) + 1) Then

                ' получение тикера
                currentTicker = MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnTicker)).ToString

                ' Отобразить загрузку
                outputcurrentTicker(currentTicker, mCurrentCountTickers, mSummCountTickers)

                ' Получение типа сервера
                VariableTypeWebRequest = cFieldsSheet.DecodeServerNameToTypeWebRequest(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataSource)))

                ' Корректировка значений
                AdjustValues = cFieldsSheet.DecodeAdjustValues(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataSource)))

                ' получение выбранных значений 
                ' первая дата
                usdate = CDate(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnStartDate)))

                '---------------------------------------------------------------
                ' Вторая дата 
                enddate = CDate(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnEndDate)))
                '---------------------------------------------------------------
                ' Переодичность
                lPeriodicity = cFieldsSheet.DecodePeriodicity(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnPeriodicity)), _
                                                               VariableTypeWebRequest)

                ' Отправляем запрос
                Select Case VariableTypeWebRequest

                    ' The sources need different arguments. The Yahoo and Google history calls
                    ' take the decoded periodicity, PIFIN and dividends take only the ticker and
                    ' the dates, and both option sources take only the ticker. A source type with
                    ' no case here sends no request, and nothing in this method advances
                    ' indexTicker.
                    Case velranoEnums.TypeWebRequest.WebYahooServer
                        mLoader.StartLoadYahooHistoricalData(usdate, enddate, currentTicker, lPeriodicity)
                    Case velranoEnums.TypeWebRequest.WebGoogleServer
                        mLoader.StartLoadGoogleHistoricalData(usdate, enddate, currentTicker, lPeriodicity)
                    Case velranoEnums.TypeWebRequest.WebPiFinServer
                        mLoader.StartLoadPifinHistoricalData(currentTicker, usdate, enddate)
                    Case velranoEnums.TypeWebRequest.WebYahooServerDividends
                        mLoader.StartLoadYahooDividendsData(currentTicker, usdate, enddate)
                    Case velranoEnums.TypeWebRequest.WebCboeServerOptions
                        ' Option requests carry no dates, so the start and end dates read above
                        ' are unused for these two sources.
                        mLoader.StartLoadCBOEOptionsData(currentTicker)
                    Case velranoEnums.TypeWebRequest.WebYahooServerOptions
                        mLoader.StartLoadYahooOptionsData(currentTicker)
                End Select

            Else
                ' Нет больше обработчиков тикеров
                stopProcess = True
            End If

            ' Проверить надо ли остановить загрузку
            If stopProcess Then
                ' StopLoadHistory takes no arguments, so the argument-free
                ' StartHistoricalDataTickers delegate can wrap it. The call closes the form.
                Me.Invoke(New StartHistoricalDataTickers(AddressOf StopLoadHistory))
            End If

        Catch err As Exception
            ' An exception here ends the chain with a message box. One example is a date cell that
            ' CDate cannot convert.
            MsgBox(err.Message, , bcLiterals(168))
        End Try

    End Sub
#End Region

#Region "Run Next Macro Autorun"
    ''' <summary>
    ''' Runs the autorun macro for every MasRun row without downloading anything, writes a status
    ''' message per row and then closes the form. The loop counts rows from LBound to UBound, but
    ''' the row it reads is chosen by indexTicker.
    ''' </summary>
    Private Sub NextIndexRunMacro()
        Dim i, lRow As Integer
        Dim lSetDescribe As Boolean
        Dim lCodeResult As String

        Try

            ' Обновляем наименование типа выборки
            VariableDescriptionTypeDataSource = Nothing

            ' The loop runs once per MasRun row, but the row itself is chosen by indexTicker,
            ' which Form_Shown set to 0.
            For i = LBound(MasRun) To UBound(MasRun)
                ' Проверяем значение индекса тикера
                If indexTicker < (UBound(MasRun) - LBound(MasRun) + 1) Then

                    ' получение тикера
                    currentTicker = MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnTicker)).ToString

                    ' Отобразить загрузку
                    outputcurrentTicker(currentTicker, mCurrentCountTickers, mSummCountTickers)

                    ' Устанавливаем выполнение макроса
                    lSetDescribe = True

                    ' The status text starts with the current time, and RunAutoRunMacro appends
                    ' the macro result to it.
                    lCodeResult = FormatDateTime(Now(), DateFormat.LongTime)

                    ' Строка вывода сообщения
                    lRow = CInt(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnLastStatusMessage)))

                    ' lSetDescribe starts True, so the row counts as failed unless RunAutoRunMacro
                    ' clears it after a successful macro. With no macro name in this mode, it
                    ' stays True and the text gets the missing-macro error.
                    RunAutoRunMacro(lSetDescribe, lCodeResult)
                    ' lRow is the value read from this row's status column, passed as the target
                    ' of the message.
                    cSheetExcelBulkQuotes.OutputMessageToRngExcel(lCodeResult, lRow, lSetDescribe)
                End If

                ' Следующий тикер
                indexTicker += 1
            Next

            ' Проверить надо ли остановить загрузку
            stopProcess = True

            ' stopProcess was set on the line above, so the form closes once every row has been
            ' handled.
            If stopProcess Then
                Me.Invoke(New StartHistoricalDataTickers(AddressOf StopLoadHistory))
            End If

        Catch err As Exception
            MsgBox(err.Message, , bcLiterals(168))
        End Try

    End Sub
#End Region

#Region "Stop Load Quotes"
    ''' <summary>
    ''' Ends the run by closing the form. Every call in this class reaches it through Me.Invoke.
    ''' </summary>
    Private Sub StopLoadHistory()
        Close()
    End Sub
#End Region

#Region "output current ticker"
    ''' <summary>
    ''' Shows the ticker name on every call. While the count is at most twice the total, it also
    ''' sets the progress bar to the count and shows a label built from the count and the total; for
    ''' example, the third of five tickers sets the bar to 3. summ_count is ByRef, so the caller's
    ''' field mCurrentCountTickers is the one incremented.
    ''' </summary>
    Private Sub outputcurrentTicker(ByRef currentTicker As String, ByRef summ_count As Long, ByRef full_count As Long)
        Try

            ' Увеличиваем счетчик отработанных тикеров
            summ_count += 1

            ' Название выводим всегда
            LabelMessage.Text = ml_string(168, bcLiterals(143)) + currentTicker

            ' Проверяем прогресс
            If summ_count <= (2 * full_count) Then

                ' Проверка границы прогресс бара
                ProgressBarProcess.Value = CInt(summ_count)

                ' Выводим счетчик
                LabelQuery.Text = ml_string(169, bcLiterals(8)) + CStr(summ_count) + ml_string(170, bcLiterals(7)) & CStr(full_count)
            End If

        Catch err As Exception
            MsgBox(err.Message, , bcLiterals(168))
        End Try
    End Sub
#End Region

#Region "Отправка сообщения"
    ''' <summary>
    ''' Writes e to the status target of the current row, taken from the row's status column. The
    ''' final True is the same flag the handlers pass for a failed download.
    ''' </summary>
    Private Sub OutputMessageToCell(ByRef e As String)
        Dim ncol As Integer

        Try
            ' Выводим сообщение 
            ncol = CInt(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnLastStatusMessage)))
            cSheetExcelBulkQuotes.OutputMessageToRngExcel(e, ncol, True)

        Catch err As Exception
            MsgBox(err.Message, , bcLiterals(168))
        End Try
    End Sub
#End Region

#Region "Получение котировок Google ---------------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Runs on the UI thread for a Google history response. It converts the data to a sheet array,
    ''' writes it under a section title at the row's target, runs the row's autorun macro, writes
    ''' the status message and advances to the next ticker. A response without data skips the write
    ''' and the macro and records only a download error.
    ''' </summary>
    Private Sub ReceivedGoogleHistoricalData(ByRef historical As LoadGoogleHistoricalDataResponse)
        Dim rngTarget As String
        Dim statusRow As Integer
        Dim lhistorical As GoogleHistoricalData
        Dim hasError As Boolean
        Dim lSheetName, lmessage As String
        Dim oTMP(,) As Object
        Dim lsection As String

        Try

            ' Номер строки загрузки
            statusRow = CInt(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnLastStatusMessage)))

            ' Получаем сообщение
            lmessage = FormatDateTime(Now(), DateFormat.LongTime)

            lhistorical = historical.HistoricalData
            ' hasError True means failure. It turns False once the table has been written, and
            ' RunAutoRunMacro may set it back to True when the macro fails, so the status flag
            ' also reflects the macro.
            hasError = True
            lSheetName = Nothing
            rngTarget = Nothing

            ' A Nothing data object means the download failed. The status text gets the
            ' download-error suffix, and hasError stays True.
            If lhistorical Is Nothing Then
                lmessage = lmessage & bcLiterals(145) & BulkQuotesXLManager.textDownloadError
            Else

                ' Преобразуем массив в двухмерный массив
                oTMP = ViewGoogleArrayToTwoArray(lhistorical)

                ' Определяем ячейку отработки массива
                lSheetName = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataLocation)))
                ' The section title combines a label, the ticker name, the current date and time,
                ' and the source name from NameDataCource.
                lsection = ml_string(168, bcLiterals(143)) & lhistorical.TickerName & bcLiterals(144) & FormatDateTime(Now(), DateFormat.GeneralDate) & ml_string(166, bcLiterals(166)) & NameDataCource

                ' Определяем начало массива на листе
                rngTarget = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataBeginning)))

                ' Выводим на лист
                cSheetExcelBulkQuotes.ViewArrayToSheetExcel(lSheetName, oTMP, rngTarget, lsection, ColumnFormats, Nothing, Nothing, Nothing, False)
                ' Written only after ViewArrayToSheetExcel returns, so an exception during the
                ' write skips the success text and the move to the next ticker.
                lmessage = lmessage & bcLiterals(145) & BulkQuotesXLManager.textDataDownloaded
                hasError = False
            End If

            ' Запускаем макрос и выводим сообщение 
            If Not hasError Then RunAutoRunMacro(hasError, lmessage)
            cSheetExcelBulkQuotes.OutputMessageToRngExcel(lmessage, statusRow, hasError)

            ' Lets the sheet and the form update before the next request starts from within this
            ' handler.
            Application.DoEvents()

            ' Увеличиваем тикер
            indexTicker += 1

            ' Выполняем следующий тикер
            NextIndexQueonstQuotes()

        Catch err As Exception
            MsgBox(err.Message, , bcLiterals(168))
        End Try
    End Sub
#End Region

#Region "Массив в двухмерный массив Google"
    ''' <summary>
    ''' Builds the Google sheet array. Row 0 holds the headers from My.Settings, and rows 1 to Count
    ''' hold one quote each, with a column for each requested field in the row's field list. For
    ''' example, three requested fields and 10 quotes leave colAvailables at 2 and give an array of
    ''' 11 rows by 3 columns. Any exception returns Nothing.
    ''' </summary>
    Private Function ViewGoogleArrayToTwoArray(ByRef historical As GoogleHistoricalData) As Object

        Dim colAvailables As Integer
        Dim local_dirrection As velranoEnums.TypeDirectionOfData
        Dim rowStep, i1, startDirection As Integer
        Dim oArray(,) As Object
        Dim lFields, local_format As String
        Dim parameter As GoogleHistoricalParameter
        Dim lSettings As My.MySettings

        Try
            ' Starts at -1 so that, after counting, it is the last column index that ReDim
            ' expects.
            colAvailables = -1
            i1 = -1
            startDirection = 0

            ' Количество получаемых столбцов
            lFields = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataFields)))

            ' Переводим направление из текста в формат
            If StrComp(CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataDirection))), bcLiterals(146), vbTextCompare) = 0 Then
                ' A direction cell that matches bcLiterals(146), ignoring case, selects FTB; any
                ' other text selects FBT.
                local_dirrection = velranoEnums.TypeDirectionOfData.FTB
            Else
                local_dirrection = velranoEnums.TypeDirectionOfData.FBT
            End If

            ' Each test adds one column for one field, so the count equals the number of header
            ' and data cells filled below.
            If isinclude(lFields, bcLiterals(154)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(155)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(156)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(157)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(158)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(50)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(147)) Then
                colAvailables = colAvailables + 1
            End If

            ' Массив 
            ReDim oArray(historical.ParameterList.Count, colAvailables)

            ' Number format for price columns: the base format followed by mDecimalPlace zeros.
            ' Date and volume columns get their own formats.
            local_format = bcLiterals(19) + New String("0"c, mDecimalPlace)

            rowStep = 0
            ' The field count, the header block and the row block test the fields in the same
            ' order. A field added to one of them must be added to all three, or the columns
            ' shift. Each header also adds its column's number format to
            ' ColumnFormats, in that same order.
            ColumnFormats.Clear()

            ' Заполняем заголовки
            lSettings = My.Settings

            If isinclude(lFields, bcLiterals(154)) Then
                ' Заполняем дату
                i1 = i1 + 1

                ' startDirection is still 0 here, so every header lands in row 0, whatever the
                ' direction.
                oArray(startDirection, i1) = lSettings.HeadersDate
                ColumnFormats.Add(bcLiterals(15))

            End If

            If isinclude(lFields, bcLiterals(155)) Then
                ' Открытие
                i1 = i1 + 1
                oArray(startDirection, i1) = lSettings.HeadersOpen
                ColumnFormats.Add(local_format)

            End If

            If isinclude(lFields, bcLiterals(156)) Then
                ' Заполняем первую цену
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersHigh
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(157)) Then
                ' Заполняем вторую цену
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersLow
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(158)) Then
                ' Заполняем Клозе
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersClose
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(50)) Then
                ' Заполняем объем
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersVolume
                ColumnFormats.Add(bcLiterals(159))
            End If

            If isinclude(lFields, bcLiterals(147)) Then
                ' Заполняем скорректированную цену
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersAdjClose
                ColumnFormats.Add(local_format)
            End If
            lSettings = Nothing

            Select Case local_dirrection
                Case velranoEnums.TypeDirectionOfData.FBT
                    ' FBT fills from the bottom. startDirection begins one past the last row, and
                    ' the loop subtracts one before each write, so with 10 quotes the first goes
                    ' to row 10 and the last to row 1.
                    rowStep = -1

                    ' Индекс
                    startDirection = historical.ParameterList.Count + 1

                ' FTB begins at 0 and adds one before each write, so quotes keep their list order
                ' from row 1 down.
                Case velranoEnums.TypeDirectionOfData.FTB
                    rowStep = 1

                    ' Индекс
                    startDirection = 0
            End Select

            For Each parameter In historical.ParameterList

                ' Индекс
                startDirection = startDirection + rowStep
                ' Reset for every quote, so each data row uses the same column positions as the
                ' header row.
                i1 = -1

                If isinclude(lFields, bcLiterals(154)) Then

                    ' Заполняем дату
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.QuoteDate
                End If

                If isinclude(lFields, bcLiterals(155)) Then
                    ' Открытие
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Open
                End If

                If isinclude(lFields, bcLiterals(156)) Then
                    ' Заполняем первую цену
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.High
                End If

                If isinclude(lFields, bcLiterals(157)) Then
                    ' Заполняем вторую цену
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Low
                End If

                If isinclude(lFields, bcLiterals(158)) Then
                    ' Заполняем CLose
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Close
                End If

                If isinclude(lFields, bcLiterals(50)) Then
                    ' Заполняем объем
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Volume
                End If

                If isinclude(lFields, bcLiterals(147)) Then
                    ' Заполняем скорректированную цену
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.AdjClose
                End If
            Next

            ViewGoogleArrayToTwoArray = oArray

        Catch
            ViewGoogleArrayToTwoArray = Nothing
        End Try
    End Function
#End Region

#Region "Ответ котировкок Yahoo"
    ''' <summary>
    ''' Handles a Yahoo history response in the same steps as the Google handler. The only
    ''' difference is the builder, which can scale prices when AdjustValues is set.
    ''' </summary>
    Private Sub ReceiveYahooHistoricalData(ByRef historical As LoadYahooHistoricalDataResponse)
        Dim rngTarget As String
        Dim statusRow As Integer
        Dim ryh As YahooHistoricalData
        Dim hasError As Boolean
        Dim lSheetName, lmessage As String
        Dim oTMP(,) As Object
        Dim lsection As String

        Try

            ' Номер строки загрузки
            statusRow = CInt(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnLastStatusMessage)))

            ' Получаем сообщение
            lmessage = FormatDateTime(Now(), DateFormat.LongTime)

            ryh = historical.HistoricalData
            hasError = True
            lSheetName = Nothing
            rngTarget = Nothing

            If ryh Is Nothing Then
                lmessage = lmessage & bcLiterals(145) & BulkQuotesXLManager.textDownloadError
            Else

                ' Преобразуем массив в двухмерный массив
                oTMP = ViewYahooArrayToTwoArray(ryh)

                ' Определяем ячейку отработки массива
                lSheetName = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataLocation)))
                lsection = ml_string(168, bcLiterals(143)) & ryh.TickerName & bcLiterals(144) & FormatDateTime(Now(), DateFormat.GeneralDate) & ml_string(166, bcLiterals(166)) & NameDataCource

                ' Определяем начало массива на листе
                rngTarget = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataBeginning)))

                ' Выводим на лист
                cSheetExcelBulkQuotes.ViewArrayToSheetExcel(lSheetName, oTMP, rngTarget, lsection, ColumnFormats, Nothing, Nothing, Nothing, False)
                lmessage = lmessage & bcLiterals(145) & BulkQuotesXLManager.textDataDownloaded
                hasError = False
            End If

            ' Запускаем макрос и выводим сообщение 
            If Not hasError Then RunAutoRunMacro(hasError, lmessage)
            cSheetExcelBulkQuotes.OutputMessageToRngExcel(lmessage, statusRow, hasError)
            Application.DoEvents()

            ' Увеличиваем тикер
            indexTicker += 1

            ' Выполняем следующий тикер
            NextIndexQueonstQuotes()

        Catch err As Exception
            MsgBox(err.Message, , bcLiterals(168))
        End Try

    End Sub
#End Region

#Region "Autorun"
    ' Выполняем автозапуск
    Private Sub RunAutoRunMacro(ByRef lSetDescribe As Boolean, ByRef lMessage As String)
        ' Reads the macro name, target location, start cell, ticker, field list and periodicity
        ' from the current row. When a macro name is present, it runs the macro through RunMain.
        ' Both arguments are ByRef: success appends the executed text and clears the flag, and
        ' failure appends the error text and sets it. Exceptions are swallowed, so an error while
        ' reading the row leaves the flag and the message unchanged.
        Dim strDataBeginning, strDataFields, lPeriod, strRange, strMacro, lTicker As String
        Dim lOrder As velranoEnums.Order
        Dim lCodeResult As String

        ' Запускаем макрос на выполнение
        Try

            ' Получаем имя запускаемого макроса
            strMacro = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnAutorunMacro)))

            '--------------------------------------------------------------------
            ' Получаем диапазон выгрузки котировок 
            strRange = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataLocation)))

            '--------------------------------------------------------------------
            ' Получаем начало выгрузки котировок 
            strDataBeginning = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataBeginning)))

            ' Получаем тикер 
            lTicker = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnTicker)))
            '--------------------------------------------------------------------
            ' Получаем набор полей для выгрузки
            strDataFields = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataFields)))
            '--------------------------------------------------------------------
            ' Переодичность
            lPeriod = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnPeriodicity)))
            '--------------------------------------------------------------------
            ' Запускаем на выполнение
            If Not (String.IsNullOrEmpty(strMacro)) Then

                ' Выбираем направление выполнения
                If StrComp(CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataDirection))), bcLiterals(146), vbTextCompare) = 0 Then
                    ' The same direction match that selects FTB in the array builders gives
                    ' Descending order for the macro.
                    lOrder = velranoEnums.Order.Descending
                Else
                    lOrder = velranoEnums.Order.Ascending
                End If

                ' RunMain returns Nothing on success, or the exception's message, which becomes
                ' part of the status text.
                lCodeResult = RunMain(strRange, strDataBeginning, strMacro, lOrder, lTicker, strDataFields, lPeriod)

                ' Проверяем ошибки
                If Not lCodeResult Is Nothing Then
                    lMessage = lMessage & bcLiterals(145) & lCodeResult

                    ' Ставим флаг результата  
                    lSetDescribe = True

                Else
                    lMessage = lMessage & bcLiterals(145) & BulkQuotesXLManager.TextMacroExecuted
                    ' A successful macro clears the flag, so in the download handlers the status
                    ' stays a success.
                    lSetDescribe = False
                End If
            Else

                ' Проверяем что дальше делать
                If MethodProcessExecute = velranoEnums.ProcessExecute.ExecuteRunMacro Then
                    ' In download mode an empty macro name is not an error, and the flag and
                    ' message stay as the download left them.
                    lMessage = lMessage & bcLiterals(145) & BulkQuotesXLManager.TextErrorNoAutoMacro
                    lSetDescribe = True
                End If
            End If

        Catch err As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the macro through cRumMacros.RunMacro and turns any exception into its message. A name
    ''' made only of spaces passes the caller's IsNullOrEmpty test but is trimmed to nothing here,
    ''' so no macro runs and Nothing is returned, which the caller reports as executed.
    ''' </summary>
    Private Function RunMain(ByRef strRange As String, ByRef strDataBeginning As String, ByRef strMacro As String, _
                             ByRef lOrder As velranoEnums.Order, ByRef lTicker As String, ByRef strDataFields As String, _
                             ByRef lPeriod As String) As String
        Dim lResult As String = Nothing

        Try
            ' Trimming a Nothing name would throw, and the Catch would return that message as the
            ' result.
            If Len(strMacro.Trim()) > 0 Then
                cRumMacros.RunMacro(strRange, strDataBeginning, strMacro, lOrder, lTicker, strDataFields, lPeriod)
            End If
        Catch err As Exception
            lResult = err.Message
        End Try

        Return lResult
    End Function
#End Region

#Region "Массив в двухмерный массив Yahoo"

    ''' <summary>
    ''' Yahoo history version of the Google builder, with the same fields, order and row layout,
    ''' plus optional price scaling. When AdjustValues is True, open, high, low and close are
    ''' multiplied by AdjClose divided by Close for each quote, while volume and AdjClose are
    ''' written unchanged.
    ''' </summary>
    Private Function ViewYahooArrayToTwoArray(ByRef historical As YahooHistoricalData) As Object

        Dim lAdjustPervalue As Decimal
        Dim colAvailables As Integer
        Dim local_dirrection As velranoEnums.TypeDirectionOfData
        Dim rowStep, i1, startDirection As Integer
        Dim oArray(,) As Object
        Dim lFields, local_format As String
        Dim parameter As YahooHistoricalParameter
        Dim lSettings As My.MySettings

        Try
            colAvailables = -1
            i1 = -1
            startDirection = 0

            ' Количество получаемых столбцов
            lFields = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataFields)))

            ' Переводим направление из текста в формат
            If StrComp(CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataDirection))), bcLiterals(146), vbTextCompare) = 0 Then
                local_dirrection = velranoEnums.TypeDirectionOfData.FTB
            Else
                local_dirrection = velranoEnums.TypeDirectionOfData.FBT
            End If

            If isinclude(lFields, bcLiterals(154)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(155)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(156)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(157)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(158)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(50)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(147)) Then
                colAvailables = colAvailables + 1
            End If


            ' Массив 
            ReDim oArray(historical.ParameterList.Count, colAvailables)

            local_format = bcLiterals(19) + New String("0"c, mDecimalPlace)

            rowStep = 0
            ColumnFormats.Clear()

            ' Заполняем заголовки
            lSettings = My.Settings

            If isinclude(lFields, bcLiterals(154)) Then
                ' Заполняем дату
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersDate
                ColumnFormats.Add(bcLiterals(15))
            End If

            If isinclude(lFields, bcLiterals(155)) Then
                ' Открытие
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersOpen
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(156)) Then
                ' Заполняем первую цену
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersHigh
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(157)) Then
                ' Заполняем вторую цену
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersLow
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(158)) Then
                ' Заполняем цену закрытия
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersClose
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(50)) Then
                ' Заполняем объем
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersVolume
                ColumnFormats.Add(bcLiterals(159))
            End If

            If isinclude(lFields, bcLiterals(147)) Then
                ' Заполняем скорректированную цену
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersAdjClose
                ColumnFormats.Add(local_format)
            End If
            lSettings = Nothing

            Select Case local_dirrection
                Case velranoEnums.TypeDirectionOfData.FBT
                    rowStep = -1

                    ' Индекс
                    startDirection = historical.ParameterList.Count + 1

                Case velranoEnums.TypeDirectionOfData.FTB
                    rowStep = 1

                    ' Индекс
                    startDirection = 0
            End Select

            For Each parameter In historical.ParameterList

                ' Признак деления цены 
                If AdjustValues Then
                    ' Worked factor: with Close 50 and AdjClose 25 it is 0.5, so an Open of 48 is
                    ' written as 24 and Close as 25. A Close of 0 gives a factor of 0 and zero
                    ' prices, with no division. Without AdjustValues the factor is 1.
                    If parameter.Close = 0 Then
                        lAdjustPervalue = 0
                    Else
                        lAdjustPervalue = (parameter.AdjClose / parameter.Close)
                    End If
                Else
                    lAdjustPervalue = 1
                End If

                ' Индекс
                startDirection = startDirection + rowStep
                i1 = -1

                If isinclude(lFields, bcLiterals(154)) Then
                    ' Заполняем дату
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.QuoteDate
                End If

                If isinclude(lFields, bcLiterals(155)) Then
                    ' Открытие
                    i1 = i1 + 1

                    ' Every scaled price uses the factor of its own quote, computed fresh at the
                    ' top of this loop.
                    oArray(startDirection, i1) = parameter.Open * lAdjustPervalue
                End If

                If isinclude(lFields, bcLiterals(156)) Then
                    ' Заполняем первую цену
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.High * lAdjustPervalue
                End If

                If isinclude(lFields, bcLiterals(157)) Then
                    ' Заполняем вторую цену
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Low * lAdjustPervalue
                End If

                If isinclude(lFields, bcLiterals(158)) Then
                    ' Заполняем цену закрытия
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Close * lAdjustPervalue
                End If

                If isinclude(lFields, bcLiterals(50)) Then
                    ' Заполняем объем
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Volume
                End If

                If isinclude(lFields, bcLiterals(147)) Then
                    ' Заполняем скорректированную цену
                    i1 = i1 + 1

                    ' AdjClose is written as received, so with scaling on, the Close and AdjClose
                    ' columns hold the same value up to rounding.
                    oArray(startDirection, i1) = parameter.AdjClose
                End If
            Next

            ViewYahooArrayToTwoArray = oArray

        Catch
            ViewYahooArrayToTwoArray = Nothing
        End Try
    End Function
#End Region

#Region "ReceiveYahooDividendsData Дивиденды"
    ''' <summary>
    ''' Handles a Yahoo dividends response in the same steps as the history handlers. It calls the
    ''' dividend overload of ViewYahooArrayToTwoArray, which VB selects by the argument's type.
    ''' </summary>
    Private Sub ReceiveYahooDividendsData(ByRef DividendResult As LoadYahooDividendsDataResponse)
        Dim rngTarget As String
        Dim statusRow As Integer
        Dim ryh As YahooDividendData
        Dim hasError As Boolean
        Dim lSheetName, lmessage As String
        Dim oTMP(,) As Object
        Dim lsection As String

        Try

            ' Номер строки загрузки
            statusRow = CInt(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnLastStatusMessage)))

            ' Получаем сообщение
            lmessage = FormatDateTime(Now(), DateFormat.LongTime)

            ryh = DividendResult.YahooDividendData
            hasError = True
            lSheetName = Nothing
            rngTarget = Nothing

            If ryh Is Nothing Then
                lmessage = lmessage & bcLiterals(145) & BulkQuotesXLManager.textDownloadError
            Else

                ' Преобразуем массив в двухмерный массив
                oTMP = ViewYahooArrayToTwoArray(ryh)

                ' Определяем ячейку отработки массива
                lSheetName = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataLocation)))
                lsection = ml_string(168, bcLiterals(143)) & ryh.TickerName & bcLiterals(144) & FormatDateTime(Now(), DateFormat.GeneralDate) & ml_string(166, bcLiterals(166)) & NameDataCource

                ' Определяем начало массива на листе
                rngTarget = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataBeginning)))

                ' Выводим на лист
                cSheetExcelBulkQuotes.ViewArrayToSheetExcel(lSheetName, oTMP, rngTarget, lsection, ColumnFormats, Nothing, Nothing, Nothing, False)
                lmessage = lmessage & bcLiterals(145) & BulkQuotesXLManager.textDataDownloaded
                hasError = False
            End If

            ' Запускаем макрос и выводим сообщение 
            If Not hasError Then RunAutoRunMacro(hasError, lmessage)
            cSheetExcelBulkQuotes.OutputMessageToRngExcel(lmessage, statusRow, hasError)
            Application.DoEvents()

            ' Увеличиваем тикер
            indexTicker += 1

            ' Выполняем следующий тикер
            NextIndexQueonstQuotes()

        Catch err As Exception
            MsgBox(err.Message, , bcLiterals(168))
        End Try
    End Sub
#End Region

#Region "Массив в двухмерный массив Yahoo Divodends"
    ''' <summary>
    ''' Builds the dividend array with up to two columns, date and dividend, tested in the same
    ''' order in the count, header and data blocks. Row 0 holds the headers and rows 1 to Count hold
    ''' the dividends.
    ''' </summary>
    Private Function ViewYahooArrayToTwoArray(ByRef historical As YahooDividendData) As Object
        Dim colAvailables As Integer
        Dim local_dirrection As velranoEnums.TypeDirectionOfData
        Dim rowStep, i1, startDirection As Integer
        Dim oArray(,) As Object
        Dim lFields, local_format As String
        Dim parameter As YahooDividend
        Dim lSettings As My.MySettings

        Try
            colAvailables = -1
            i1 = -1
            startDirection = 0

            ' Количество получаемых столбцов
            lFields = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataFields)))

            ' Переводим направление из текста в формат
            If StrComp(CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataDirection))), bcLiterals(146), vbTextCompare) = 0 Then
                local_dirrection = velranoEnums.TypeDirectionOfData.FTB
            Else
                local_dirrection = velranoEnums.TypeDirectionOfData.FBT
            End If

            If isinclude(lFields, bcLiterals(154)) Then
                colAvailables = colAvailables + 1
            End If

            ' Dividend is the only field besides the date, so colAvailables ends at -1, 0 or 1.
            If isinclude(lFields, bcLiterals(160)) Then
                colAvailables = colAvailables + 1
            End If

            ' Массив 
            ReDim oArray(historical.Dividends.Count, colAvailables)

            local_format = bcLiterals(19) + New String("0"c, mDecimalPlace)

            rowStep = 0
            ColumnFormats.Clear()

            ' Заполняем заголовки
            lSettings = My.Settings

            If isinclude(lFields, bcLiterals(154)) Then
                ' Заполняем дату
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersDate
                ColumnFormats.Add(bcLiterals(15))
            End If

            If isinclude(lFields, bcLiterals(160)) Then
                ' Заполняем дивиденд
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersDividend
                ColumnFormats.Add(local_format)
            End If
            lSettings = Nothing

            Select Case local_dirrection
                Case velranoEnums.TypeDirectionOfData.FBT
                    ' The direction mapping is the opposite of the history builders. Here FBT
                    ' writes dividends in list order from row 1.
                    rowStep = 1

                    ' Индекс
                    startDirection = 0

                Case velranoEnums.TypeDirectionOfData.FTB

                    ' FTB, which a matching direction cell selects, fills from the last row
                    ' upward. For 4 dividends startDirection starts at 5, and the first dividend
                    ' lands in row 4.
                    rowStep = -1

                    ' Индекс
                    startDirection = historical.Dividends.Count + 1
            End Select

            For Each parameter In historical.Dividends

                ' Индекс
                startDirection = startDirection + rowStep
                i1 = -1

                If isinclude(lFields, bcLiterals(154)) Then
                    ' Заполняем дату
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.DividendDate
                End If

                If isinclude(lFields, bcLiterals(160)) Then
                    ' Заполняем дивиденд
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Dividend
                End If
            Next

            ViewYahooArrayToTwoArray = oArray

        Catch
            ViewYahooArrayToTwoArray = Nothing
        End Try
    End Function
#End Region

#Region "Получение котировок Pifin---------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Handles a PIFIN history response in the same sequence as the Google handler: build, write,
    ''' run the macro, write the status and advance.
    ''' </summary>
    Private Sub ReceivedPifinHistoricalData(ByRef pifinHistoricalData As LoadPIFINHistoricalDataResponse)
        Dim rngTarget As String
        Dim statusRow As Integer
        Dim historical As PIFINHistoricalData
        Dim hasError As Boolean
        Dim lSheetName, lmessage As String
        Dim oTMP(,) As Object
        Dim lsection As String

        Try

            ' Номер строки загрузки
            statusRow = CInt(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnLastStatusMessage)))

            ' Получаем сообщение
            lmessage = FormatDateTime(Now(), DateFormat.LongTime)

            historical = pifinHistoricalData.PIFINHistoricalData
            hasError = True
            lSheetName = Nothing
            rngTarget = Nothing

            If historical Is Nothing Then
                lmessage = lmessage & bcLiterals(145) & BulkQuotesXLManager.textDownloadError
            Else

                ' Преобразуем массив в двухмерный массив
                oTMP = ViewPifinArrayToTwoArray(historical)

                ' Определяем ячейку отработки массива
                lSheetName = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataLocation)))
                lsection = ml_string(168, bcLiterals(143)) & historical.TickerName & bcLiterals(144) & FormatDateTime(Now(), DateFormat.GeneralDate) & ml_string(166, bcLiterals(166)) & NameDataCource

                ' Определяем начало массива на листе
                rngTarget = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataBeginning)))

                ' Выводим на лист
                cSheetExcelBulkQuotes.ViewArrayToSheetExcel(lSheetName, oTMP, rngTarget, lsection, ColumnFormats, Nothing, Nothing, Nothing, False)
                lmessage = lmessage & bcLiterals(145) & BulkQuotesXLManager.textDataDownloaded
                hasError = False
            End If

            ' Запускаем макрос и выводим сообщение 
            If Not hasError Then RunAutoRunMacro(hasError, lmessage)
            cSheetExcelBulkQuotes.OutputMessageToRngExcel(lmessage, statusRow, hasError)
            Application.DoEvents()

            ' Увеличиваем тикер
            indexTicker += 1

            ' Выполняем следующий тикер
            NextIndexQueonstQuotes()

        Catch err As Exception
            MsgBox(err.Message, , bcLiterals(168))
        End Try
    End Sub
#End Region

#Region "Массив в двухмерный массив Pifin"
    ''' <summary>
    ''' Builds the PIFIN array with up to seven columns. The seventh is open interest, tested with
    ''' bcLiterals(0), where the Google and Yahoo builders have the adjusted close. The field tests
    ''' must stay in the same order in the count, header and data blocks.
    ''' </summary>
    Private Function ViewPifinArrayToTwoArray(ByRef historical As PIFINHistoricalData) As Object

        Dim colAvailables As Integer
        Dim local_dirrection As velranoEnums.TypeDirectionOfData
        Dim rowStep, i1, startDirection As Integer
        Dim oArray(,) As Object
        Dim lFields, local_format As String
        Dim parameter As PIFINHistoricalParameter
        Dim lSettings As My.MySettings

        Try
            colAvailables = -1
            i1 = -1
            startDirection = 0

            ' Количество получаемых столбцов
            lFields = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataFields)))

            ' Переводим направление из текста в формат
            If StrComp(CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataDirection))), bcLiterals(146), vbTextCompare) = 0 Then
                local_dirrection = velranoEnums.TypeDirectionOfData.FTB
            Else
                local_dirrection = velranoEnums.TypeDirectionOfData.FBT
            End If

            If isinclude(lFields, bcLiterals(154)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(155)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(156)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(157)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(158)) Then
                colAvailables = colAvailables + 1
            End If

            If isinclude(lFields, bcLiterals(50)) Then
                colAvailables = colAvailables + 1
            End If

            ' Open interest takes the place of the adjusted close, so its header, format and value
            ' blocks below must use the same test.
            If isinclude(lFields, bcLiterals(0)) Then
                colAvailables = colAvailables + 1
            End If

            ' Массив 
            ReDim oArray(historical.ParameterList.Count, colAvailables)

            local_format = bcLiterals(19) + New String("0"c, mDecimalPlace)

            rowStep = 0
            ColumnFormats.Clear()
            ' Заполняем заголовки
            lSettings = My.Settings

            If isinclude(lFields, bcLiterals(154)) Then
                ' Заполняем дату
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersDate
                ColumnFormats.Add(bcLiterals(15))
            End If

            If isinclude(lFields, bcLiterals(155)) Then
                ' Открытие
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersOpen
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(156)) Then
                ' Заполняем первую цену
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersHigh
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(157)) Then
                ' Заполняем вторую цену
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersLow
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(158)) Then
                ' Заполняем CLose
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersClose
                ColumnFormats.Add(local_format)
            End If

            If isinclude(lFields, bcLiterals(50)) Then
                ' Заполняем объем
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersVolume
                ColumnFormats.Add(bcLiterals(159))
            End If

            If isinclude(lFields, bcLiterals(0)) Then
                ' Заполняем OpenInterest
                i1 = i1 + 1

                oArray(startDirection, i1) = lSettings.HeadersOpenInterest
                ColumnFormats.Add(local_format)
            End If

            lSettings = Nothing

            Select Case local_dirrection
                Case velranoEnums.TypeDirectionOfData.FBT
                    ' Same mapping as the dividend builder: FBT keeps list order from row 1, and
                    ' FTB fills from the last row upward.
                    rowStep = 1

                    ' Индекс
                    startDirection = 0

                Case velranoEnums.TypeDirectionOfData.FTB
                    rowStep = -1

                    ' Индекс
                    startDirection = historical.ParameterList.Count + 1
            End Select

            For Each parameter In historical.ParameterList

                ' Индекс
                startDirection = startDirection + rowStep
                i1 = -1

                If isinclude(lFields, bcLiterals(154)) Then

                    ' Заполняем дату
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.QuoteDate
                End If

                If isinclude(lFields, bcLiterals(155)) Then
                    ' Открытие
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Open
                End If

                If isinclude(lFields, bcLiterals(156)) Then
                    ' Заполняем первую цену
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.High
                End If

                If isinclude(lFields, bcLiterals(157)) Then
                    ' Заполняем вторую цену
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Low
                End If

                If isinclude(lFields, bcLiterals(158)) Then
                    ' Заполняем CLose
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Close
                End If

                If isinclude(lFields, bcLiterals(50)) Then
                    ' Заполняем объем
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.Volume
                End If

                If isinclude(lFields, bcLiterals(0)) Then
                    ' Заполняем OpenInterest
                    i1 = i1 + 1

                    oArray(startDirection, i1) = parameter.OpenInterest
                End If

            Next

            ViewPifinArrayToTwoArray = oArray

        Catch
            ViewPifinArrayToTwoArray = Nothing
        End Try
    End Function
#End Region

#Region "Массив CBOE "
    ''' <summary>
    ''' Handles a CBOE option response. It writes the underlying's quote block at the row's start
    ''' cell, then the option table, either grouped by expiration (Classic) or as the flat 18-column
    ''' table. An empty chain or any exception goes to PassCBEODate, which records a download error
    ''' and advances, so a failing ticker does not end the run.
    ''' </summary>
    Private Sub ReceivedCBOEOptionData(ByRef cBoeResult As LoadCBOEOptionDataResponse)
        Dim rngTarget As String
        Dim statusRow As Integer
        Dim ryh As CBOEStock
        Dim hasError As Boolean
        Dim listNumberTargetColumn, listhideNumberColumn, listNumberColumn As List(Of Integer)
        Dim oTransfer(,) As Object
        Dim dTransfer(,) As Object
        Dim blTitlePriceNow, lSheetName, lsection, lmessage As String
        Dim listDateRows, listEndRows As List(Of Integer)
        Dim tarrvalue() As ClassicOptionRow

        Try

            ' Котировки базового актива
            ryh = cBoeResult.Stock

            ' Both lists empty means there is nothing to show. Exit Sub keeps this handler from
            ' advancing a second time after PassCBEODate has started the next ticker.
            If ryh.CallOptions.Count = 0 And ryh.PutOptions.Count = 0 Then
                ' Опции не приходят - делаем переход на следующий тикер
                PassCBEODate()
                Exit Sub
            End If

            ' Номер строки загрузки
            statusRow = CInt(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnLastStatusMessage)))
            lmessage = FormatDateTime(Now(), DateFormat.LongTime)

            ' No macro runs for option data; hasError only reaches the status writer at the end.
            hasError = True

            ' Преобразуем массив в двухмерный массив
            oTransfer = ViewCboeStockToTwoArray(ryh)

            ' Определяем ячейку отработки массива
            lSheetName = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataLocation)))
            lsection = ml_string(168, bcLiterals(143)) & ryh.Name & bcLiterals(144) & FormatDateTime(Now(), DateFormat.GeneralDate) & ml_string(166, bcLiterals(166)) & NameDataCource

            ' Определяем начало массива на листе
            rngTarget = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataBeginning)))

            ' Выводим на лист
            listNumberColumn = New List(Of Integer)

            listNumberTargetColumn = New List(Of Integer)

            listhideNumberColumn = New List(Of Integer)
            With listhideNumberColumn
                .Clear()
                ' Column 1 of the stock block holds the net change; it is passed as the column
                ' list of the first write.
                .Add(1)
            End With

            ' The two-row stock array goes to rngTarget under the section title. The last argument
            ' is False here and True for the flat option table below.
            cSheetExcelBulkQuotes.ViewArrayToSheetExcel(lSheetName, oTransfer, rngTarget, lsection, Nothing, _
                                        Nothing, _
                                        Nothing, _
                                        listhideNumberColumn, False)

            ' ViewCboeOptionToTwoArray refills ColumnFormats with 18 formats,
            ' and the classic branch refills it again with 15. The formats in use therefore always
            ' belong to the last builder called.
            dTransfer = ViewCboeOptionToTwoArray(ryh)

            ' Reads the value of row 3, column 1 of the rngTarget range, two rows below the start
            ' cell, after the stock block has been written there. Both branches pass that value in
            ' the argument position that takes rngTarget in the other writer calls.
            blTitlePriceNow = CStr(CallByName(MyExcelProperties.MyExcel.Range(rngTarget).Cells(3, 1), "", CallType.Get, False, False))

            ' Проверка стиля отображения опционного
            ' Проверяем представление Классическое
            If mTypeViewOptions = velranoEnums.TypeViewOptions.Classic Then

                listDateRows = New List(Of Integer)
                listEndRows = New List(Of Integer)

                ' Группируем опционы по датам
                tarrvalue = CboeArrayToOptionRows(dTransfer, listDateRows, listEndRows)
                dTransfer = ViewClassicCboeOptions(tarrvalue)

                With listhideNumberColumn
                    .Clear()
                    ' The columns listed are the call and put change columns named by the
                    ' mOptClassic members.
                    .Add(velranoEnums.mOptClassic.ChangeCall)
                    .Add(velranoEnums.mOptClassic.ChangePut)
                End With

                ' Модифицируем опцион
                cSheetExcelBulkQuotes.ViewOptionClassicToSheetExcel(lSheetName, _
                                           dTransfer, _
                                           blTitlePriceNow, _
                                           lsection, _
                                           ColumnFormats, _
                                           listNumberColumn, _
                                           listhideNumberColumn, _
                                           listDateRows, _
                                           listEndRows)
            Else
                ' Представление не классическое
                ' Делаем просто отображение
                With listNumberColumn
                    .Clear()
                    .Add(0)
                    ' Columns 0 and 9 are the call and put name columns of the 18-column table.
                    .Add(9)
                End With

                With listNumberTargetColumn
                    .Clear()
                    .Add(32) ' Красим фон в серый цвет для индикации незаполненного пространства
                    .Add(34)
                    .Add(3)
                    .Add(34)
                End With

                With listhideNumberColumn
                    .Clear()
                    .Add(4)
                    ' Columns 4 and 13 hold the call and put net change.
                    .Add(13)
                End With

                cSheetExcelBulkQuotes.ViewArrayToSheetExcel(lSheetName, dTransfer, blTitlePriceNow, Nothing, ColumnFormats, _
                                                            listNumberColumn, _
                                                            listNumberTargetColumn, _
                                                            listhideNumberColumn, True)

            End If

            ' Reached only after both writes returned, so an exception in either one goes to
            ' PassCBEODate instead.
            lmessage = lmessage & bcLiterals(145) & BulkQuotesXLManager.textDataDownloaded
            hasError = False

            ' Выводим сообщение 
            cSheetExcelBulkQuotes.OutputMessageToRngExcel(lmessage, statusRow, hasError)
            Application.DoEvents()

            ' Увеличиваем тикер
            indexTicker += 1

            ' Выполняем следующий тикер
            NextIndexQueonstQuotes()

        Catch err As Exception
            ' Any exception while building or writing, including a missing Stock object, is
            ' recorded as a download error, and the chain moves on.
            PassCBEODate()
        End Try
    End Sub
#End Region

#Region "Пропускаем CBEO"
    ''' <summary>
    ''' Records the current ticker as a download error and starts the next one. Used for
    ''' expiration-date responses, for empty option chains and for option chains that fail to be
    ''' written.
    ''' </summary>
    Private Sub PassCBEODate()
        Dim lmessage As String
        Dim statusRow As Integer
        Dim hasError As Boolean

        ' Сообщение и переход на следующий тикер
        lmessage = FormatDateTime(Now(), DateFormat.LongTime) & bcLiterals(145) & BulkQuotesXLManager.textDownloadError
        ' The status target is read before indexTicker advances, so the error goes to the row of
        ' the ticker that failed.
        statusRow = CInt(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnLastStatusMessage)))
        hasError = True
        cSheetExcelBulkQuotes.OutputMessageToRngExcel(lmessage, statusRow, hasError)
        Application.DoEvents()

        ' Увеличиваем тикер
        indexTicker += 1

        ' Выполняем следующий тикер
        NextIndexQueonstQuotes()
    End Sub
#End Region

#Region "Группировка опционов Cboe по датам"
    ''' <summary>
    ''' Turns the flat 18-column CBOE array into classic rows grouped by expiration. Before each new
    ''' date it inserts a header row with the date text as both names and Strike -1. Example: two
    ''' dates with 3 options each give 8 rows, listDateRows {1, 5} and listEndRows {4, 8}, all
    ''' 1-based. Only a change from the previous row's date opens a group, so rows must be ordered
    ''' by expiration.
    ''' </summary>
    Private Function CboeArrayToOptionRows(ByRef arr(,) As Object, ByRef listDateRows As List(Of Integer), ByRef listEndRows As List(Of Integer)) As Object
        Dim rowIndex, upperRow As Integer
        Dim rows() As ClassicOptionRow
        Dim lastDate As Date
        Dim i As Integer

        Try
            listDateRows.Clear()
            listEndRows.Clear()
            ' One slot per option row, because array row 0 is the header; the array grows by one
            ' for each date row added.
            upperRow = UBound(arr) - 1
            lastDate = Nothing
            ReDim rows(upperRow)
            rowIndex = -1

            For i = 1 To UBound(arr)
                ' The expiration comes from column 1. lastDate starts as the default Date, so the
                ' first option normally opens the first group.
                If lastDate <> arr(i, 1) Then
                    ' Строка с датой экспирации
                    rowIndex = rowIndex + 1
                    listDateRows.Add(rowIndex + 1)
                    ' An end entry is added only from the second group on, pointing at the row
                    ' before the new date row. The last group's end is added after the loop.
                    If rowIndex + 1 <> 1 Then
                        listEndRows.Add(rowIndex)
                    End If
                    rows(rowIndex).CallName = CStr(arr(i, 1))
                    rows(rowIndex).PutName = CStr(arr(i, 1))
                    rows(rowIndex).Strike = -1
                    upperRow = upperRow + 1
                    ReDim Preserve rows(upperRow)
                    lastDate = CDate(arr(i, 1))
                End If

                rowIndex = rowIndex + 1
                rows(rowIndex).CallName = CStr(arr(i, 0))
                ' Mapping from the 18-column layout: call last, net, bid, ask, volume and open
                ' interest sit in columns 3 to 8, and the same put values in 12 to 17. The strike
                ' comes from column 2. Cells the builder set to Nothing for zero convert back to 0
                ' with CDec.
                rows(rowIndex).CallBid = CDec(arr(i, 5))
                rows(rowIndex).CallAsk = CDec(arr(i, 6))
                rows(rowIndex).CallLast = CDec(arr(i, 3))
                rows(rowIndex).CallNet = CDec(arr(i, 4))
                rows(rowIndex).CallVolume = CDec(arr(i, 7))
                rows(rowIndex).CallOpenInterest = CDec(arr(i, 8))
                rows(rowIndex).Strike = CDec(arr(i, 2))
                rows(rowIndex).PutName = CStr(arr(i, 9))
                rows(rowIndex).PutBid = CDec(arr(i, 14))
                rows(rowIndex).PutAsk = CDec(arr(i, 15))
                rows(rowIndex).PutLast = CDec(arr(i, 12))
                rows(rowIndex).PutNet = CDec(arr(i, 13))
                rows(rowIndex).PutVolume = CDec(arr(i, 16))
                rows(rowIndex).PutOpenInterest = CDec(arr(i, 17))
            Next

            ' Closes the last group. rowIndex becomes the number of rows written, which is the
            ' 1-based position of the last row.
            If listDateRows.Count > 0 Then
                rowIndex = rowIndex + 1
                listEndRows.Add(rowIndex)
            End If

            CboeArrayToOptionRows = rows

        Catch err As Exception
        End Try
    End Function
#End Region

#Region "Классическое представление опционов Cboe"
    ''' <summary>
    ''' Lays out ClassicOptionRow rows in 15 columns: 0 call name, 1 bid, 2 ask, 3 last, 4 net, 5
    ''' volume, 6 open interest, 7 strike, 8 put name, and 9 to 14 the same values for the put. Row
    ''' 0 is an empty header row, so the result has one more row than rows.
    ''' </summary>
    Private Function ViewClassicCboeOptions(ByRef rows() As ClassicOptionRow) As Object
        Dim colCount, i, rowCount As Integer
        Dim oArray(,) As Object
        Dim local_format As String
        Dim row As ClassicOptionRow

        Try
            colCount = 15
            i = 0
            rowCount = UBound(rows) + 1
            ReDim oArray(rowCount, colCount - 1)
            local_format = bcLiterals(19) + New String("0"c, mDecimalPlace)
            ColumnFormats.Clear()

            ' Each column adds one number format to ColumnFormats, in column
            ' order. Adding or moving a column means moving its format entry as well.
            oArray(i, 0) = ""
            ColumnFormats.Add("")
            oArray(i, 1) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 2) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 3) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 4) = ""
            ColumnFormats.Add("" & local_format & "" & local_format)
            oArray(i, 5) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 6) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 7) = ""
            ColumnFormats.Add("")
            oArray(i, 8) = ""
            ColumnFormats.Add("")
            oArray(i, 9) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 10) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 11) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 12) = ""
            ColumnFormats.Add("" & local_format & "" & local_format)
            oArray(i, 13) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 14) = ""
            ColumnFormats.Add(bcLiterals(159))

            For Each row In rows
                i = i + 1
                oArray(i, 0) = row.CallName
                ' Zero values become Nothing so the cells stay blank. A negative Strike, which
                ' marks a date header row, is written as empty text.
                oArray(i, 1) = IIf(row.CallBid = 0, Nothing, row.CallBid)
                oArray(i, 2) = IIf(row.CallAsk = 0, Nothing, row.CallAsk)
                oArray(i, 3) = IIf(row.CallLast = 0, Nothing, row.CallLast)
                oArray(i, 4) = IIf(row.CallNet = 0, Nothing, row.CallNet)
                oArray(i, 5) = IIf(row.CallVolume = 0, Nothing, row.CallVolume)
                oArray(i, 6) = IIf(row.CallOpenInterest = 0, Nothing, row.CallOpenInterest)
                oArray(i, 7) = IIf(row.Strike < 0, "", row.Strike)
                oArray(i, 8) = row.PutName
                oArray(i, 9) = IIf(row.PutBid = 0, Nothing, row.PutBid)
                oArray(i, 10) = IIf(row.PutAsk = 0, Nothing, row.PutAsk)
                oArray(i, 11) = IIf(row.PutLast = 0, Nothing, row.PutLast)
                oArray(i, 12) = IIf(row.PutNet = 0, Nothing, row.PutNet)
                oArray(i, 13) = IIf(row.PutVolume = 0, Nothing, row.PutVolume)
                oArray(i, 14) = IIf(row.PutOpenInterest = 0, Nothing, row.PutOpenInterest)
            Next

            ViewClassicCboeOptions = oArray

        Catch
            ViewClassicCboeOptions = Nothing
        End Try
    End Function
#End Region

#Region "Ответ опциона Cboe"
#Region "Преобразование в двухмерный массив Cboe Json"
    ''' <summary>
    ''' Builds a two-row, seven-column block for the underlying. Row 0 is left blank for headers,
    ''' and row 1 holds price, net change, date, bid, ask, size and volume, with one ColumnFormats
    ''' entry per column in the same order. Any exception returns Nothing.
    ''' </summary>
    Private Function ViewCboeStockToTwoArray(ByRef CBOEStock As CBOEStock) As Object

        Try
            Dim colCount As Integer = 7
            Dim i As Integer = 0
            ' Массив из двух строк - Первая строка - Заголовочная часть, вторая - данные
            Dim oArray(1, colCount - 1) As Object
            ' Формат выхода
            Dim local_format As String = bcLiterals(19) + New String("0"c, mDecimalPlace)

            ColumnFormats.Clear()

            ' Цена
            oArray(i, 0) = ""
            ColumnFormats.Add(local_format)
            ' Header cell, format and value are set together for each column, which keeps
            ' ColumnFormats aligned with the columns.
            oArray(i + 1, 0) = CBOEStock.Price

            ' Изменение
            oArray(i, 1) = ""
            ColumnFormats.Add("" & local_format & "" & local_format)
            oArray(i + 1, 1) = CBOEStock.Net

            ' Дата
            oArray(i, 2) = ""
            ColumnFormats.Add(bcLiterals(15))
            oArray(i + 1, 2) = CBOEStock.StockDate

            ' Bid
            oArray(i, 3) = ""
            ColumnFormats.Add(local_format)
            oArray(i + 1, 3) = CBOEStock.Bid

            ' Ask
            oArray(i, 4) = ""
            ColumnFormats.Add(local_format)
            oArray(i + 1, 4) = CBOEStock.Ask

            ' Размер
            oArray(i, 5) = ""
            ColumnFormats.Add("")
            oArray(i + 1, 5) = CBOEStock.Size

            ' Объем
            oArray(i, 6) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i + 1, 6) = CBOEStock.Volume

            ViewCboeStockToTwoArray = oArray

        Catch err As Exception
            ViewCboeStockToTwoArray = Nothing
        End Try
    End Function
#End Region

#Region "Массив Cboe в таблицу"
    ''' <summary>
    ''' Builds the flat option table, with columns 0 to 8 for calls and 9 to 17 for puts; each side
    ''' holds name, expiration, strike, last, net, bid, ask, volume and open interest. Calls and
    ''' puts fill rows independently from row 1 in list order, so a row pairs the n-th call with the
    ''' n-th put, not options of equal strike. With 5 calls and 3 puts the array has 6 rows, and the
    ''' put columns stay empty in rows 4 and 5.
    ''' </summary>
    Private Function ViewCboeOptionToTwoArray(ByRef CBOEStock As CBOEStock) As Object

        Dim colCount, i As Integer
        Dim oArray(,) As Object
        Dim optionCount As Integer
        Dim local_format As String
        Dim callOption, putOption As CBOEOption

        Try
            colCount = 18
            i = 0

            ' optionCount is the longer of the two lists and becomes the last row index, which
            ' leaves row 0 for headers.
            If CBOEStock.CallOptions.Count > CBOEStock.PutOptions.Count Then
                optionCount = CBOEStock.CallOptions.Count
            Else
                optionCount = CBOEStock.PutOptions.Count
            End If

            ' Массив из нескольких строк - Первая строка - Заголовочная часть, далее - данные
            ReDim oArray(optionCount, colCount - 1)

            ' Формат выхода
            local_format = bcLiterals(19) + New String("0"c, mDecimalPlace)

            ColumnFormats.Clear()

            ' CALL
            oArray(i, 0) = ""
            ColumnFormats.Add("")
            oArray(i, 1) = ""
            ColumnFormats.Add(bcLiterals(15))
            oArray(i, 2) = ""
            ColumnFormats.Add("")
            oArray(i, 3) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 4) = ""
            ColumnFormats.Add("" & local_format & "" & local_format)
            oArray(i, 5) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 6) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 7) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 8) = ""
            ColumnFormats.Add(bcLiterals(159))

            ' PUT
            oArray(i, 9) = ""
            ColumnFormats.Add("")
            oArray(i, 10) = ""
            ColumnFormats.Add(bcLiterals(15))
            oArray(i, 11) = ""
            ColumnFormats.Add("")
            oArray(i, 12) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 13) = ""
            ColumnFormats.Add("" & local_format & "" & local_format)
            oArray(i, 14) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 15) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 16) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 17) = ""
            ColumnFormats.Add(bcLiterals(159))

            ' Заполняем опционы CALL
            For Each callOption In CBOEStock.CallOptions
                i = i + 1
                oArray(i, 0) = callOption.Name
                oArray(i, 1) = callOption.ExpirationDate
                oArray(i, 2) = callOption.Strike
                ' Zeros are replaced by Nothing so the sheet shows blank cells instead of 0. Name,
                ' expiration and strike are written as received.
                oArray(i, 3) = IIf(callOption.LastSalePrice = 0, Nothing, callOption.LastSalePrice)
                oArray(i, 4) = IIf(callOption.Net = 0, Nothing, callOption.Net)
                oArray(i, 5) = IIf(callOption.Bid = 0, Nothing, callOption.Bid)
                oArray(i, 6) = IIf(callOption.Ask = 0, Nothing, callOption.Ask)
                oArray(i, 7) = IIf(callOption.Volume = 0, Nothing, callOption.Volume)
                oArray(i, 8) = IIf(callOption.OpenInterest = 0, Nothing, callOption.OpenInterest)
            Next

            ' Resets the row index so that puts start again at row 1, whatever the call count.
            i = 0

            ' Заполняем опционы PUT
            For Each putOption In CBOEStock.PutOptions
                i = i + 1
                oArray(i, 9) = putOption.Name
                oArray(i, 10) = putOption.ExpirationDate
                oArray(i, 11) = putOption.Strike
                oArray(i, 12) = IIf(putOption.LastSalePrice = 0, Nothing, putOption.LastSalePrice)
                oArray(i, 13) = IIf(putOption.Net = 0, Nothing, putOption.Net)
                oArray(i, 14) = IIf(putOption.Bid = 0, Nothing, putOption.Bid)
                oArray(i, 15) = IIf(putOption.Ask = 0, Nothing, putOption.Ask)
                oArray(i, 16) = IIf(putOption.Volume = 0, Nothing, putOption.Volume)
                oArray(i, 17) = IIf(putOption.OpenInterest = 0, Nothing, putOption.OpenInterest)
            Next

            ViewCboeOptionToTwoArray = oArray

        Catch
            ViewCboeOptionToTwoArray = Nothing
        End Try
    End Function
#End Region
#End Region

#Region "Возврат суффикса биржи"
    ''' <summary>
    ''' Maps an exchange to its suffix text from bcLiterals.
    ''' </summary>
    Private Shared Function ReturnSuffixStockExchange(ByRef sExchange As StockExchange) As String

        Select Case sExchange
            Case StockExchange.NYSEMKT
                ReturnSuffixStockExchange = bcLiterals(161)
            Case StockExchange.NASDAQ
                ReturnSuffixStockExchange = bcLiterals(162)
            Case StockExchange.NYSE
                ReturnSuffixStockExchange = bcLiterals(65)
            Case StockExchange.NYSEARCA
                ReturnSuffixStockExchange = bcLiterals(163)
            Case StockExchange.OTC
                ReturnSuffixStockExchange = bcLiterals(164)
            Case StockExchange.Toronto
                ReturnSuffixStockExchange = bcLiterals(140)
            Case StockExchange.TSXV
                ReturnSuffixStockExchange = bcLiterals(141)
            Case StockExchange.USINDICE
                ReturnSuffixStockExchange = bcLiterals(86)
            Case Else
                ' An exchange without a case returns its numeric enum value as text; for example,
                ' a member with value 12 gives "12".
                ReturnSuffixStockExchange = CStr(CInt(sExchange))
        End Select
    End Function
#End Region

#Region "Yahoo Опционные котировки ---------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Handles a Yahoo option response. It pairs calls and puts by expiration and strike with
    ''' ViewSellerYahooOptionsSortRange, then writes either the grouped Classic layout or the flat
    ''' 18-column table at the row's start cell. As in the CBOE handler, an empty chain or any
    ''' exception goes through PassCBEODate, which records a download error and advances.
    ''' </summary>
    Private Sub ReceiveYahooOptionsData(ByRef historical As LoadYahooOptionsDataResponse)
        Dim rngTarget As String
        Dim statusRow As Integer
        Dim ryh As YahooOptionsData
        Dim hasError As Boolean
        Dim listhideNumberColumn, listNumberColumn As List(Of Integer)
        Dim sortRange() As OptionStrikeRow
        Dim oTransfer(,) As Object
        Dim lSheetName, lsection, lmessage As String
        Dim listDateRows, listEndRows As List(Of Integer)
        Dim tarrvalue() As ClassicOptionRow

        Try

            ryh = historical.YahooOptionData

            ' Проверяем наличие опционов
            If ryh.PutOptions.Count = 0 And ryh.CallOptions.Count = 0 Then
                ' Пропускаем обращение к данному тикеру
                PassCBEODate()
                ' Exit Sub keeps the ticker from advancing twice, because PassCBEODate has already
                ' started the next one.
                Exit Sub
            End If

            ' Номер строки загрузки
            statusRow = CInt(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnLastStatusMessage)))

            ' Получаем сообщение
            lmessage = FormatDateTime(Now(), DateFormat.LongTime)
            hasError = True

            ' Определяем ячейку отработки массива
            lSheetName = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataLocation)))
            lsection = ml_string(168, bcLiterals(143)) & ryh.Name & bcLiterals(144) & FormatDateTime(Now(), DateFormat.GeneralDate) & ml_string(166, bcLiterals(166)) & NameDataCource

            ' Определяем начало массива на листе
            rngTarget = CStr(MasRun(indexTicker, getindex(velranoEnums.ColumnNameTable.ColumnDataBeginning)))

            ' Сопоставляем опционы по датам и страйкам
            sortRange = Me.ViewSellerYahooOptionsSortRange(ryh)

            listNumberColumn = New List(Of Integer)

            listhideNumberColumn = New List(Of Integer)

            ' Проверка стиля отображения опционного
            ' Проверяем представление Классическое
            If mTypeViewOptions = velranoEnums.TypeViewOptions.Classic Then

                listDateRows = New List(Of Integer)
                listEndRows = New List(Of Integer)

                ' Группируем опционы по датам
                tarrvalue = YahooRowsToOptionHeaders(sortRange, listDateRows, listEndRows)
                ' Both Yahoo layouts start from the same strike-paired rows; Classic first adds
                ' one date row per expiration.
                oTransfer = ViewClassicYahooOptions(tarrvalue)

                With listhideNumberColumn
                    .Clear()
                    .Add(velranoEnums.mOptClassic.ChangeCall)
                    .Add(velranoEnums.mOptClassic.ChangePut)
                End With

                ' Модифицируем опцион
                cSheetExcelBulkQuotes.ViewOptionClassicToSheetExcel(lSheetName, _
                                           oTransfer, _
                                           rngTarget, _
                                           lsection, _
                                           ColumnFormats, _
                                           listNumberColumn, _
                                           listhideNumberColumn, _
                                           listDateRows, _
                                           listEndRows)
            Else
                'Представление не классическое
                'Делаем просто отображение
                oTransfer = ViewYahooOptionToTwoArray(ryh, sortRange)
                ' Columns 0 and 9 are the call and put names, and columns 4 and 13 the changes, at
                ' the same positions as in the CBOE flat table.
                With listNumberColumn
                    .Clear()
                    .Add(0)
                    .Add(9)
                End With

                With listhideNumberColumn
                    .Clear()
                    .Add(4)
                    .Add(13)
                End With

                ' Both branches write through ViewOptionClassicToSheetExcel; the flat branch
                ' passes Nothing for the date row and end row lists.
                cSheetExcelBulkQuotes.ViewOptionClassicToSheetExcel(lSheetName, oTransfer, rngTarget, lsection, ColumnFormats, _
                                                            listNumberColumn, _
                                                            listhideNumberColumn, _
                                                            Nothing, Nothing)

            End If


            lmessage = lmessage + bcLiterals(145) + BulkQuotesXLManager.textDataDownloaded
            hasError = False

            ' Выводим сообщение 
            cSheetExcelBulkQuotes.OutputMessageToRngExcel(lmessage, statusRow, hasError)
            Application.DoEvents()

            ' Увеличиваем тикер
            indexTicker += 1

            ' Выполняем следующий тикер
            NextIndexQueonstQuotes()

        Catch err As Exception
            PassCBEODate()
        End Try
    End Sub
#End Region

#Region "Yahoo Options"

    ''' <summary>
    ''' Builds the flat Yahoo table from the strike-paired rows. Unlike the CBOE version, each row
    ''' holds a call and a put with the same expiration and strike, and both sides repeat that date
    ''' and strike. One header row is added, so n paired rows give n+1 rows by 18 columns.
    ''' </summary>
    Private Function ViewYahooOptionToTwoArray(ByRef ryh As YahooOptionsData, ByRef orderArray() As OptionStrikeRow) As Object

        Dim colCount, i, rowCount As Integer
        Dim oArray(,) As Object
        Dim local_format As String
        Dim v1 As OptionStrikeRow

        Try
            colCount = 18
            i = 0
            ' rowCount is the number of paired rows. As ReDim's upper bound it leaves row 0 for
            ' headers and one row for each pair.
            rowCount = UBound(orderArray) + 1

            ' Массив из нескольких строк - Первая строка - Заголовочная часть, далее - данные
            ReDim oArray(rowCount, colCount - 1)

            ' Формат выхода
            local_format = bcLiterals(19) + New String("0"c, mDecimalPlace)

            ColumnFormats.Clear()

            ' CALL
            oArray(i, 0) = ""
            ColumnFormats.Add("")
            oArray(i, 1) = ""
            ColumnFormats.Add(bcLiterals(15))
            oArray(i, 2) = ""
            ColumnFormats.Add("")
            oArray(i, 3) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 4) = ""
            ColumnFormats.Add("" & local_format & "" & local_format)
            oArray(i, 5) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 6) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 7) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 8) = ""
            ColumnFormats.Add(bcLiterals(159))

            ' PUT
            oArray(i, 9) = ""
            ColumnFormats.Add("")
            oArray(i, 10) = ""
            ColumnFormats.Add(bcLiterals(15))
            oArray(i, 11) = ""
            ColumnFormats.Add("")
            oArray(i, 12) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 13) = ""
            ColumnFormats.Add("" & local_format & "" & local_format)
            oArray(i, 14) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 15) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 16) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 17) = ""
            ColumnFormats.Add(bcLiterals(159))

            ' Заполняем потаблично
            For Each v1 In orderArray

                i = i + 1

                ' CALL OPTIONS
                oArray(i, 0) = v1.CallName
                oArray(i, 1) = v1.ExpirationDate
                oArray(i, 2) = v1.Strike
                ' Zeros become Nothing, so a put-only row, whose call fields InsertOptionRow
                ' cleared, leaves the call price cells blank.
                oArray(i, 3) = IIf(v1.CallLast = 0, Nothing, v1.CallLast)
                oArray(i, 4) = IIf(v1.CallChange = 0, Nothing, v1.CallChange)
                oArray(i, 5) = IIf(v1.CallBid = 0, Nothing, v1.CallBid)
                oArray(i, 6) = IIf(v1.CallAsk = 0, Nothing, v1.CallAsk)
                oArray(i, 7) = IIf(v1.CallVolume = 0, Nothing, v1.CallVolume)
                oArray(i, 8) = IIf(v1.CallOpenInterest = 0, Nothing, v1.CallOpenInterest)

                ' PUT OPTIONS
                oArray(i, 9) = v1.PutName
                oArray(i, 10) = v1.ExpirationDate
                oArray(i, 11) = v1.Strike
                oArray(i, 12) = IIf(v1.PutLast = 0, Nothing, v1.PutLast)
                oArray(i, 13) = IIf(v1.PutChange = 0, Nothing, v1.PutChange)
                oArray(i, 14) = IIf(v1.PutBid = 0, Nothing, v1.PutBid)
                oArray(i, 15) = IIf(v1.PutAsk = 0, Nothing, v1.PutAsk)
                oArray(i, 16) = IIf(v1.PutVolume = 0, Nothing, v1.PutVolume)
                oArray(i, 17) = IIf(v1.PutOpenInterest = 0, Nothing, v1.PutOpenInterest)
            Next

            ViewYahooOptionToTwoArray = oArray

        Catch
            ViewYahooOptionToTwoArray = Nothing
        End Try
    End Function
#End Region

#Region "Классическое представление опционов Yahoo"
    ''' <summary>
    ''' Same 15-column classic layout and column formats as ViewClassicCboeOptions, filled from the
    ''' rows of YahooRowsToOptionHeaders. Zeros become blank cells, and date rows, marked by a
    ''' negative strike, show empty text in the strike column.
    ''' </summary>
    Private Function ViewClassicYahooOptions(ByRef rows() As ClassicOptionRow) As Object
        Dim colCount, i, rowCount As Integer
        Dim oArray(,) As Object
        Dim local_format As String
        Dim row As ClassicOptionRow

        Try
            colCount = 15
            i = 0
            rowCount = UBound(rows) + 1
            ReDim oArray(rowCount, colCount - 1)
            local_format = bcLiterals(19) + New String("0"c, mDecimalPlace)
            ColumnFormats.Clear()

            ' Row 0 is left blank, and each column adds its number format to ColumnFormats in
            ' column order.
            oArray(i, 0) = ""
            ColumnFormats.Add("")
            oArray(i, 1) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 2) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 3) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 4) = ""
            ColumnFormats.Add("" & local_format & "" & local_format)
            oArray(i, 5) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 6) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 7) = ""
            ColumnFormats.Add("")
            oArray(i, 8) = ""
            ColumnFormats.Add("")
            oArray(i, 9) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 10) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 11) = ""
            ColumnFormats.Add(local_format)
            oArray(i, 12) = ""
            ColumnFormats.Add("" & local_format & "" & local_format)
            oArray(i, 13) = ""
            ColumnFormats.Add(bcLiterals(159))
            oArray(i, 14) = ""
            ColumnFormats.Add(bcLiterals(159))

            For Each row In rows
                i = i + 1
                oArray(i, 0) = row.CallName
                oArray(i, 1) = IIf(row.CallBid = 0, Nothing, row.CallBid)
                oArray(i, 2) = IIf(row.CallAsk = 0, Nothing, row.CallAsk)
                oArray(i, 3) = IIf(row.CallLast = 0, Nothing, row.CallLast)
                oArray(i, 4) = IIf(row.CallNet = 0, Nothing, row.CallNet)
                oArray(i, 5) = IIf(row.CallVolume = 0, Nothing, row.CallVolume)
                oArray(i, 6) = IIf(row.CallOpenInterest = 0, Nothing, row.CallOpenInterest)
                oArray(i, 7) = IIf(row.Strike < 0, "", row.Strike)
                oArray(i, 8) = row.PutName
                oArray(i, 9) = IIf(row.PutBid = 0, Nothing, row.PutBid)
                oArray(i, 10) = IIf(row.PutAsk = 0, Nothing, row.PutAsk)
                oArray(i, 11) = IIf(row.PutLast = 0, Nothing, row.PutLast)
                oArray(i, 12) = IIf(row.PutNet = 0, Nothing, row.PutNet)
                oArray(i, 13) = IIf(row.PutVolume = 0, Nothing, row.PutVolume)
                oArray(i, 14) = IIf(row.PutOpenInterest = 0, Nothing, row.PutOpenInterest)
            Next

            ViewClassicYahooOptions = oArray

        Catch
            ViewClassicYahooOptions = Nothing
        End Try
    End Function
#End Region

#Region "Группировка опционов Yahoo по датам"
    ''' <summary>
    ''' Yahoo version of CboeArrayToOptionRows. It walks the strike-paired rows, ordered by
    ''' expiration, and inserts a date row, with the date text as both names and Strike -1, each
    ''' time the expiration changes. For example, two dates with 2 and 3 options give 7 rows, with
    ''' listDateRows {1, 4} and listEndRows {3, 7}.
    ''' </summary>
    Private Function YahooRowsToOptionHeaders(ByRef rows() As OptionStrikeRow, ByRef listDateRows As List(Of Integer), ByRef listEndRows As List(Of Integer)) As Object
        Dim rowIndex, upperRow As Integer
        Dim result() As ClassicOptionRow
        Dim lastDate As Date
        Dim row As OptionStrikeRow

        Try
            listDateRows.Clear()
            listEndRows.Clear()
            ' Starts with one slot per input row and grows by one for each date row.
            upperRow = UBound(rows)
            lastDate = Nothing
            ReDim result(upperRow)
            rowIndex = -1

            For Each row In rows
                If lastDate <> row.ExpirationDate Then
                    ' Строка с датой экспирации
                    rowIndex = rowIndex + 1
                    listDateRows.Add(rowIndex + 1)
                    If rowIndex + 1 <> 1 Then
                        listEndRows.Add(rowIndex)
                    End If
                    result(rowIndex).CallName = CStr(row.ExpirationDate)
                    result(rowIndex).PutName = CStr(row.ExpirationDate)
                    result(rowIndex).Strike = -1
                    upperRow = upperRow + 1
                    ReDim Preserve result(upperRow)
                    lastDate = row.ExpirationDate
                End If

                rowIndex = rowIndex + 1
                result(rowIndex).CallName = row.CallName
                result(rowIndex).CallBid = row.CallBid
                result(rowIndex).CallAsk = row.CallAsk
                result(rowIndex).CallLast = row.CallLast
                ' The Yahoo change value goes into the Net field, so both sources share the
                ' classic column layout.
                result(rowIndex).CallNet = row.CallChange
                result(rowIndex).CallVolume = row.CallVolume
                result(rowIndex).CallOpenInterest = row.CallOpenInterest
                result(rowIndex).Strike = row.Strike
                result(rowIndex).PutName = row.PutName
                result(rowIndex).PutBid = row.PutBid
                result(rowIndex).PutAsk = row.PutAsk
                result(rowIndex).PutLast = row.PutLast
                result(rowIndex).PutNet = row.PutChange
                result(rowIndex).PutVolume = row.PutVolume
                result(rowIndex).PutOpenInterest = row.PutOpenInterest
            Next

            If listDateRows.Count > 0 Then
                rowIndex = rowIndex + 1
                listEndRows.Add(rowIndex)
            End If

            YahooRowsToOptionHeaders = result

        Catch
            YahooRowsToOptionHeaders = Nothing
        End Try
    End Function
#End Region

#Region "Массив Options - Yahoo"

    ''' <summary>
    ''' Merges the call and put lists into OptionStrikeRow entries, one per expiration and strike.
    ''' Calls are copied first in list order. Each put is then compared with the row at idx, moving
    ''' only forward, with FindOptionRow looking further ahead, and a row is inserted where no call
    ''' has the put's date and strike, so both lists must be ordered by expiration and then strike.
    ''' Example: calls at strikes 10 and 20 and puts at 10 and 15 of one date give rows 10 (call and
    ''' put), 15 (put only) and 20 (call only).
    ''' </summary>
    Private Function ViewSellerYahooOptionsSortRange(ByRef yahooOption As YahooOptionsData) As Object
        Dim idx, upperRow, putIndex As Integer
        Dim rows() As OptionStrikeRow
        Dim callOption, putOption As YahooOption

        Try
            ' Starts with one slot per call. With no calls, upperRow is -1 and ReDim creates an
            ' empty array, so every put arrives through inserted rows.
            upperRow = yahooOption.CallOptions.Count - 1
            ReDim rows(upperRow)
            idx = -1

            ' Заполняем опционы CALL
            For Each callOption In yahooOption.CallOptions
                idx = idx + 1
                rows(idx).ExpirationDate = callOption.ExpirationDate
                rows(idx).Strike = callOption.Strike
                rows(idx).CallAsk = callOption.Ask
                rows(idx).CallBid = callOption.Bid
                rows(idx).CallLast = callOption.LastSalePrice
                rows(idx).CallName = callOption.Name
                rows(idx).CallChange = callOption.Change
                rows(idx).CallOpenInterest = callOption.OpenInterest
                rows(idx).CallVolume = callOption.Volume
            Next

            ' idx is the row the next put is compared with. putIndex is set one past the row that
            ' received the previous put, and the equal-strike branch writes there.
            putIndex = 0
            idx = 0

            ' Сопоставляем опционы PUT по дате и страйку
            For Each putOption In yahooOption.PutOptions
                ' Same expiration as the current row, so the strike decides where the put goes:
                ' into this row, into a later row, or into a new row before this one. Once idx
                ' has passed the last row, the put goes to a new row at the end.
                If idx <= UBound(rows) AndAlso rows(idx).ExpirationDate = putOption.ExpirationDate Then
                    ' Equal strike: the put's fields go to row putIndex, and both counters move to
                    ' the next row.
                    If rows(idx).Strike = putOption.Strike Then
                        rows(putIndex).PutAsk = putOption.Ask
                        rows(putIndex).PutBid = putOption.Bid
                        rows(putIndex).PutLast = putOption.LastSalePrice
                        rows(putIndex).PutName = putOption.Name
                        rows(putIndex).PutChange = putOption.Change
                        rows(putIndex).PutOpenInterest = putOption.OpenInterest
                        rows(putIndex).PutVolume = putOption.Volume
                        idx = idx + 1
                        putIndex = putIndex + 1
                    ElseIf rows(idx).Strike < putOption.Strike Then
                        idx = idx + 1
                        ' The put's strike is higher than this row's, so FindOptionRow searches
                        ' from the next row for an exact match. When there is none, position is
                        ' left where the put belongs in date-and-strike order, and a put-only row
                        ' is inserted there.
                        If FindOptionRow(rows, idx, putOption.ExpirationDate, putOption.Strike) Then
                            putIndex = idx
                            rows(putIndex).PutAsk = putOption.Ask
                            rows(putIndex).PutBid = putOption.Bid
                            rows(putIndex).PutLast = putOption.LastSalePrice
                            rows(putIndex).PutName = putOption.Name
                            rows(putIndex).PutChange = putOption.Change
                            rows(putIndex).PutOpenInterest = putOption.OpenInterest
                            rows(putIndex).PutVolume = putOption.Volume
                            idx = idx + 1
                            putIndex = putIndex + 1
                        Else
                            upperRow = upperRow + 1
                            InsertOptionRow(rows, idx, upperRow)
                            putIndex = idx
                            rows(putIndex).PutAsk = putOption.Ask
                            rows(putIndex).PutBid = putOption.Bid
                            rows(putIndex).PutLast = putOption.LastSalePrice
                            rows(putIndex).PutName = putOption.Name
                            rows(putIndex).PutChange = putOption.Change
                            rows(putIndex).PutOpenInterest = putOption.OpenInterest
                            rows(putIndex).PutVolume = putOption.Volume
                            rows(putIndex).ExpirationDate = putOption.ExpirationDate
                            rows(putIndex).Strike = putOption.Strike
                            putIndex = putIndex + 1
                        End If
                    Else
                        ' This row's strike is higher, so no call has the put's strike. A put-only
                        ' row is inserted in front, and idx moves on to the shifted row.
                        upperRow = upperRow + 1
                        InsertOptionRow(rows, idx, upperRow)
                        putIndex = idx
                        rows(putIndex).PutAsk = putOption.Ask
                        rows(putIndex).PutBid = putOption.Bid
                        rows(putIndex).PutLast = putOption.LastSalePrice
                        rows(putIndex).PutName = putOption.Name
                        rows(putIndex).PutChange = putOption.Change
                        rows(putIndex).PutOpenInterest = putOption.OpenInterest
                        rows(putIndex).PutVolume = putOption.Volume
                        rows(putIndex).ExpirationDate = putOption.ExpirationDate
                        rows(putIndex).Strike = putOption.Strike
                        idx = idx + 1
                        putIndex = putIndex + 1
                    End If
                ElseIf idx <= UBound(rows) AndAlso rows(idx).ExpirationDate < putOption.ExpirationDate Then
                    idx = idx + 1
                    ' The current row belongs to an earlier expiration, so the search goes on from
                    ' the next row to the put's date and then matches or inserts, as in the
                    ' higher-strike case.
                    If FindOptionRow(rows, idx, putOption.ExpirationDate, putOption.Strike) Then
                        putIndex = idx
                        rows(putIndex).PutAsk = putOption.Ask
                        rows(putIndex).PutBid = putOption.Bid
                        rows(putIndex).PutLast = putOption.LastSalePrice
                        rows(putIndex).PutName = putOption.Name
                        rows(putIndex).PutChange = putOption.Change
                        rows(putIndex).PutOpenInterest = putOption.OpenInterest
                        rows(putIndex).PutVolume = putOption.Volume
                        idx = idx + 1
                        putIndex = putIndex + 1
                    Else
                        upperRow = upperRow + 1
                        InsertOptionRow(rows, idx, upperRow)
                        putIndex = idx
                        rows(putIndex).PutAsk = putOption.Ask
                        rows(putIndex).PutBid = putOption.Bid
                        rows(putIndex).PutLast = putOption.LastSalePrice
                        rows(putIndex).PutName = putOption.Name
                        rows(putIndex).PutChange = putOption.Change
                        rows(putIndex).PutOpenInterest = putOption.OpenInterest
                        rows(putIndex).PutVolume = putOption.Volume
                        rows(putIndex).ExpirationDate = putOption.ExpirationDate
                        rows(putIndex).Strike = putOption.Strike
                        putIndex = putIndex + 1
                    End If
                Else
                    ' The current row has a later expiration than the put, or there is no current
                    ' row, so no call exists for the put's date at this point. A put-only row is
                    ' inserted in front of it, or appended.
                    upperRow = upperRow + 1
                    InsertOptionRow(rows, idx, upperRow)
                    ' idx stays on the inserted row, so the next put is compared with this
                    ' put-only row first.
                    putIndex = idx
                    rows(putIndex).PutAsk = putOption.Ask
                    rows(putIndex).PutBid = putOption.Bid
                    rows(putIndex).PutLast = putOption.LastSalePrice
                    rows(putIndex).PutName = putOption.Name
                    rows(putIndex).PutChange = putOption.Change
                    rows(putIndex).PutOpenInterest = putOption.OpenInterest
                    rows(putIndex).PutVolume = putOption.Volume
                    rows(putIndex).ExpirationDate = putOption.ExpirationDate
                    rows(putIndex).Strike = putOption.Strike
                    putIndex = putIndex + 1
                End If
            Next

            ViewSellerYahooOptionsSortRange = rows

        Catch err As Exception
            ViewSellerYahooOptionsSortRange = Nothing
        End Try

    End Function

    ' Вставка пустой строки в позицию со сдвигом вниз
    Private Sub InsertOptionRow(ByRef rows() As OptionStrikeRow, ByRef position As Integer, ByVal newUpper As Integer)
        Dim i As Integer

        ' Grows the array to newUpper, the caller's upperRow after its increment. Inserting at
        ' position 1 into rows 0 to 2 moves rows 1 and 2 to 2 and 3, copying their call fields,
        ' expiration date and strike. The call fields at position are then cleared so the caller
        ' can write a put-only row there.
        ReDim Preserve rows(newUpper)

        ' Runs from the end backwards so each row is copied before it is overwritten. When
        ' position equals newUpper, an append, the loop runs zero times.
        For i = newUpper To position + 1 Step -1
            rows(i).CallAsk = rows(i - 1).CallAsk
            rows(i).CallBid = rows(i - 1).CallBid
            rows(i).CallLast = rows(i - 1).CallLast
            rows(i).CallName = rows(i - 1).CallName
            rows(i).CallChange = rows(i - 1).CallChange
            rows(i).CallOpenInterest = rows(i - 1).CallOpenInterest
            rows(i).CallVolume = rows(i - 1).CallVolume
            rows(i).ExpirationDate = rows(i - 1).ExpirationDate
            rows(i).Strike = rows(i - 1).Strike
        Next

        rows(position).CallAsk = 0
        rows(position).CallBid = 0
        rows(position).CallLast = 0
        rows(position).CallName = Nothing
        rows(position).CallChange = 0
        rows(position).CallOpenInterest = 0
        rows(position).CallVolume = 0
    End Sub

    ' Поиск строки с заданной датой и страйком
    Private Function FindOptionRow(ByRef rows() As OptionStrikeRow, ByRef position As Integer, ByVal expirationDate As Date, ByVal strike As Decimal) As Boolean
        ' Scans forward from position through rows sorted by date and strike, and returns True
        ' only for an exact date and strike match. When it stops early without a match, position
        ' is left either on the first same-date row with a higher strike or on the first later
        ' date. When the scan runs out, position is just past the last row.
        Dim found As Boolean = False
        Dim i As Integer

        For i = position To UBound(rows)
            If rows(i).ExpirationDate = expirationDate Then
                If rows(i).Strike = strike Then
                    position = i
                    found = True
                    Exit For
                End If
                If rows(i).Strike > strike Then
                    position = i
                    Exit For
                End If
            ElseIf rows(i).ExpirationDate > expirationDate Then
                position = i
                Exit For
            End If
        Next
        ' A loop that ran to its end leaves i at UBound plus one, while Exit For leaves it at most
        ' UBound, so this line changes position only when nothing stopped the scan. With rows 0 to
        ' 4 and no stop, position becomes 5.
        If i > UBound(rows) Then position = i

        Return found
    End Function
#End Region

#Region "Проверка наличия поля"
    ''' <summary>
    ''' Splits the field list with the delimiter given to Split and returns True when any piece
    ''' equals name, ignoring case. Otherwise the result stays at its default, False. Exceptions are
    ''' swallowed and also give False.
    ''' </summary>
    Private Shared Function isinclude(ByRef lFields As String, ByRef name As String) As Boolean
        Dim item As String

        Try
            For Each item In Split(lFields, "")
                If StrComp(item, name, CompareMethod.Text) = 0 Then
                    isinclude = True
                    ' Exit Try leaves the loop as soon as a match has set the result.
                    Exit Try
                End If
            Next
        Catch err As Exception
        End Try
    End Function
#End Region

#Region "Обновления языка текста"
    ''' <summary>
    ''' Reapplies the localized texts of the caption, the cancel button and both labels. It runs on
    ''' MlRuntime's LanguageChanged event, so a language switch during a run also replaces the
    ''' ticker and counter texts until outputcurrentTicker writes them again.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()

        'Обновление текста на кнопках
        Me.Text = ml_string(19, bcLiterals(20))
        ButtonCancel.Text = ml_string(20, bcLiterals(21))
        LabelMessage.Text = ml_string(22, bcLiterals(23))
        LabelQuery.Text = ml_string(21, bcLiterals(22))

    End Sub
#End Region

#Region "Делегаты и структуры"
    ''' <summary>
    ''' Delegate types for Control.Invoke. Each matches the signature of the method it wraps, and
    ''' Invoke passes the response through its Object array argument. This one wraps
    ''' StopLoadHistory.
    ''' </summary>
    Private Delegate Sub StartHistoricalDataTickers()
    Private Delegate Sub LoadYahooHistoricalData(ByRef response As LoadYahooHistoricalDataResponse)
    Private Delegate Sub LoadGoogleHistoricalData(ByRef response As LoadGoogleHistoricalDataResponse)
    Private Delegate Sub LoadYahooDividendsData(ByRef response As LoadYahooDividendsDataResponse)
    Private Delegate Sub LoadPifinHistoricalData(ByRef response As LoadPIFINHistoricalDataResponse)
    Private Delegate Sub LoadCBOEOptionData(ByRef response As LoadCBOEOptionDataResponse)
    Private Delegate Sub LoadNextQueonstQuotes()
    ''' <summary>
    ''' Wraps PassCBEODate for expiration-date responses, which have no response argument.
    ''' </summary>
    Private Delegate Sub LoadOptionsExpirationDateData()
    Private Delegate Sub LoadYahooOptionsData(ByRef response As LoadYahooOptionsDataResponse)

    ' Строка классического представления опционов
    Private Structure ClassicOptionRow
        ''' <summary>
        ''' One row of the classic option layout. A date header row carries the expiration text in
        ''' CallName and PutName and Strike -1, which the classic builders turn into an empty strike
        ''' cell. Because this is a Structure, assigning through rows(i).Field changes the array
        ''' element itself.
        ''' </summary>
        Public Strike As Decimal
        Public CallName As String
        Public CallAsk As Decimal
        Public CallBid As Decimal
        Public CallNet As Decimal
        Public CallVolume As Decimal
        Public CallLast As Decimal
        Public CallOpenInterest As Decimal
        Public PutName As String
        Public PutAsk As Decimal
        Public PutBid As Decimal
        Public PutNet As Decimal
        Public PutVolume As Decimal
        Public PutLast As Decimal
        Public PutOpenInterest As Decimal
    End Structure

    ' Строка опционов CALL и PUT с одной датой и страйком
    Private Structure OptionStrikeRow
        ''' <summary>
        ''' One expiration and strike with its call and its put. A side without an option keeps zero
        ''' values and a Nothing name, which the table builders turn into blank cells.
        ''' </summary>
        Public ExpirationDate As Date
        Public Strike As Decimal
        Public CallName As String
        Public CallAsk As Decimal
        Public CallBid As Decimal
        Public CallChange As Decimal
        Public CallVolume As Decimal
        Public CallLast As Decimal
        Public CallOpenInterest As Decimal
        Public PutName As String
        Public PutAsk As Decimal
        Public PutBid As Decimal
        Public PutChange As Decimal
        Public PutVolume As Decimal
        Public PutLast As Decimal
        Public PutOpenInterest As Decimal
    End Structure
#End Region

#Region "Hidden texts"
    ''' <summary>
    ''' Hidden texts of this form, looked up by number; their text is not part of the sources.
    ''' </summary>
    Private Shared Function bcLiterals(ByVal n As Integer) As String
        Return String.Empty
    End Function
#End Region

End Class
