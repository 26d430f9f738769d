' Ribbon handlers for the BulkQuotesXL Excel add-in. When the ribbon loads, it fills the language
' combo box from culture-named folders beside the add-in assembly and applies the saved interface
' language. Most action buttons go through one lazily created BulkQuotesXLManager, and each sets
' the product group name and number on it before calling it. The template buttons open a workbook
' stored next to the assembly through MyExcel, and help opens a .chm file from the same folder.
' The language choice is kept in My.Settings, which also gives the manager its language the first
' time it is built.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.IO
Imports System.Windows.Forms
Imports AboutLibrary
Imports BulkQuotesXLLibrary

Partial Public Class BulkQuotesXLPackageRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Ranks how closely a culture folder matches the saved language. LoadLanguages compares these
    ''' values with &gt;, so the declaration order None &lt; Language &lt; Neutral &lt; Region
    ''' decides which match wins.
    ''' </summary>
    Enum EnumCultureMatch
        None
        Language
        Neutral
        Region
    End Enum

    ''' <summary>
    ''' Product group number and name, assigned to the manager before every manager action below.
    ''' TitleProduct is the caption of the message boxes.
    ''' </summary>
    Private Const GroupProduct As Long = 72
    Private Const GroupNameProduct = "BulkQuotesXLPro"
    Private Const TitleProduct = "BulkQuotesXL Pro"

    ''' <summary>
    ''' Created on first access through BulkQuotesXlManager and kept for the ribbon's lifetime.
    ''' </summary>
    Private _dManager As BulkQuotesXLManager
    Private _selectedLanguageIndex As Integer
    ''' <summary>
    ''' Prefix of the message shown when a template workbook cannot be opened.
    ''' </summary>
    Const FileNotFound As String = "File not found : "


    ''' <summary>
    ''' The combo is filled and the saved language applied before any button can be used.
    ''' </summary>
    Private Sub BulkQuotesXLPackageRibbon_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
        Call LoadLanguages()
    End Sub

    Public ReadOnly Property BulkQuotesXlManager() As BulkQuotesXLManager
        Get
            ' Built once, with the language setting as it is at that moment. A later pick in
            ' cboxLanguage updates My.Settings but does not rebuild this instance.
            If _dManager Is Nothing Then
                _dManager = New BulkQuotesXLManager(My.Settings.Language)
            End If
            Return _dManager
        End Get
    End Property

    Private Sub Registration_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Registration.Click
        ' Every manager button repeats this pattern: the group name and number are assigned first,
        ' so they are in place when the manager action runs.
        With BulkQuotesXlManager
            BulkQuotesXLManager.GroupNameProduct = GroupNameProduct
            BulkQuotesXLManager.GroupProduct = GroupProduct
            Call .RunRegistration()
        End With
    End Sub

    Private Sub btnAbout_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnAbout.Click
        ' Shows the About dialog modally, passing it this application's assembly info.
        With New AboutForm
            .AssemblyInfoProgect = My.Application.Info
            .ShowDialog()
        End With
    End Sub

    Private Sub btnSettingsBulkQuotes_Click(sender As Object, _
         e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) _
            Handles btnSettingsBulkQuotes.Click

        With BulkQuotesXlManager
            BulkQuotesXLManager.GroupNameProduct = GroupNameProduct
            BulkQuotesXLManager.GroupProduct = GroupProduct
            Call .RunSettings()
        End With
    End Sub

    Private Sub btnBulkQuotesXL_Click(sender As Object, _
       e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) _
     Handles btnBulkQuotesXL.Click

        With BulkQuotesXlManager
            BulkQuotesXLManager.GroupNameProduct = GroupNameProduct
            BulkQuotesXLManager.GroupProduct = GroupProduct
            Call .NewBulkQuotesProject()
        End With
    End Sub


    Private Sub ButtonBulkQuotesManager_Click(sender As Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) _
      Handles ButtonBulkQuotesManager.Click

        With BulkQuotesXlManager
            BulkQuotesXLManager.GroupNameProduct = GroupNameProduct
            BulkQuotesXLManager.GroupProduct = GroupProduct
            Call .BulkQuotesManager()
        End With
    End Sub


    Private Sub btnBulkDownloadData_Click(sender As Object, _
        e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) _
       Handles btnBulkDownloadData.Click

        With BulkQuotesXlManager
            BulkQuotesXLManager.GroupNameProduct = GroupNameProduct
            BulkQuotesXLManager.GroupProduct = GroupProduct
            Call .BulkQuotesDownloadData()
        End With
    End Sub


    Private Sub btnSelectiveDownload_Click(sender As Object, _
      e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) _
     Handles btnSelectiveDownload.Click

        With BulkQuotesXlManager
            BulkQuotesXLManager.GroupNameProduct = GroupNameProduct
            BulkQuotesXLManager.GroupProduct = GroupProduct
            Call .BulkQuotesSelectiveDownloadData()
        End With
    End Sub


    Private Sub cboxLanguage_SelectionChanged(sender As Object, _
e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles cboxLanguage.SelectionChanged

        ' Applies the chosen culture at once, using the CultureInfo that LoadLanguages stored in
        ' the item's Tag. It then saves both the position and the culture so the next load
        ' restores them, and hides the combo again after the pick.
        Call LanguageManager.ChangeInterfaceLanguage(cboxLanguage.SelectedItem.Tag)
        My.Settings.LanguageIndex = cboxLanguage.SelectedItemIndex
        My.Settings.Language = cboxLanguage.SelectedItem.Tag
        My.Settings.Save()
        cboxLanguage.Visible = False
    End Sub

    Private Sub LoadLanguages()

        ' New on an enum gives its zero value, None, so any language match outranks the starting
        ' level.
        Dim matchlevel As New EnumCultureMatch
        Dim enumMatch = EnumCultureMatch.None
        ' CodeBase is a file URI. After GetDirectoryName the path starts with the six characters
        ' "file:\", which Remove(0, 6) strips to leave the plain add-in folder.
        Dim packaPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().CodeBase).Remove(0, 6)

        Dim result As New List(Of String)
        Dim currentCulture = My.Settings.Language


        ' Short folder names such as two-letter language codes are added before region-style names
        ' like xx-YY, so neutral entries come first in the combo.
        result.AddRange(Directory.GetDirectories(packaPath, "??"))
        result.AddRange(Directory.GetDirectories(packaPath, "??-??*"))

        Dim j As Integer = 0
        Dim i = 0
        For Each l In result
            Try
                Dim dirName = Path.GetFileName(l)
                ' A folder name that is not a culture makes CultureInfo throw. The catch shows the
                ' message and skips the folder without advancing i, so the next valid culture
                ' fills the same combo slot.
                Dim c = New CultureInfo(dirName)
                ' Items are written by position into entries that already exist in the combo. The
                ' combo must therefore hold at least as many items as there are valid culture
                ' folders; an extra folder ends up in the catch below.
                cboxLanguage.Items.Item(i).Label = c.EnglishName
                cboxLanguage.Items.Item(i).Tag = c
                If currentCulture.Equals(c) Then
                    enumMatch = EnumCultureMatch.Region
                ElseIf c.TwoLetterISOLanguageName = currentCulture.TwoLetterISOLanguageName Then
                    If c.IsNeutralCulture Then
                        enumMatch = EnumCultureMatch.Neutral
                    Else
                        enumMatch = EnumCultureMatch.Language
                    End If
                    If enumMatch > matchlevel Then
                        matchlevel = enumMatch
                        _selectedLanguageIndex = j
                    End If
                    j += 1
                End If
                i += 1
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, TitleProduct)
            End Try
        Next

        ' The saved LanguageIndex, not the match computed above, picks the item. The index is
        ' positional, so it names the same language only while the same folders are found in the
        ' same order.
        cboxLanguage.SelectedItemIndex = My.Settings.LanguageIndex
        Call LanguageManager.ChangeInterfaceLanguage(cboxLanguage.SelectedItem.Tag)
        cboxLanguage.Visible = False
    End Sub

    Private Sub btnLanguage_Click(sender As Object, _
e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) _
         Handles btnLanguage.Click
        ' Shows or hides the language combo; choosing a language hides it again.
        cboxLanguage.Visible = (Not cboxLanguage.Visible)
    End Sub


    Private Sub ButtonColumnByColumn_Click(sender As Object, _
      e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonColumnByColumn.Click
        Dim fileTemplate As String
        ' Each template button builds the path of its workbook beside the add-in assembly. Mid
        ' from position 7 drops the "file:\" prefix that GetDirectoryName leaves on the CodeBase
        ' URI.
        fileTemplate = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName.CodeBase) & _
            "\TemplatesColumnByColumn.xlsm"

        fileTemplate = Mid(fileTemplate, 7)
        Try
            ' Any exception from opening is reported with the not-found prefix and the path,
            ' whatever its cause.
            MyExcel.Workbooks.Open(fileTemplate)
        Catch ex As Exception
            MsgBox(FileNotFound & fileTemplate, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub


    Private Sub ButtonRowByRow_Click(sender As Object, _
     e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonRowByRow.Click
        Dim fileTemplate As String
        ' Same path and error handling as ButtonColumnByColumn_Click, here for the row-by-row
        ' template.
        fileTemplate = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName.CodeBase) & _
           "\TemplatesRowByRow.xlsm"

        fileTemplate = Mid(fileTemplate, 7)
        Try
            MyExcel.Workbooks.Open(fileTemplate)
        Catch ex As Exception
            MsgBox(FileNotFound & fileTemplate, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub

    Private Sub ButtonSummary_Click(sender As Object, _
   e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonSummary.Click
        Dim fileTemplate As String
        ' Same pattern as the other template buttons, for the summary workbook.
        fileTemplate = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName.CodeBase) & _
           "\TemplatesSummary.xlsm"

        fileTemplate = Mid(fileTemplate, 7)
        Try
            MyExcel.Workbooks.Open(fileTemplate)
        Catch ex As Exception
            MsgBox(FileNotFound & fileTemplate, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub

    Private Sub ButtonMajorWorldIndexes_Click(sender As Object, _
  e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonMajorWorldIndexes.Click
        Dim fileTemplate As String
        ' Same pattern, for the major world indexes workbook.
        fileTemplate = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName.CodeBase) & _
           "\TemplatesMajorWorldIndexes.xlsm"

        fileTemplate = Mid(fileTemplate, 7)
        Try
            MyExcel.Workbooks.Open(fileTemplate)
        Catch ex As Exception
            MsgBox(FileNotFound & fileTemplate, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub

    Private Sub ButtonHistoricalFuturesData_Click(sender As Object, _
e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonHistoricalFuturesData.Click
        Dim fileTemplate As String
        ' Same pattern, for the futures data workbook.
        fileTemplate = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName.CodeBase) & _
           "\TemplatesFuturesData.xlsm"

        fileTemplate = Mid(fileTemplate, 7)
        Try
            MyExcel.Workbooks.Open(fileTemplate)
        Catch ex As Exception
            MsgBox(FileNotFound & fileTemplate, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub

    Private Sub ButtonExportData_Click(sender As Object, _
e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonExportData.Click
        Dim fileTemplate As String
        ' Same pattern, for the export data workbook.
        fileTemplate = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName.CodeBase) & _
           "\TemplatesExportData.xlsm"

        fileTemplate = Mid(fileTemplate, 7)
        Try
            MyExcel.Workbooks.Open(fileTemplate)
        Catch ex As Exception
            MsgBox(FileNotFound & fileTemplate, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub

    Private Sub ButtonCopyData_Click(sender As Object, _
e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonCopyData.Click
        Dim fileTemplate As String
        ' Same pattern, for the copy data workbook.
        fileTemplate = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName.CodeBase) & _
           "\TemplatesCopyData.xlsm"

        fileTemplate = Mid(fileTemplate, 7)
        Try
            MyExcel.Workbooks.Open(fileTemplate)
        Catch ex As Exception
            MsgBox(FileNotFound & fileTemplate, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub

    Private Sub ButtonDownload_Click(sender As Object, _
e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonDownload.Click
        Dim fileTemplate As String
        ' Same pattern, for the download workbook.
        fileTemplate = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName.CodeBase) & _
           "\TemplatesDownload.xlsm"

        fileTemplate = Mid(fileTemplate, 7)
        Try
            MyExcel.Workbooks.Open(fileTemplate)
        Catch ex As Exception
            MsgBox(FileNotFound & fileTemplate, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub

    Private Sub ButtonAllFunctionsTA_Click(sender As Object, _
    e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonAllFunctionsTA.Click
        Dim fileTemplate As String
        ' Same pattern, for the workbook of all TA functions.
        fileTemplate = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName.CodeBase) & _
           "\TemplatesAllFunctionsTA.xlsm"

        fileTemplate = Mid(fileTemplate, 7)
        Try
            MyExcel.Workbooks.Open(fileTemplate)
        Catch ex As Exception
            MsgBox(FileNotFound & fileTemplate, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object,
e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnHelp.Click
        Try
            Dim helpFilePath As String = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase),
                              "BulkQuotesXL.chm")

            ' Mid from 7 drops the "file:\" prefix, as the template buttons do. Under Mono only the
            ' overload without a HelpNavigator starts a viewer (the one in MONO_HELP_VIEWER), so
            ' the file opens at its default page.
            Help.ShowHelp(Nothing, Mid(helpFilePath, 7))

        Catch ex As Exception
            ' A failure while building the path or starting the help viewer shows the exception
            ' text.
            MsgBox(ex.Message, MsgBoxStyle.Critical, TitleProduct)
        End Try
    End Sub

    Private Sub btnNewVersion_Click(sender As Object, _
        e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnNewVersion.Click
        ' Same manager pattern as the other buttons. True is passed unchanged to RunAutoupdate.
        With BulkQuotesXlManager
            BulkQuotesXLManager.GroupNameProduct = GroupNameProduct
            BulkQuotesXLManager.GroupProduct = GroupProduct
            Call .RunAutoupdate(True)
        End With
    End Sub
End Class
