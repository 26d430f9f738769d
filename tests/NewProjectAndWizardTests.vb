
''' <summary>New Download Project and Run Wizard: the settings sheet and the wizard.</summary>
Public Class NewProjectAndWizardTests
    ''' <summary>Runs the test body and puts every library setting back as it was, saved ones too.</summary>
    Private Shared Sub WithSettingsKept(body As Action)
        ' Reads each setting property's current value into a dictionary keyed by setting name
        ' before the body can change any of them.
        Dim kept = Ui.Settings.Properties.Cast(Of System.Configuration.SettingsProperty)().ToDictionary(Function(p) p.Name, Function(p) Ui.Settings(p.Name))
        Try
            body()
        Finally
            ' This runs in Finally, so the values come back even when an assertion inside the body
            ' throws. Each captured value is written back under its own name.
            For Each pair In kept
                Ui.Settings(pair.Key) = pair.Value
            Next
            ' Save also writes the restored values to storage, so a body that saved its own
            ' changes leaves none of them behind for later tests.
            Ui.Settings.Save()
        End Try
    End Sub

    ''' <summary>A workbook whose settings sheet was built by New Download Project behind the licence check.</summary>
    Private Shared Function NewProject() As Excel.Worksheet
        ' A new workbook host comes first because the setup works on its active workbook, and the
        ' sheet lookup below reads that same workbook.
        Dim app = Ui.NewExcel()
        BulkQuotesXLManager.LoadAllConstantLanguage()
        ' The table styles are hidden style lists; None is the style that writes the whole sheet.
        Ui.Settings.TableStyleIndex = velranoEnums.IndexTableStil.IndexTableStillNone
        ' The private setup is called by reflection inside Ui.Run, which collects the messages
        ' shown. An empty result means a new workbook went through with no question and no error.
        Assert.Empty(Ui.Run(Sub() Ui.CallPrivate(New BulkQuotesXLManager(), "SetupBulkQuotesProject")))
        ' The sheet is looked up by the configured settings-sheet name, so a test that changes
        ' SettingSheetName before calling here gets the sheet with that name.
        Return app.ActiveWorkbook.Worksheets(Ui.Settings.SettingSheetName)
    End Function

    ''' <summary>
    ''' Checks the captions, the first-row defaults, the list validations and the ticker name after
    ''' setup, then the question asked when setup runs again on a sheet that already holds data.
    ''' </summary>
    <Fact>
    Public Sub NewDownloadProjectBuildsTheSettingsSheetAndAsksBeforeRebuildingIt()
        WithSettingsKept(
            Sub()
                Dim sheet = NewProject()
                ' The validation lists are joined with the current culture's list separator, so
                ' the expected strings are built with that same separator instead of a fixed
                ' comma.
                Dim sep = CultureInfo.CurrentCulture.TextInfo.ListSeparator

                ' Row 1 holds eleven captions, read as strings from columns 1 through 11.
                Assert.Equal({"Settings", "Addresses", "Fields", "Start date", "End date", "End", "Hour", "12-hour format", "Date format", "Symbol", "Suffix"},
                             Enumerable.Range(1, 11).Select(Function(c) CStr(sheet.Cells(1, c).Value)))
                Assert.Equal("Created", sheet.Range("A2").Value)
                ' The default start date is sixty days before today and the end date is today,
                ' both in short date form.
                Assert.Equal(Date.Today.AddDays(-60).ToShortDateString(), sheet.Range("B2").Value)
                Assert.Equal(Date.Today.ToShortDateString(), sheet.Range("C2").Value)
                Assert.Equal("A1", sheet.Range("G2").Value)
                ' D2, E2 and H2 each carry a list validation whose allowed entries are exactly the
                ' codes given here, in this order.
                Assert.Equal(Join({"d", "w", "m"}, sep), sheet.Range("D2").Validation.Formula1)
                Assert.Equal(Join({"FTB", "FBT"}, sep), sheet.Range("E2").Validation.Formula1)
                Assert.Equal(Join({"YAHOOADJUSTICLOSEM", "YAHOO", "YAHOODIVIDENDS", "YAHOOOPTIONS", "PIFIN", "GOOGLE", "CBOEOPTIONS"}, sep), sheet.Range("H2").Validation.Formula1)
                ' The workbook name must point at A1 of the settings sheet; the wizard test
                ' further down stops when this name is missing.
                Assert.Equal("=BulkQuotesXL_Settings!$A$1", sheet.Application.ActiveWorkbook.Names.Item("BulkQuotes_RangeTicker").RefersTo)

                ' On an existing sheet the question comes first: No keeps it, Yes rebuilds it.
                sheet.Range("A3").Value = "IBM"
                ' The second argument is the answer given to the question. Single shows that
                ' exactly one message appeared, and with No the IBM entry survives.
                Dim asked = Ui.Run(Sub() Ui.CallPrivate(New BulkQuotesXLManager(), "SetupBulkQuotesProject"), DialogResult.No)
                Assert.Single(asked)
                Assert.Equal("IBM", sheet.Range("A3").Value)
                ' Yes rebuilds it while another sheet is the active one, too.
                sheet.Application.ActiveWorkbook.Worksheets("Sheet1").Activate()
                asked = Ui.Run(Sub() Ui.CallPrivate(New BulkQuotesXLManager(), "SetupBulkQuotesProject"), DialogResult.Yes)
                Assert.Single(asked)
                ' The rebuilt sheet has an empty row 3, so the ticker entered above is gone.
                Assert.Null(sheet.Range("A3").Value)
            End Sub)
    End Sub

    ''' <summary>
    ''' A sheet name containing a space has to be quoted in a workbook reference; this test checks
    ''' that the ticker name still resolves to that sheet.
    ''' </summary>
    <Fact>
    Public Sub ASettingsSheetNameWithASpaceGetsItsTickerRange()
        WithSettingsKept(
            Sub()
                ' The name is changed inside WithSettingsKept, so the stored name is put back
                ' after the test.
                Ui.Settings.SettingSheetName = "My Settings"
                Dim sheet = NewProject()

                ' The name is read through its shared constant and followed with RefersToRange to
                ' the sheet it lands on.
                Assert.Equal("My Settings", sheet.Application.ActiveWorkbook.Names.Item(BulkQuotesXLManager.BulkQuotes_RangeTicker).RefersToRange.Worksheet.Name)
            End Sub)
    End Sub

    ''' <summary>The autorun macro dialog adds nothing while no function is picked, and takes a new language.</summary>
    <Fact>
    Public Sub AutorunMacroDialogAddsOnlyAPickedFunctionAndFollowsTheLanguage()
        Ui.NewExcel()
        BulkQuotesXLManager.LoadAllConstantLanguage()
        Using dialog As New AutoRunMacroForm()
            dialog.Show()
            Application.DoEvents()
            ' With nothing selected, clicking the right-arrow button must leave the macro list
            ' empty.
            dialog.ListBoxFunctions.ClearSelected()
            dialog.ButtonRight.PerformClick()
            Assert.Empty(dialog.ListBoxMacroFunctions.Items)

            ' The description is cleared first, so the assertion below passes only if the language
            ' change filled it again.
            dialog.RichTextBoxDescription.Clear()
            MlRuntime.MlRuntime.ChangeLanguage(CultureInfo.CurrentUICulture)
            ' The expected text comes from the language manager itself, so the test holds in any
            ' current UI culture.
            Assert.Equal(MyML.Manager(5, "Q165"), dialog.RichTextBoxDescription.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Drives the whole wizard. The dialog callback answers each child form according to its type
    ''' and fills in the main form, then the rows written to the sheet are checked.
    ''' </summary>
    <Fact>
    Public Sub RunWizardBuildsTheSheetAndInsertsTheRowsChosenInItsDialogs()
        WithSettingsKept(
            Sub()
                Dim app = Ui.NewExcel()
                Ui.Settings.TableStyleIndex = velranoEnums.IndexTableStil.IndexTableStillNone
                ' The queue order matches the order in which the calendar dialogs open: the first
                ' date answers the start-date button and the second answers the end-date button.
                Dim picks As New Queue(Of Date)({#2024-01-05#, #2024-02-09#})
                ' OK is the default answer, and the callback receives each form that the wizard
                ' opens.
                Dim shown = Ui.Run(Sub() Call New BulkQuotesXLManager().BulkQuotesManager(), DialogResult.OK,
                    Sub(form)
                        ' Select Case True takes the first TypeOf test that holds, so each dialog
                        ' type gets its own handling.
                        Select Case True
                            Case TypeOf form Is CalendarForm
                                Dim calendar = DirectCast(form, CalendarForm)
                                calendar.MonthCalendarCurrent.SetDate(picks.Dequeue())
                                calendar.ButtonOk.PerformClick()
                            Case TypeOf form Is DataFieldsForm
                                Dim fields = DirectCast(form, DataFieldsForm)
                                ' The text box already holds Open,Close. Ticking Date and
                                ' unticking Close therefore makes row 3 expect Date,Open.
                                fields.CheckBoxDate.Checked = True
                                fields.CheckBoxClosePrice.Checked = False
                                fields.ButtonOK.PerformClick()
                            Case TypeOf form Is ManagerForm
                                ' The steps run after this timer tick, so the timer answers the dialogs they open.
                                form.BeginInvoke(New MethodInvoker(
                                    Sub()
                                        Dim wizard = DirectCast(form, ManagerForm)
                                        wizard.ComboBoxSourceOfData.SelectedIndex = velranoEnums.TypeManagerRequest.YahooHistNoAdjValues
                                        wizard.TextBoxTicker.Text = "IBM"
                                        wizard.TextBoxDataFields.Text = "Open,Close"
                                        wizard.ButtonStartDate.PerformClick()
                                        wizard.ButtonEndDate.PerformClick()
                                        wizard.ButtonDataFields.PerformClick()
                                        ' Insert-and-new writes row 3 and keeps the form open for
                                        ' a second entry. That entry picks no dates, so row 4
                                        ' keeps the sixty-day default.
                                        wizard.ButtonInsertAndNew.PerformClick()
                                        wizard.ComboBoxSourceOfData.SelectedIndex = velranoEnums.TypeManagerRequest.GoogleHist
                                        wizard.TextBoxTicker.Text = "GOOG"
                                        wizard.TextBoxDataLocation.Text = "Prices"
                                        ' Only the second entry sets a data location and a start
                                        ' cell, so row 3 keeps Top left and A1.
                                        wizard.RefEditDataBeginning.RefEditValue = "C5"
                                        ' The last insert writes row 4; row 5 must stay empty.
                                        wizard.ButtonInsert.PerformClick()
                                    End Sub))
                        End Select
                    End Sub)

                ' No message box appeared during the whole run.
                Assert.Empty(shown)
                Dim sheet = app.ActiveWorkbook.Worksheets(Ui.Settings.SettingSheetName)
                ' Reads columns 1 to 10 of a row as strings. An empty cell comes back as Nothing,
                ' which the last expected entry of each row relies on.
                Dim row = Function(r As Integer) Enumerable.Range(1, 10).Select(Function(c) CStr(sheet.Cells(r, c).Value)).ToArray()
                Assert.Equal({"IBM", #2024-01-05#.ToShortDateString(), #2024-02-09#.ToShortDateString(), "d", "FTB", "Top left", "A1", "YAHOO", "Date,Open", Nothing}, row(3))
                ' Row 4 never used the fields dialog or the fields text box, and its expected
                ' fields are a space-separated list.
                Assert.Equal({"GOOG", Date.Today.AddDays(-60).ToShortDateString(), Date.Today.ToShortDateString(), "d", "FTB", "Prices", "C5", "GOOGLE", "Date Open High Low Close Volume", Nothing}, row(4))
                Assert.Null(sheet.Range("A5").Value)
                ' Closing kept the wizard's choices for the next time.
                Assert.Equal(velranoEnums.TypeManagerRequest.GoogleHist, CType(Ui.Settings.ComboBoxSourceOfDataIndex, velranoEnums.TypeManagerRequest))
                Assert.Equal("C5", Ui.Settings.RefEditDataBeginning)
            End Sub)
    End Sub

    ''' <summary>
    ''' With the ticker name deleted after setup, the wizard must stop before any of its dialogs
    ''' opens.
    ''' </summary>
    <Fact>
    Public Sub RunWizardStopsOnASheetWithoutItsTickerRange()
        WithSettingsKept(
            Sub()
                Dim sheet = NewProject()
                sheet.Application.ActiveWorkbook.Names.Item("BulkQuotes_RangeTicker").Delete()
                Dim dialogs As New List(Of Form)

                Dim shown = Ui.Run(Sub() Call New BulkQuotesXLManager().BulkQuotesManager(), DialogResult.OK,
                                   Sub(form)
                                       ' Every dialog that does open is recorded and closed, so
                                       ' the test cannot hang; the list must still be empty at the
                                       ' end.
                                       dialogs.Add(form)
                                       form.Close()
                                   End Sub)

                ' The only message shown is the Nothing selected notice.
                Assert.Equal({"Nothing selected"}, shown)
                Assert.Empty(dialogs)
            End Sub)
    End Sub

    ''' <summary>
    ''' Each row carries one bad input and the message box text or field error it must cause. For
    ''' example, the fourth row's start date falls after its end date, so only the date-order
    ''' message appears.
    ''' </summary>
    <Theory>
    <InlineData("", "2024-01-01", "2024-02-01", "A1", "Top left", "Error: the ticker is empty", "")>
    <InlineData("IBM", "someday", "2024-02-01", "A1", "Top left", "The parameters are not valid", "")>
    <InlineData("IBM", "2024-01-01", "never", "A1", "Top left", "The parameters are not valid", "")>
    <InlineData("IBM", "2024-03-01", "2024-02-01", "A1", "Top left", "Error: the start date is after the end date", "")>
    <InlineData("IBM", "2024-01-01", "2024-02-01", "A0", "Top left", Nothing, "Error: not an address")>
    <InlineData("IBM", "2024-01-01", "2024-02-01", "A1", "1abc", "Error: wrong symbol in the name of Data location", "")>
    Public Sub InsertRefusesEachBadEntryWithItsOwnMessageAndAddsNothing(ticker As String, startDate As String, endDate As String, startCell As String, location As String, message As String, cellError As String)
        WithSettingsKept(
            Sub()
                Dim sheet = NewProject()
                Using wizard As New ManagerForm()
                    wizard.Show()
                    Application.DoEvents()
                    wizard.TextBoxTicker.Text = ticker
                    wizard.TextBoxStartDate.Text = startDate
                    wizard.TextBoxEndDate.Text = endDate
                    wizard.RefEditDataBeginning.RefEditValue = startCell
                    wizard.TextBoxDataLocation.Text = location
                    ' The flag starts as True, so the assertion proves that CheckEndSetting
                    ' returned False rather than never having run.
                    Dim added As Boolean = True
                    ' CheckEndSetting is the private insert check, called by reflection; its
                    ' Boolean result tells whether a row was added.
                    Dim shown = Ui.Run(Sub() added = CBool(Ui.CallPrivate(wizard, "CheckEndSetting")))

                    Assert.False(added)
                    ' A bad start cell shows no message box, only an error on the cell field, so a
                    ' Nothing message maps to an empty expected list.
                    Assert.Equal(If(message Is Nothing, {}, {message}), shown)
                    Assert.Equal(cellError, wizard.ErrorProvider.GetError(wizard.RefEditDataBeginning))
                    ' Row 3 stays empty in every case because nothing was inserted.
                    Assert.Null(sheet.Range("A3").Value)
                End Using
            End Sub)
    End Sub
End Class
