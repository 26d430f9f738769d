<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkQuotesXLPackageRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim RibbonDropDownItemImpl1 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl2 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.BulkQuotesXLPackage = Me.Factory.CreateRibbonGroup
        Me.btnBulkQuotesXL = Me.Factory.CreateRibbonButton
        Me.ButtonBulkQuotesManager = Me.Factory.CreateRibbonButton
        Me.btnBulkDownloadData = Me.Factory.CreateRibbonButton
        Me.btnSelectiveDownload = Me.Factory.CreateRibbonButton
        Me.MenuTools = Me.Factory.CreateRibbonMenu
        Me.btnSettingsBulkQuotes = Me.Factory.CreateRibbonButton
        Me.MenuTemplates = Me.Factory.CreateRibbonMenu
        Me.ButtonColumnByColumn = Me.Factory.CreateRibbonButton
        Me.ButtonRowByRow = Me.Factory.CreateRibbonButton
        Me.ButtonSummary = Me.Factory.CreateRibbonButton
        Me.ButtonMajorWorldIndexes = Me.Factory.CreateRibbonButton
        Me.ButtonExportData = Me.Factory.CreateRibbonButton
        Me.ButtonHistoricalFuturesData = Me.Factory.CreateRibbonButton
        Me.ButtonCopyData = Me.Factory.CreateRibbonButton
        Me.ButtonDownload = Me.Factory.CreateRibbonButton
        Me.ButtonAllFunctionsTA = Me.Factory.CreateRibbonButton
        Me.btnLanguage = Me.Factory.CreateRibbonButton
        Me.btnHelp = Me.Factory.CreateRibbonButton
        Me.Registration = Me.Factory.CreateRibbonButton
        Me.btnNewVersion = Me.Factory.CreateRibbonButton
        Me.btnAbout = Me.Factory.CreateRibbonButton
        Me.cboxLanguage = Me.Factory.CreateRibbonDropDown
        Me.Tab1.SuspendLayout()
        Me.BulkQuotesXLPackage.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Groups.Add(Me.BulkQuotesXLPackage)
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'BulkQuotesXLPackage
        '
        Me.BulkQuotesXLPackage.Items.Add(Me.btnBulkQuotesXL)
        Me.BulkQuotesXLPackage.Items.Add(Me.ButtonBulkQuotesManager)
        Me.BulkQuotesXLPackage.Items.Add(Me.btnBulkDownloadData)
        Me.BulkQuotesXLPackage.Items.Add(Me.btnSelectiveDownload)
        Me.BulkQuotesXLPackage.Items.Add(Me.MenuTools)
        Me.BulkQuotesXLPackage.Items.Add(Me.cboxLanguage)
        Me.BulkQuotesXLPackage.Label = "BulkQuotesXL Pro"
        Me.BulkQuotesXLPackage.Name = "BulkQuotesXLPackage"
        '
        'btnBulkQuotesXL
        '
        Me.btnBulkQuotesXL.Image = My.Resources.ico5298
        Me.btnBulkQuotesXL.Label = "New Download Project"
        Me.btnBulkQuotesXL.Name = "btnBulkQuotesXL"
        Me.btnBulkQuotesXL.ShowImage = True
        '
        'ButtonBulkQuotesManager
        '
        Me.ButtonBulkQuotesManager.Image = My.Resources.ico5123
        Me.ButtonBulkQuotesManager.Label = "Run Wizard"
        Me.ButtonBulkQuotesManager.Name = "ButtonBulkQuotesManager"
        Me.ButtonBulkQuotesManager.ShowImage = True
        '
        'btnBulkDownloadData
        '
        Me.btnBulkDownloadData.Image = My.Resources.ico5143
        Me.btnBulkDownloadData.Label = "Download Data"
        Me.btnBulkDownloadData.Name = "btnBulkDownloadData"
        Me.btnBulkDownloadData.ShowImage = True
        '
        'btnSelectiveDownload
        '
        Me.btnSelectiveDownload.Image = My.Resources._Select
        Me.btnSelectiveDownload.Label = "Selective Download"
        Me.btnSelectiveDownload.Name = "btnSelectiveDownload"
        Me.btnSelectiveDownload.ShowImage = True
        '
        'MenuTools
        '
        Me.MenuTools.Items.Add(Me.btnSettingsBulkQuotes)
        Me.MenuTools.Items.Add(Me.MenuTemplates)
        Me.MenuTools.Items.Add(Me.btnLanguage)
        Me.MenuTools.Items.Add(Me.btnHelp)
        Me.MenuTools.Items.Add(Me.Registration)
        Me.MenuTools.Items.Add(Me.btnNewVersion)
        Me.MenuTools.Items.Add(Me.btnAbout)
        Me.MenuTools.Label = "Tools"
        Me.MenuTools.Name = "MenuTools"
        '
        'btnSettingsBulkQuotes
        '
        Me.btnSettingsBulkQuotes.Image = My.Resources.ico7474
        Me.btnSettingsBulkQuotes.Label = "Settings"
        Me.btnSettingsBulkQuotes.Name = "btnSettingsBulkQuotes"
        Me.btnSettingsBulkQuotes.ShowImage = True
        '
        'MenuTemplates
        '
        Me.MenuTemplates.Image = My.Resources.Excel
        Me.MenuTemplates.Items.Add(Me.ButtonColumnByColumn)
        Me.MenuTemplates.Items.Add(Me.ButtonRowByRow)
        Me.MenuTemplates.Items.Add(Me.ButtonSummary)
        Me.MenuTemplates.Items.Add(Me.ButtonMajorWorldIndexes)
        Me.MenuTemplates.Items.Add(Me.ButtonExportData)
        Me.MenuTemplates.Items.Add(Me.ButtonHistoricalFuturesData)
        Me.MenuTemplates.Items.Add(Me.ButtonCopyData)
        Me.MenuTemplates.Items.Add(Me.ButtonDownload)
        Me.MenuTemplates.Items.Add(Me.ButtonAllFunctionsTA)
        Me.MenuTemplates.Label = "Templates"
        Me.MenuTemplates.Name = "MenuTemplates"
        Me.MenuTemplates.ShowImage = True
        '
        'ButtonColumnByColumn
        '
        Me.ButtonColumnByColumn.Image = My.Resources.Excel
        Me.ButtonColumnByColumn.Label = "Column-by-column"
        Me.ButtonColumnByColumn.Name = "ButtonColumnByColumn"
        Me.ButtonColumnByColumn.ShowImage = True
        '
        'ButtonRowByRow
        '
        Me.ButtonRowByRow.Image = My.Resources.Excel
        Me.ButtonRowByRow.Label = "Row-by-row"
        Me.ButtonRowByRow.Name = "ButtonRowByRow"
        Me.ButtonRowByRow.ShowImage = True
        '
        'ButtonSummary
        '
        Me.ButtonSummary.Image = My.Resources.Excel
        Me.ButtonSummary.Label = "Summary"
        Me.ButtonSummary.Name = "ButtonSummary"
        Me.ButtonSummary.ShowImage = True
        '
        'ButtonMajorWorldIndexes
        '
        Me.ButtonMajorWorldIndexes.Image = My.Resources.Excel
        Me.ButtonMajorWorldIndexes.Label = "Major world indexes"
        Me.ButtonMajorWorldIndexes.Name = "ButtonMajorWorldIndexes"
        Me.ButtonMajorWorldIndexes.ShowImage = True
        '
        'ButtonExportData
        '
        Me.ButtonExportData.Image = My.Resources.Excel
        Me.ButtonExportData.Label = "Export data"
        Me.ButtonExportData.Name = "ButtonExportData"
        Me.ButtonExportData.ShowImage = True
        '
        'ButtonHistoricalFuturesData
        '
        Me.ButtonHistoricalFuturesData.Image = My.Resources.Excel
        Me.ButtonHistoricalFuturesData.Label = "Historical futures data"
        Me.ButtonHistoricalFuturesData.Name = "ButtonHistoricalFuturesData"
        Me.ButtonHistoricalFuturesData.ShowImage = True
        '
        'ButtonCopyData
        '
        Me.ButtonCopyData.Image = My.Resources.Excel
        Me.ButtonCopyData.Label = "Copy data"
        Me.ButtonCopyData.Name = "ButtonCopyData"
        Me.ButtonCopyData.ShowImage = True
        '
        'ButtonDownload
        '
        Me.ButtonDownload.Image = My.Resources.Excel
        Me.ButtonDownload.Label = "Download"
        Me.ButtonDownload.Name = "ButtonDownload"
        Me.ButtonDownload.ShowImage = True
        '
        'ButtonAllFunctionsTA
        '
        Me.ButtonAllFunctionsTA.Image = My.Resources.Excel
        Me.ButtonAllFunctionsTA.Label = "All TA functions"
        Me.ButtonAllFunctionsTA.Name = "ButtonAllFunctionsTA"
        Me.ButtonAllFunctionsTA.ShowImage = True
        '
        'btnLanguage
        '
        Me.btnLanguage.Label = "Language"
        Me.btnLanguage.Name = "btnLanguage"
        Me.btnLanguage.ShowImage = True
        Me.btnLanguage.Visible = False
        '
        'btnHelp
        '
        Me.btnHelp.Image = My.Resources.help
        Me.btnHelp.Label = "Help"
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.ShowImage = True
        '
        'Registration
        '
        Me.Registration.Image = My.Resources.Reg
        Me.Registration.Label = "Registration"
        Me.Registration.Name = "Registration"
        Me.Registration.ShowImage = True
        '
        'btnNewVersion
        '
        Me.btnNewVersion.Image = My.Resources.ico4673
        Me.btnNewVersion.Label = "Check for new version"
        Me.btnNewVersion.Name = "btnNewVersion"
        Me.btnNewVersion.ShowImage = True
        '
        'btnAbout
        '
        Me.btnAbout.Image = My.Resources.ico859
        Me.btnAbout.Label = "About"
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.ShowImage = True
        '
        'cboxLanguage
        '
        RibbonDropDownItemImpl1.Label = "Item0"
        RibbonDropDownItemImpl2.Label = "Item1"
        Me.cboxLanguage.Items.Add(RibbonDropDownItemImpl1)
        Me.cboxLanguage.Items.Add(RibbonDropDownItemImpl2)
        Me.cboxLanguage.Label = "Language"
        Me.cboxLanguage.Name = "cboxLanguage"
        Me.cboxLanguage.Visible = False
        '
        'BulkQuotesXLPackageRibbon
        '
        Me.Name = "BulkQuotesXLPackageRibbon"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.Tab1)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.BulkQuotesXLPackage.ResumeLayout(False)
        Me.BulkQuotesXLPackage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents BulkQuotesXLPackage As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnBulkQuotesXL As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonBulkQuotesManager As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnBulkDownloadData As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSelectiveDownload As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents cboxLanguage As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents MenuTools As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Registration As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnAbout As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnLanguage As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSettingsBulkQuotes As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnHelp As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents MenuTemplates As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents ButtonColumnByColumn As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonRowByRow As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonSummary As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonMajorWorldIndexes As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonExportData As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonHistoricalFuturesData As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonCopyData As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonDownload As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonAllFunctionsTA As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnNewVersion As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
