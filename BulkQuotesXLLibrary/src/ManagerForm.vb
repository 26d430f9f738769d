' Defines the dialog where the user chooses a data source, ticker, dates, periodicity, direction,
' destination and macro, and then adds a request record to the worksheet through
' cSheetExcelBulkQuotes.AddNewRecordToSheet. The constructor attaches the shared Excel instance
' and the RefEdit control. The Shown handler restores the saved layout and selections, and closing
' saves them again. Picking a data source runs TypeWebRequestChanged, which sets typeWebRequest
' and enables or disables the input groups. The insert buttons, GetDataSourceKey and the field
' layout used for the record all read that value. The code treats the source combo box's
' SelectedIndex as equal to a velranoEnums.TypeManagerRequest value, so list order and enum order
' must match.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Public Class ManagerForm
    ''' <summary>
    ''' Shared Excel application taken from MyExcelProperties. The RefEdit control uses it as its
    ''' connection, and DestroyMyExcel drops it on close.
    ''' </summary>
    Private oXL As Excel.Application
    ''' <summary>
    ''' Backing field for typeWebRequest. It holds the enum's zero value until the first source
    ''' selection sets it. It keeps its last value when the index matches no case in
    ''' TypeWebRequestChanged.
    ''' </summary>
    Private typeManagerRequest As velranoEnums.TypeManagerRequest
    Public Sub New()

        

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        ' Excel must be attached before InitRefEdit, because the RefEdit's Connection is set from
        ' oXL.
        InitMyExcel()

        InitRefEdit()
        ' The event is shared, so it would keep this form reachable. The Disposed handler removes
        ' this same delegate.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

        ' Добавьте все инициализирующие действия после вызова InitializeComponent()

    End Sub

#Region " Properties "
    ''' <summary>
    ''' Private wrapper over typeManagerRequest. It is set only in TypeWebRequestChanged and read by
    ''' validation, GetDataSourceKey and the data-fields dialog.
    ''' </summary>
    Private Property typeWebRequest() As velranoEnums.TypeManagerRequest
        Get
            Return Me.typeManagerRequest
        End Get
        Set(ByVal value As velranoEnums.TypeManagerRequest)
            Me.typeManagerRequest = value
        End Set
    End Property
#End Region
#Region " Excel "

    ''' <summary>
    ''' Releases this form's reference to Excel during closing. The forced collection and finalizer
    ''' wait let any unreferenced COM wrappers release their Excel references now instead of at some
    ''' later collection.
    ''' </summary>
    Private Sub DestroyMyExcel()
        Try
            oXL = Nothing
            ' Collect first and then wait, so finalizers queued by this collection finish before
            ' the method returns.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            MsgBox(ex.Message, , BulkQuotesXLManager.TextErrorProgram)
        End Try
    End Sub
    ''' <summary>
    ''' Reuses the shared Excel instance rather than creating one, and makes it visible so the user
    ''' can pick ranges in it through the RefEdit.
    ''' </summary>
    Private Sub InitMyExcel()
        oXL = MyExcelProperties.MyExcel
        oXL.Visible = True
    End Sub
#End Region
#Region " Form "
    ''' <summary>
    ''' Runs from the Shown event, not the constructor. It restores position, size, the three combo
    ''' box selections and the data-beginning address from user settings. The empty Catch means any
    ''' failure silently skips the remaining restore steps.
    ''' </summary>
    Private Sub InitializeManagerForm()
        'Processing errors
        Try
            Dim oMySet As My.MySettings = My.Settings

            Me.Location = oMySet.ManagerFormPostion
            Me.Size = oMySet.ManagerFormSize

            'Initializing Combobox source of data
            BulkQuotesXLManager.LoadComboBox(Me.ComboBoxSourceOfData, _
                         Split(BulkQuotesXLManager.DataSourceListValues, BulkQuotesXLManager.myExcelListSeparator), _
                         oMySet.ComboBoxSourceOfDataIndex)
            'Initializing Combobox Periodicity
            BulkQuotesXLManager.LoadComboBox(Me.ComboBoxPeriodicity, _
                         Split(BulkQuotesXLManager.PeriodicityValues, BulkQuotesXLManager.myExcelListSeparator), _
                         oMySet.ComboBoxPeriodicityIndex)
            'Initializing Combobox Data direction
            BulkQuotesXLManager.LoadComboBox(Me.ComboBoxDataDirection, _
                         Split(BulkQuotesXLManager.DataDirectionValues, BulkQuotesXLManager.myExcelListSeparator), _
                         oMySet.ComboBoxDataDirectionIndex)
            'Initializing RefEdit Data beginning 
            Me.RefEditDataBeginning.RefEditValue = oMySet.RefEditDataBeginning
            ' Drops only the local reference; My.Settings itself stays in use.
            oMySet = Nothing
        Catch ex As Exception

        End Try
        
    End Sub
    ''' <summary>
    ''' Counterpart of InitializeManagerForm, storing the same settings under the same names. Save()
    ''' writes them so the next Shown event restores them.
    ''' </summary>
    Private Sub PersistManagerFormSettings()
        Dim oMySet As My.MySettings = My.Settings

        oMySet.ManagerFormSize = Me.Size
        oMySet.ManagerFormPostion = Me.Location

        oMySet.ComboBoxSourceOfDataIndex = Me.ComboBoxSourceOfData.SelectedIndex
        oMySet.ComboBoxPeriodicityIndex = Me.ComboBoxPeriodicity.SelectedIndex
        oMySet.ComboBoxDataDirectionIndex = Me.ComboBoxDataDirection.SelectedIndex

        oMySet.RefEditDataBeginning = Me.RefEditDataBeginning.RefEditValue

        oMySet.Save()
        oMySet = Nothing
    End Sub
    Private Sub ComboBoxSourceOfData_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSourceOfData.SelectedIndexChanged
        TypeWebRequestChanged()
    End Sub

    ''' <summary>
    ''' Resets every optional input group to disabled. It then enables them all only for the
    ''' history, dividend and Pifin types, so the two options types end with dates, fields, macro,
    ''' periodicity and direction disabled. Next it records the request type and fills the default
    ''' field list. It also sets the source comment from an array indexed by SelectedIndex.
    ''' </summary>
    Private Sub TypeWebRequestChanged()
        'Set standard 
        Me.InitializeStartDateEnabled(False)
        Me.InitializeEndDateEnabled(False)
        Me.InitializeTextBoxDataFieldsEnabled(False)
        Me.InitializeTextBoxAutorunMacroEnabled(False)
        Me.InitializeComboBoxPeriodicityEnabled(False)
        Me.InitializeDataDirectionEnabled(False)

        Dim blEnabled As Boolean
        Select Case Me.ComboBoxSourceOfData.SelectedIndex
            Case velranoEnums.TypeManagerRequest.YahooHistAdjValues, _
                velranoEnums.TypeManagerRequest.YahooHistNoAdjValues, _
                velranoEnums.TypeManagerRequest.YahooDividends, _
                velranoEnums.TypeManagerRequest.Pifin, _
                velranoEnums.TypeManagerRequest.GoogleHist
                blEnabled = True
                ' Re-enabling the date boxes overwrites them with defaults, so any dates the user
                ' typed are lost on every source change.
                Me.InitializeStartDateEnabled(blEnabled)
                Me.InitializeEndDateEnabled(blEnabled)
                Me.InitializeTextBoxDataFieldsEnabled(blEnabled)
                Me.InitializeTextBoxAutorunMacroEnabled(blEnabled)
                Me.InitializeComboBoxPeriodicityEnabled(blEnabled)
                Me.InitializeDataDirectionEnabled(blEnabled)
            Case velranoEnums.TypeManagerRequest.CBOEOptions
        End Select
        Select Case Me.ComboBoxSourceOfData.SelectedIndex
            Case velranoEnums.TypeManagerRequest.YahooHistAdjValues
                typeWebRequest = velranoEnums.TypeManagerRequest.YahooHistAdjValues
                ' Both adjusted and unadjusted history types get the same six default field names.
                Me.TextBoxDataFields.Text = "Open High Low Close Adj.Close Volume"
            Case velranoEnums.TypeManagerRequest.YahooHistNoAdjValues
                typeWebRequest = velranoEnums.TypeManagerRequest.YahooHistNoAdjValues
                Me.TextBoxDataFields.Text = "Open High Low Close Adj.Close Volume"
            Case velranoEnums.TypeManagerRequest.YahooDividends
                typeWebRequest = velranoEnums.TypeManagerRequest.YahooDividends
                Me.TextBoxDataFields.Text = "Date Dividends"
            Case velranoEnums.TypeManagerRequest.YahooOptions
                typeWebRequest = velranoEnums.TypeManagerRequest.YahooOptions
                Me.TextBoxDataFields.Text = String.Empty
            Case velranoEnums.TypeManagerRequest.Pifin
                typeWebRequest = velranoEnums.TypeManagerRequest.Pifin
                Me.TextBoxDataFields.Text = "Date Open High Low Close"
            Case velranoEnums.TypeManagerRequest.GoogleHist
                typeWebRequest = velranoEnums.TypeManagerRequest.GoogleHist
                Me.TextBoxDataFields.Text = "Date Open High Low Close Volume"
            Case velranoEnums.TypeManagerRequest.CBOEOptions
                typeWebRequest = velranoEnums.TypeManagerRequest.CBOEOptions
                Me.TextBoxDataFields.Text = String.Empty
        End Select
        Me.LabelCommentDataSource.Text = BulkQuotesXLManager.ArrayCommentForTypeWebRequest(Me.ComboBoxSourceOfData.SelectedIndex)
        ' Only an empty location gets the default, so a value the user typed survives a source
        ' change.
        If String.IsNullOrEmpty(Me.TextBoxDataLocation.Text) Then
            Me.TextBoxDataLocation.Text = "Top left"
        End If
    End Sub
    ''' <summary>
    ''' Enabling also writes a default start date sixty days before today, converted to text with
    ''' the current culture's date format. Disabling leaves the text as it was.
    ''' </summary>
    Private Sub InitializeStartDateEnabled(ByRef blEnabled As Boolean)
        Me.LabelStartDate.Enabled = blEnabled
        Me.TextBoxStartDate.Enabled = blEnabled
        If Me.TextBoxStartDate.Enabled Then
            Me.TextBoxStartDate.Text = DateAdd(DateInterval.Day, -60, Date.Today)
        End If
        Me.ButtonStartDate.Enabled = blEnabled
    End Sub
    ''' <summary>
    ''' Enabling also writes today's date as text, giving a default range of the last sixty days
    ''' together with the start-date default.
    ''' </summary>
    Private Sub InitializeEndDateEnabled(ByRef blEnabled As Boolean)
        Me.LabelEndDate.Enabled = blEnabled
        Me.TextBoxEndDate.Enabled = blEnabled
        If Me.TextBoxEndDate.Enabled Then
            Me.TextBoxEndDate.Text = Date.Today
        End If
        Me.ButtonEndDate.Enabled = blEnabled
    End Sub
    Private Sub InitializeTextBoxDataFieldsEnabled(ByRef blEnabled As Boolean)
        Me.LabelDataFields.Enabled = blEnabled
        Me.TextBoxDataFields.Enabled = blEnabled
        Me.ButtonDataFields.Enabled = blEnabled
    End Sub
    Private Sub InitilizeRefEditDataBeginning(ByRef blEnabled As Boolean)
        Me.LabelDataBeginning.Enabled = blEnabled
        Me.RefEditDataBeginning.Enabled = blEnabled
    End Sub
    Private Sub InitializeTextBoxAutorunMacroEnabled(ByRef blEnabled As Boolean)
        Me.LabelAutorunMacro.Enabled = blEnabled
        Me.TextBoxAutorunMacro.Enabled = blEnabled
        Me.ButtonAutorunMacro.Enabled = blEnabled
    End Sub
    Private Sub InitializeComboBoxPeriodicityEnabled(ByRef blEnabled As Boolean)
        Me.LabelPeriodicity.Enabled = blEnabled
        Me.ComboBoxPeriodicity.Enabled = blEnabled
    End Sub
    Private Sub InitializeDataDirectionEnabled(ByRef blEnabled As Boolean)
        Me.LabelDataDirection.Enabled = blEnabled
        Me.ComboBoxDataDirection.Enabled = blEnabled
    End Sub
#End Region
#Region " RefEdit "


    ''' <summary>
    ''' Sets the RefEdit to return a relative address without a sheet name, using this form as its
    ''' parent and oXL as its Excel connection. It then attaches the two RefEdit events;
    ''' DetachRefEditHandlers removes the same pair on close.
    ''' </summary>
    Private Sub InitRefEdit()
        With Me.RefEditDataBeginning
            .SheetAddRange = False
            .AddressRangeAbsolute = False
            .ViewRangeAll = False
            .Connection = oXL
            .ParentFormRefEdit = Me
        End With
        AddHandler Me.RefEditDataBeginning.RefEditGotFocus, AddressOf Me.RefEditDataBeginning_GotFocus
        AddHandler RefEditDataBeginning.RefEditTextChanged, AddressOf Me.RefEditDataBeginning_TextTextChanged
    End Sub
    ''' <summary>
    ''' Clears any address error shown earlier, so the error icon disappears as soon as the user
    ''' returns to fix the range.
    ''' </summary>
    Private Sub RefEditDataBeginning_GotFocus(ByVal ef As TextBox)
        Me.ErrorProvider.SetError(RefEditDataBeginning, String.Empty)
    End Sub
    ''' <summary>
    ''' Detaches the two RefEdit handlers added in InitRefEdit.
    ''' </summary>
    Private Sub DetachRefEditHandlers()
        RemoveHandler Me.RefEditDataBeginning.RefEditGotFocus, AddressOf Me.RefEditDataBeginning_GotFocus
        RemoveHandler Me.RefEditDataBeginning.RefEditTextChanged, AddressOf Me.RefEditDataBeginning_TextTextChanged
    End Sub
    Private Sub RefEditDataBeginning_TextTextChanged(ByVal e As TextBox)
    End Sub

    ''' <summary>
    ''' Returns True and clears the error when the RefEdit holds any text. Otherwise it shows the
    ''' empty-address message and returns False.
    ''' </summary>
    Private Function CheckEmptyAddress(ByRef ref As RefEditControl.Excel2010RefEdit) As Boolean
        Dim bool As Boolean = False
        Dim strStockCode As String = ref.RefEditValue
        If String.IsNullOrEmpty(strStockCode) Then
            Me.ErrorProvider.SetError(ref, _
                                      BulkQuotesXLManager.TextEmptyAddres)
        Else
            Me.ErrorProvider.SetError(ref, String.Empty)
            bool = True
        End If
        Return bool
    End Function
    ''' <summary>
    ''' Delegates the address check to cSheetExcelBulkQuotes.CheckRangeAddress. It shows the error
    ''' message on failure and clears it on success, so the icon always reflects the last check.
    ''' </summary>
    Private Function CheckAddressRange(ByRef ref As RefEditControl.Excel2010RefEdit) As Boolean
        Dim bool As Boolean = False
        Dim strRefEditValue As String = ref.RefEditValue
        If Not cSheetExcelBulkQuotes.CheckRangeAddress(strRefEditValue) Then
            Me.ErrorProvider.SetError(ref, _
                                      BulkQuotesXLManager.TextErrorAddres)
        Else
            Me.ErrorProvider.SetError(ref, String.Empty)
            bool = True
        End If
        Return bool
    End Function

#End Region
    ''' <summary>
    ''' Cleanup runs only when no earlier handler cancelled the close. The order is detach RefEdit
    ''' events, release Excel, then save settings.
    ''' </summary>
    Private Sub ManagerForm_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not e.Cancel Then
            Me.DetachRefEditHandlers()
            Me.DestroyMyExcel()
            Me.PersistManagerFormSettings()
        End If
    End Sub
    ''' <summary>
    ''' The text is replaced only when the dialog returns a value; ShowCalendarForm returns Nothing
    ''' only if showing the dialog threw.
    ''' </summary>
    Private Sub ShowCalendarForm1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStartDate.Click
        Dim strDate As String
        strDate = Me.ShowCalendarForm(Me.TextBoxStartDate.Text, Me.ButtonStartDate)
        If strDate IsNot Nothing Then
            Me.TextBoxStartDate.Text = strDate
        End If
    End Sub
    Private Sub ShowCalendarForm2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEndDate.Click
        Dim strDate As String
        strDate = Me.ShowCalendarForm(Me.TextBoxEndDate.Text, Me.ButtonEndDate)
        If strDate IsNot Nothing Then
            Me.TextBoxEndDate.Text = strDate
        End If
    End Sub
   
    ''' <summary>
    ''' Opens the calendar modally, preset to the given text, and returns the dialog's CurrentDate
    ''' after it closes. The result can equal the input when the user changes nothing.
    ''' </summary>
    Private Function ShowCalendarForm(ByVal currDate As String, ByRef btn As Button) As String
        Dim myDate As String = Nothing
        Try
            Dim pickedDate As String = Nothing
            Dim oForm As New CalendarForm
            With oForm
                .CurrentDate = currDate
                ' The offsets are 20 from the form's left and 220 below the button. A form at
                ' (100, 100) with the button at Y 50 places the calendar at (120, 370).
                .FormLocationValue = New Point(Me.Location.X + 20, _
                                               Me.Location.Y + btn.Location.Y + 220)
                .ShowDialog()
                pickedDate = .CurrentDate
                ' The value is read before Dispose, so the picked date is kept after the dialog is
                ' released.
                .Dispose()

            End With
            oForm = Nothing
            myDate = pickedDate
        Catch ex As Exception

        End Try
        Return myDate
    End Function
    ''' <summary>
    ''' The dialog receives the current request type, so it can offer fields for that source. Its
    ''' DataFields replaces the text box value unconditionally after it closes.
    ''' </summary>
    Private Sub ButtonDataFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDataFields.Click
        Dim datafieldsForm As New DataFieldsForm

        With datafieldsForm
            .DataFields = Me.TextBoxDataFields.Text
            ' This uses the same scheme as the calendar with offsets 60 and 40. A form at
            ' (100, 100) with the button at Y 50 gives (160, 190).
            .FormLocationValue = New Point(Me.Location.X + 60, _
                                           Me.Location.Y + Me.ButtonDataFields.Location.Y + 40)
            .WebDataSourse = Me.typeWebRequest
            .ShowDialog()
            Me.TextBoxDataFields.Text = .DataFields
            .Dispose()
        End With
        datafieldsForm = Nothing
    End Sub

    ''' <summary>
    ''' Restoring here, after construction, means the saved combo box indexes are applied to a form
    ''' that already has its controls and RefEdit set up.
    ''' </summary>
    Private Sub ManagerForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.InitializeManagerForm()
    End Sub

    ''' <summary>
    ''' Opens the lookup link for the current source with the system's default handler. The bounds
    ''' check skips the call when nothing is selected (index -1) or the index is past the link
    ''' array.
    ''' </summary>
    Private Sub LinkAddressWeb_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles btnSymbolLookup.LinkClicked
        Dim curIndex As Integer = Me.ComboBoxSourceOfData.SelectedIndex
        If LBound(BulkQuotesXLManager.ArrayLinkForWebRequest) <= curIndex And curIndex <= UBound(BulkQuotesXLManager.ArrayLinkForWebRequest) Then
            Dim webLink As String = BulkQuotesXLManager.ArrayLinkForWebRequest(curIndex)
            Process.Start(webLink)
        End If
    End Sub

    ''' <summary>
    ''' Same modal pattern as the data-fields dialog. The macro text is returned unconditionally and
    ''' placed at a fixed offset of 20 and 40 from the form's corner.
    ''' </summary>
    Private Sub ButtonAutorunMacro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAutorunMacro.Click
        Dim autoRunMacroForm As New AutoRunMacroForm
        With autoRunMacroForm
            .AutorumMacro = Me.TextBoxAutorunMacro.Text
            .FormLocationValue = New Point(Me.Location.X + 20, _
                                           Me.Location.Y + 40)
            .ShowDialog()
            Me.TextBoxAutorunMacro.Text = .AutorumMacro
            .Dispose()
        End With
        autoRunMacroForm = Nothing
    End Sub

    ''' <summary>
    ''' Closes the form only after a record was actually added; on any validation failure it stays
    ''' open with focus on the bad field.
    ''' </summary>
    Private Sub ButtonInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonInsert.Click
        If CheckEndSetting() Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Adds a record but never closes, so the user can enter another request with the same
    ''' settings.
    ''' </summary>
    Private Sub ButtonInsertAndNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonInsertAndNew.Click
        CheckEndSetting()
    End Sub

    ''' <summary>
    ''' Treats blank or whitespace-only text as valid and requires non-blank text to pass IsDate.
    ''' For example, "   " returns True and "abc" shows the message, focuses the box and returns
    ''' False.
    ''' </summary>
    Private Shared Function CheckDateBox(ByRef txtBox As TextBox) As Boolean
        Dim blResult As Boolean = False
        Try
            With txtBox
                If Len(.Text.Trim) > 0 AndAlso Not IsDate(.Text) Then
                    MsgBox(BulkQuotesXLManager.TextParametersAreNotValid, MsgBoxStyle.Critical, BulkQuotesXLManager.TextErrorProgram)
                    .Focus()
                    Exit Function
                End If
            End With
            blResult = True
        Catch ex As Exception

        End Try
        Return blResult
    End Function

    ''' <summary>
    ''' Validates in a fixed order, stopping at the first failure: ticker, then dates for
    ''' non-options types, then the optional address, then the data location. It then gathers the
    ''' values for the current request type and adds one record. It returns True only after
    ''' AddNewRecordToSheet completes; any exception is shown and gives False.
    ''' </summary>
    Private Function CheckEndSetting() As Boolean
        Dim blResult As Boolean = False

        Try
            With Me
                If Len(.TextBoxTicker.Text.Trim) = 0 Then
                    MsgBox(BulkQuotesXLManager.TextErrorTickerIsEmpty, MsgBoxStyle.Critical, BulkQuotesXLManager.TextErrorProgram)
                    .TextBoxTicker.Focus()
                    Exit Function
                End If
                ' Options requests skip all date checks, since their date boxes are disabled and
                ' their dates are sent as Nothing.
                If .typeWebRequest = velranoEnums.TypeManagerRequest.CBOEOptions Or .typeWebRequest = velranoEnums.TypeManagerRequest.YahooOptions Then
                Else
                    If Not ManagerForm.CheckDateBox(Me.TextBoxStartDate) Then
                        Exit Function
                    End If
                    If Not ManagerForm.CheckDateBox(Me.TextBoxEndDate) Then
                        Exit Function
                    End If
                    ' The order check runs only when both dates are present. Equal dates pass
                    ' because only a start later than the end is rejected.
                    If Not String.IsNullOrEmpty(Me.TextBoxStartDate.Text) And Not String.IsNullOrEmpty(Me.TextBoxEndDate.Text) Then
                        Dim startDate As Date = CDate(Me.TextBoxStartDate.Text)
                        Dim endDate As Date = CDate(Me.TextBoxEndDate.Text)
                        If startDate > endDate Then
                            MsgBox(BulkQuotesXLManager.TextErrorEndStartDate, MsgBoxStyle.Critical, BulkQuotesXLManager.TextErrorProgram)
                            .TextBoxStartDate.Focus()
                            Exit Function
                        End If
                    End If

                End If
                ' An empty address is allowed and passed on as empty; only a non-empty one must be
                ' a valid range.
                If Not String.IsNullOrEmpty(.RefEditDataBeginning.RefEditValue) Then
                    If Not Me.CheckAddressRange(.RefEditDataBeginning) Then
                        Exit Function
                    End If
                End If
                ' Rejects a location whose first character is a digit. For example, "1Data" is
                ' refused and "Data1" is accepted. The message is built by putting the location
                ' label's text in place of the TEXTREPLICATE marker.
                If Not String.IsNullOrEmpty(.TextBoxDataLocation.Text) AndAlso IsNumeric(Mid(.TextBoxDataLocation.Text, 1, 1)) Then
                    Dim strMessMyBox As String
                    strMessMyBox = Replace(BulkQuotesXLManager.TextErrorSymbolInName, BulkQuotesXLManager.TEXTREPLICATE, .LabelDataLocation.Text)
                    MsgBox(strMessMyBox, MsgBoxStyle.Critical, BulkQuotesXLManager.TextErrorProgram)
                    .TextBoxDataLocation.Focus()
                    Exit Function
                Else
                    Dim aTicker As String
                    Dim aStartDate As String
                    Dim aEndDate As String
                    Dim aPeriodicity As String
                    Dim aDataDirection As String
                    Dim aDataLocation As String
                    Dim aRangeAddress As String
                    Dim aDataSource As String
                    Dim aDataFields As String
                    Dim aAutorunMacro As String
                    ' For options sources, the dates, data fields and macro are sent as Nothing.
                    ' Periodicity and direction are still read from the disabled combo boxes.
                    If .typeWebRequest = velranoEnums.TypeManagerRequest.CBOEOptions Or .typeWebRequest = velranoEnums.TypeManagerRequest.YahooOptions Then
                        aTicker = .TextBoxTicker.Text.Trim
                        aStartDate = Nothing
                        aEndDate = Nothing
                        aPeriodicity = .ComboBoxPeriodicity.Text
                        aDataDirection = .ComboBoxDataDirection.Text
                        aDataLocation = .TextBoxDataLocation.Text.Trim
                        Dim ref As RefEditControl.Excel2010RefEdit = .RefEditDataBeginning
                        aRangeAddress = ref.RefEditValue
                        aDataSource = GetDataSourceKey()
                        aDataFields = Nothing
                        aAutorunMacro = Nothing
                        cSheetExcelBulkQuotes.AddNewRecordToSheet(aTicker, aStartDate, aEndDate, aPeriodicity, aDataDirection, _
                                                                  aDataLocation, aRangeAddress, aDataSource, aDataFields, aAutorunMacro)
                        ref.RefEditValue = aRangeAddress
                    ' Dividends send their dates, fields and macro, but not periodicity or
                    ' direction.
                    ElseIf .typeWebRequest = velranoEnums.TypeManagerRequest.YahooDividends Then
                        aTicker = .TextBoxTicker.Text.Trim
                        aStartDate = .TextBoxStartDate.Text.Trim
                        aEndDate = .TextBoxEndDate.Text.Trim
                        aPeriodicity = Nothing
                        aDataDirection = Nothing
                        aDataLocation = .TextBoxDataLocation.Text.Trim
                        Dim ref As RefEditControl.Excel2010RefEdit = .RefEditDataBeginning
                        aRangeAddress = ref.RefEditValue
                        aDataSource = GetDataSourceKey()
                        aDataFields = .TextBoxDataFields.Text.Trim
                        aAutorunMacro = .TextBoxAutorunMacro.Text.Trim
                        cSheetExcelBulkQuotes.AddNewRecordToSheet(aTicker, aStartDate, aEndDate, aPeriodicity, aDataDirection, _
                                                                  aDataLocation, aRangeAddress, aDataSource, aDataFields, aAutorunMacro)
                        ref.RefEditValue = aRangeAddress
                    Else
                        aTicker = .TextBoxTicker.Text.Trim
                        aStartDate = .TextBoxStartDate.Text.Trim
                        aEndDate = .TextBoxEndDate.Text.Trim
                        aPeriodicity = .ComboBoxPeriodicity.Text
                        aDataDirection = .ComboBoxDataDirection.Text
                        aDataLocation = .TextBoxDataLocation.Text.Trim
                        Dim ref As RefEditControl.Excel2010RefEdit = .RefEditDataBeginning
                        aRangeAddress = ref.RefEditValue
                        aDataSource = GetDataSourceKey()
                        aDataFields = .TextBoxDataFields.Text.Trim
                        aAutorunMacro = .TextBoxAutorunMacro.Text.Trim
                        cSheetExcelBulkQuotes.AddNewRecordToSheet(aTicker, aStartDate, aEndDate, aPeriodicity, aDataDirection, _
                                                                  aDataLocation, aRangeAddress, aDataSource, aDataFields, aAutorunMacro)
                        ref.RefEditValue = aRangeAddress
                    End If
                End If

                ' Reached only through one of the three branches above, since every failed check
                ' leaves through Exit Function with False.
                blResult = True
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, BulkQuotesXLManager.TextErrorProgram)
        End Try
        Return blResult
    End Function
    ''' <summary>
    ''' Splits DataSourceValues on the list separator and takes the entry at the position equal to
    ''' typeWebRequest. For example, a request type with value 2 yields the third entry. An index
    ''' outside the list is caught and returns Nothing.
    ''' </summary>
    Private Function GetDataSourceKey() As String
        Dim strDataField As String = Nothing
        Try
            Dim dataSources() As String
            dataSources = BulkQuotesXLManager.DataSourceValues.Split(BulkQuotesXLManager.myExcelListSeparator)
            strDataField = dataSources(typeWebRequest)
        Catch ex As Exception

        End Try
        Return strDataField
    End Function

#Region " Localization "

    ''' <summary>
    ''' Relabels the form from MlRuntime message numbers whenever the language changes. It also
    ''' overwrites the first three autocomplete entries of the periodicity box, so that source must
    ''' already hold at least three items.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()


        Me.btnSymbolLookup.Text = MlRuntime.MlRuntime.GetMsg(24) 'Symbol lookup
        Me.ButtonInsert.Text = MlRuntime.MlRuntime.GetMsg(43) 'Button insert
        Me.ButtonInsertAndNew.Text = MlRuntime.MlRuntime.GetMsg(44) 'Button insert and new
        Me.ComboBoxPeriodicity.AutoCompleteCustomSource(0) = MlRuntime.MlRuntime.GetMsg(36) 'Daily
        Me.ComboBoxPeriodicity.AutoCompleteCustomSource(1) = MlRuntime.MlRuntime.GetMsg(37) 'Weekly
        Me.ComboBoxPeriodicity.AutoCompleteCustomSource(2) = MlRuntime.MlRuntime.GetMsg(38) 'Monthly
        Me.GroupBox1.Text = MlRuntime.MlRuntime.GetMsg(27) 'Groupbox 1
        Me.LabelAutorunMacro.Text = MlRuntime.MlRuntime.GetMsg(30) 'AutoRunMacro
        Me.LabelDataBeginning.Text = MlRuntime.MlRuntime.GetMsg(29) 'Data beginning
        Me.LabelDataDirection.Text = MlRuntime.MlRuntime.GetMsg(35) 'Data direction
        Me.LabelDataFields.Text = MlRuntime.MlRuntime.GetMsg(31) 'Data field 
        Me.LabelDataLocation.Text = MlRuntime.MlRuntime.GetMsg(32) 'Data location
        Me.LabelEndDate.Text = MlRuntime.MlRuntime.GetMsg(40) 'End date
        Me.LabelPeriodicity.Text = MlRuntime.MlRuntime.GetMsg(39) 'Periodicity
        Me.LabelSourceOfData.Text = MlRuntime.MlRuntime.GetMsg(26) 'Source of data
        Me.LabelStartDate.Text = MlRuntime.MlRuntime.GetMsg(41) 'Start date
        Me.LabelTicker.Text = MlRuntime.MlRuntime.GetMsg(42) 'Ticker
    End Sub

    ''' <summary>
    ''' Removes the shared language handler added in the constructor, so a disposed form is no
    ''' longer called or kept alive by that event.
    ''' </summary>
    Private Sub ManagerForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

#End Region

   
End Class
