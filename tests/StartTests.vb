
''' <summary>The start: the host loads the add-in as VSTO does.</summary>
Public Class StartTests
    ''' <summary>
    ''' The add-in's folder, taken from its assembly location; the test places a culture subfolder
    ''' with a message file there.
    ''' </summary>
    Private Shared ReadOnly AddInFolder As String = Path.GetDirectoryName(GetType(BulkQuotesXLPackage2010.ThisAddIn).Assembly.Location)

    Private Shared Sub SetRibbonSetting(name As String, value As Object)
        ' The add-in's own settings type is reached by reflection, and its shared Default instance
        ' is the object that gets written.
        Dim settingsType = GetType(BulkQuotesXLPackage2010.ThisAddIn).Assembly.GetType("BulkQuotesXLPackage2010.MySettings")
        Dim settings = settingsType.GetProperty("Default").GetValue(Nothing)
        settingsType.GetProperty(name).SetValue(settings, value)
    End Sub

    <Fact>
    Public Sub StartupHandsTheHostApplicationToTheLibraryAndLoadRestoresTheSavedLanguage()
        Dim culture = Path.Combine(AddInFolder, "de")
        Directory.CreateDirectory(culture)
        ' The file maps key 24 only, so key 43 below must fall back to the default text passed in.
        File.WriteAllText(Path.Combine(culture, "MlRuntime.txt"), "24=Symbolsuche" & vbLf)
        Dim savedCulture = Thread.CurrentThread.CurrentUICulture
        Try
            SetRibbonSetting("Language", New CultureInfo("de"))
            SetRibbonSetting("LanguageIndex", 0)
            Directory.SetCurrentDirectory("/")
            Dim app As New Excel.Application()
            app.Workbooks.Add()

            ' Loading must hand the host application over, switch the thread's UI culture to the
            ' saved language and return the ribbon.
            Dim ribbon = Host.HostProgram.LoadAddIn(app)

            Assert.Same(app, MyExcelProperties.MyExcel)
            Assert.Equal("de", Thread.CurrentThread.CurrentUICulture.Name)
            Assert.Equal("Symbolsuche", MlRuntime.MlRuntime.GetMsg(24, "Symbol lookup"))
            Assert.Equal("Symbol lookup", MlRuntime.MlRuntime.GetMsg(43, "Symbol lookup"))
            Dim language = CType(ribbon.Tabs(0).Groups(0).Items.OfType(Of Microsoft.Office.Tools.Ribbon.RibbonDropDown)().Single(), Microsoft.Office.Tools.Ribbon.RibbonDropDown)
            Assert.False(language.Visible)
            ' The language drop-down stays hidden, yet its first item is labelled with the saved
            ' language.
            Assert.Equal("German", language.Items(0).Label)
        Finally
            ' Removes the culture folder and restores the original language, so later tests see
            ' the default texts.
            Directory.Delete(culture, True)
            MlRuntime.MlRuntime.ChangeLanguage(savedCulture)
        End Try
    End Sub
End Class
