''' <summary>The Tools menu: settings, templates, help, registration, the update check and About.</summary>
Public Class ToolsMenuTests
    Private Shared ReadOnly AddInFolder As String = Path.GetDirectoryName(GetType(BulkQuotesXLPackage2010.ThisAddIn).Assembly.Location)

    Private Shared Function LoadRibbon() As BulkQuotesXLPackage2010.BulkQuotesXLPackageRibbon
        ' Sets the root as the working directory, then loads the add-in into a new workbook host;
        ' the tests click buttons on the ribbon this returns.
        Directory.SetCurrentDirectory("/")
        Return Host.HostProgram.LoadAddIn(Ui.NewExcel())
    End Function

    ''' <summary>Runs the action with every library setting put back, on disk too, afterwards.</summary>
    Private Shared Sub KeepingSettings(action As Action)
        ' Captures each setting by name, then rewrites all of them in Finally and saves, so
        ' changes the action made and saved are undone.
        Dim saved = Ui.Settings.Properties.Cast(Of Configuration.SettingsProperty)().ToDictionary(Function(p) p.Name, Function(p) Ui.Settings(p.Name))
        Try
            action()
        Finally
            For Each pair In saved
                Ui.Settings(pair.Key) = pair.Value
            Next
            Ui.Settings.Save()
        End Try
    End Sub

    Private Shared Function OpenSettingsForm() As SettingsForm
        Dim form As New SettingsForm()
        form.Show()
        ' DoEvents lets the form's load handlers run before the test touches its controls.
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Saves a changed field, reloads from storage and reopens the form. Restore defaults, answered
    ''' Yes, then resets the field, and a second save stores the default.
    ''' </summary>
    <Fact>
    Public Sub SettingsSavesTheFieldsForTheNextOpeningAndRestoreDefaultsBringsThemBack()
        KeepingSettings(
            Sub()
                Dim form = OpenSettingsForm()
                form.TextBoxVolume.Text = "Vol"
                ' The private click handler is called with a null sender and empty arguments; a
                ' successful save closes and disposes the form.
                Ui.CallPrivate(form, "ButtonSave_Click", Nothing, EventArgs.Empty)
                Assert.True(form.IsDisposed)
                ' Reload drops the in-memory values, so the next form shows what was actually
                ' stored.
                Ui.Settings.Reload()

                form = OpenSettingsForm()
                Assert.Equal("Vol", form.TextBoxVolume.Text)
                ' The single prompt shown is the restore question, answered Yes.
                Dim shown = Ui.Run(Sub() Ui.CallPrivate(form, "BtnRestoreDefaultSettingsClick"), DialogResult.Yes)
                Assert.Equal({"Restore default settings?"}, shown)
                Assert.Equal("Volume", form.TextBoxVolume.Text)
                Ui.CallPrivate(form, "ButtonSave_Click", Nothing, EventArgs.Empty)
                Ui.Settings.Reload()
                form = OpenSettingsForm()
                Assert.Equal("Volume", form.TextBoxVolume.Text)
                form.Close()
            End Sub)
    End Sub

    ''' <summary>
    ''' Each row names a required text box, the caption that appears in its error text and the tab
    ''' index that must become selected.
    ''' </summary>
    <Theory>
    <InlineData("TextBoxSettingSheetName", "Setting sheet name", 0)>
    <InlineData("TextBoxDividend", "Dividend", 2)>
    Public Sub SettingsRefusesAnEmptyRequiredFieldAndShowsItsMessageOnItsTab(field As String, caption As String, tab As Integer)
        KeepingSettings(
            Sub()
                Ui.NewExcel()
                BulkQuotesXLManager.LoadAllConstantLanguage()
                Dim form = OpenSettingsForm()
                ' The box is found by property name through reflection, whether that property is
                ' public or not.
                Dim box = CType(GetType(SettingsForm).GetProperty(field, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(form), TextBox)
                box.Text = ""
                ' HeadersDividend is read before the save so the test can prove the refused save
                ' stored nothing.
                Dim before = Ui.Settings.HeadersDividend

                Ui.CallPrivate(form, "ButtonSave_Click", Nothing, EventArgs.Empty)

                ' A refused save leaves the form open.
                Assert.False(form.IsDisposed)
                Assert.Equal("An invalid value has been entered in one or more fields: " & caption, form.ErrorProvider.GetError(box))
                ' The form switches to the tab that holds the empty field.
                Assert.Equal(tab, form.TabControl1.SelectedIndex)
                Ui.Settings.Reload()
                Assert.Equal(before, Ui.Settings.HeadersDividend)
                form.Close()
            End Sub)
    End Sub

    ''' <summary>
    ''' One template file is moved aside: the other template opens with no message, and the missing
    ''' one is reported along with its path.
    ''' </summary>
    <Fact>
    Public Sub TemplateButtonsOpenTheirWorkbookAndAMissingOneIsReported()
        Dim ribbon = LoadRibbon()
        Dim template = Path.Combine(AddInFolder, "TemplatesRowByRow.xlsm")
        File.Move(template, template & ".away")
        Try
            Dim shown = Ui.Run(Sub() ribbon.ButtonColumnByColumn.PerformClick())
            Assert.Empty(shown)
            Assert.Equal("TemplatesColumnByColumn.xlsm", MyExcelProperties.MyExcel.ActiveWorkbook.Name)

            shown = Ui.Run(Sub() ribbon.ButtonRowByRow.PerformClick())
            ' The expected path is the add-in folder without its first character, followed by a
            ' backslash and the file name.
            Assert.Equal({"File not found : " & AddInFolder.Substring(1) & "\TemplatesRowByRow.xlsm"}, shown)
        Finally
            ' The template is moved back in Finally so other tests find it.
            File.Move(template & ".away", template)
        End Try
    End Sub

    <Fact>
    Public Sub HelpStartsTheViewerNamedInMonoHelpViewerOnTheHelpFileOrSaysItCannot()
        Dim ribbon = LoadRibbon()
        ' A unique temporary folder keeps repeated runs apart.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "help-" & Guid.NewGuid().ToString("N"))).FullName
        Dim viewer = Path.Combine(folder, "viewer")
        Dim argument = Path.Combine(folder, "argument")
        ' The script writes its first argument to a .part file and then renames it, so the
        ' argument file appears only once it is complete.
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > " & argument & ".part && mv " & argument & ".part " & argument & vbLf)
        ' The script must be executable for the help click to start it.
        Diagnostics.Process.Start("chmod", "+x " & viewer).WaitForExit()
        Try
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
            Assert.Empty(Ui.Run(Sub() ribbon.btnHelp.PerformClick()))
            ' The viewer runs in its own process, so the test polls up to 100 times at 50 ms,
            ' about five seconds, for the argument file.
            For i = 1 To 100
                If File.Exists(argument) Then Exit For
                Thread.Sleep(50)
            Next
            ' Path.Combine with the root turns a relative argument into an absolute path and
            ' leaves an absolute one unchanged.
            Dim helpFile = Path.Combine("/", File.ReadAllText(argument))
            Assert.Equal(Path.Combine(AddInFolder, "BulkQuotesXL.chm"), helpFile)
            Assert.True(File.Exists(helpFile))

            ' A viewer path that does not exist makes the click report that the viewer could not
            ' load.
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Path.Combine(folder, "missing-viewer"))
            Dim shown = Ui.Run(Sub() ribbon.btnHelp.PerformClick())
            Assert.StartsWith("The help viewer could not load.", Assert.Single(shown))
        Finally
            ' Cleared so later help clicks do not start the temporary script.
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub RegistrationAsksForEveryFieldAndRefusesTheKey()
        Dim ribbon = LoadRibbon()
        Dim shown = Ui.Run(Sub() ribbon.Registration.PerformClick(), onDialog:=
            Sub(form)
                ' Clicked from the dialog's own loop, where the messages it opens are answered.
                form.BeginInvoke(
                    Sub()
                        ' The text boxes are taken in control order: the first two get a name and
                        ' an address, and the third is the key.
                        Dim fields = form.Controls(0).Controls.OfType(Of TextBox)().ToList()
                        Dim register = form.Controls(0).Controls.OfType(Of Button)().Single(Function(b) b.Text = "Register")
                        fields(0).Text = "Ann User"
                        fields(1).Text = "ann@example.org"
                        ' The first Register runs with the key empty and gives the Key message;
                        ' the second, with a key filled in, gives the registration error.
                        register.PerformClick()
                        fields(2).Text = "ABCD-1234-EFGH"
                        register.PerformClick()
                        form.Close()
                    End Sub)
            End Sub)
        Assert.Equal({"An invalid value has been entered in one or more fields: Key", BulkQuotesXLManager.TextRegistrationError}, shown)
        ' Without this check, the expected list could also pass when the error text is empty.
        Assert.False(String.IsNullOrEmpty(BulkQuotesXLManager.TextRegistrationError))
    End Sub

    <Fact>
    Public Sub CheckForNewVersionNamesANewerVersionOrSaysTheAddInIsUpToDate()
        Dim ribbon = LoadRibbon()
        Dim versionFile = Path.GetTempFileName()
        Try
            Environment.SetEnvironmentVariable("ABOUTLIB_VERSION_URL", versionFile)
            File.WriteAllText(versionFile, "1.2.0.0")
            Dim shown = Ui.Run(Sub() ribbon.btnNewVersion.PerformClick())
            Assert.Equal({"A new version of BulkQuotesXLPro is available: 1.2.0.0" & vbCrLf & "Download it from http://www.selvivan.com/Files/Downloads.asp"}, shown)

            File.WriteAllText(versionFile, "1.0.0.0")
            shown = Ui.Run(Sub() ribbon.btnNewVersion.PerformClick())
            Assert.Equal({"BulkQuotesXLPro is up to date (version 1.0.0.0)."}, shown)
        Finally
            Environment.SetEnvironmentVariable("ABOUTLIB_VERSION_URL", Nothing)
            File.Delete(versionFile)
        End Try
    End Sub

    ''' <summary>
    ''' RunAutoupdate(False) is the silent check: a newer version is reported only while
    ''' CheckBoxAutomatically is on, and an equal version or an unreadable source stays quiet. Only
    ''' RunAutoupdate(True) reports a failure.
    ''' </summary>
    <Fact>
    Public Sub TheSilentCheckSpeaksOnlyOfANewerVersionWhenTheSettingIsOnAndAFailureOnlyWhenAsked()
        Dim manager As New BulkQuotesXLManager()
        ' The product name is set so that the failure message names it.
        BulkQuotesXLManager.GroupNameProduct = "BulkQuotesXLPro"
        Dim versionFile = Path.GetTempFileName()
        KeepingSettings(
            Sub()
                Try
                    Environment.SetEnvironmentVariable("ABOUTLIB_VERSION_URL", versionFile)
                    File.WriteAllText(versionFile, "1.2.0.0")
                    Ui.Settings.CheckBoxAutomatically = True
                    Assert.Single(Ui.Run(Sub() manager.RunAutoupdate(False)))
                    ' The setting keeps its value after the check.
                    Assert.True(Ui.Settings.CheckBoxAutomatically)
                    Ui.Settings.CheckBoxAutomatically = False
                    Assert.Empty(Ui.Run(Sub() manager.RunAutoupdate(False)))
                    Assert.False(Ui.Settings.CheckBoxAutomatically)

                    Ui.Settings.CheckBoxAutomatically = True
                    File.WriteAllText(versionFile, "1.0.0.0")
                    Assert.Empty(Ui.Run(Sub() manager.RunAutoupdate(False)))

                    ' Deleting the file makes the version read fail.
                    File.Delete(versionFile)
                    Assert.Empty(Ui.Run(Sub() manager.RunAutoupdate(False)))
                    Assert.StartsWith("Could not check for a new version of BulkQuotesXLPro", Assert.Single(Ui.Run(Sub() manager.RunAutoupdate(True))))
                Finally
                    Environment.SetEnvironmentVariable("ABOUTLIB_VERSION_URL", Nothing)
                    File.Delete(versionFile)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheAddInsTitleVersionCopyrightAndDescription()
        Dim ribbon = LoadRibbon()
        Dim labels As New List(Of String)
        Ui.Run(Sub() ribbon.btnAbout.PerformClick(), onDialog:=
            Sub(form)
                labels.AddRange(form.Controls(0).Controls.OfType(Of Label)().Select(Function(l) l.Text))
                form.Close()
            End Sub)
        Dim addIn = GetType(BulkQuotesXLPackage2010.ThisAddIn).Assembly
        Assert.Equal({"BulkQuotesXL Pro", "Version 1.0.0.0",
                      addIn.GetCustomAttribute(Of AssemblyCopyrightAttribute)().Copyright,
                      addIn.GetCustomAttribute(Of AssemblyDescriptionAttribute)().Description}, labels)
    End Sub
End Class
