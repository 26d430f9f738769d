''' <summary>J1 and J2: the settings sheet and the wizard (issue 3).</summary>
Public Class SettingsSheetTests
    <Fact>
    Public Sub NewDownloadProjectBuildsTheSettingsSheetBehindTheLicenceCheck()
        Dim app = Ui.NewExcel()
        Dim manager As New BulkQuotesXLManager()
        BulkQuotesXLManager.LoadAllConstantLanguage()

        Dim shown = Ui.Run(Sub() Ui.CallPrivate(manager, "SetupBulkQuotesProject"))

        Dim sheet = app.ActiveWorkbook.Worksheets(Ui.Settings.SettingSheetName)
        Assert.Equal("Ticker", sheet.Range("A1").Value)
        Assert.Empty(shown)
    End Sub
End Class
