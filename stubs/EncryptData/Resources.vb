' Stands in for the resource strings of the maker's licence library (EncryptData.My.Resources),
' which SettingsForm imports for its captions: each is the plain English text its name, or the control it captions, says.

Namespace EncryptData.My.Resources

    ''' <summary>
    ''' Each property here returns fixed English text, whatever the interface culture. A
    ''' My.Resources module generated by Visual Studio instead reads each string through a
    ''' ResourceManager for the current culture.
    ''' </summary>
    Public Module Resources

        Public ReadOnly Property btnRestoreDefaultSettingsString As String = "Restore default settings"
        Public ReadOnly Property BulkQuotesString As String = "BulkQuotes"
        Public ReadOnly Property ButtonCancelString As String = "Cancel"
        Public ReadOnly Property ButtonColorDialogString As String = "Color"
        Public ReadOnly Property ButtonSaveString As String = "Save"
        Public ReadOnly Property CheckBoxAddTrendlineString As String = "Add trendline"
        Public ReadOnly Property CheckBoxNullString As String = "Null"
        Public ReadOnly Property CheckBoxNumberFormatingString As String = "Number formatting"
        Public ReadOnly Property CheckBoxShowVolumeString As String = "Show volume"
        Public ReadOnly Property CheckBoxTableStyleString As String = "Table style"
        Public ReadOnly Property ComboBoxViewOptionsString1 As String = "Classic"
        Public ReadOnly Property ComboBoxViewOptionsString2 As String = "Standard"
        ' A pair of double quotes, the placeholder a message marks its field name with.
        Public ReadOnly Property DQuotesString As String = """"""
        Public ReadOnly Property GroupBoxTrendRegressionString As String = "Trend regression"
        Public ReadOnly Property LabelAdjCloseString As String = "Adj. close"
        Public ReadOnly Property LabelChartSizeString As String = "Chart size"
        Public ReadOnly Property LabelChartStyleString As String = "Chart style"
        Public ReadOnly Property LabelCloseString As String = "Close"
        Public ReadOnly Property LabelDateString As String = "Date"
        Public ReadOnly Property LabelDecimalPlacesString As String = "Decimal places"
        Public ReadOnly Property LabelDividendString As String = "Dividend"
        Public ReadOnly Property LabelForwardString As String = "Forward"
        Public ReadOnly Property LabelHighString As String = "High"
        Public ReadOnly Property LabelLowString As String = "Low"
        Public ReadOnly Property LabelOpenIntString As String = "Open int."
        Public ReadOnly Property LabelOpenString As String = "Open"
        Public ReadOnly Property LabelOrderString As String = "Order"
        Public ReadOnly Property LabelPeriodsString As String = "Periods"
        Public ReadOnly Property LabelPeriodString As String = "Period"
        Public ReadOnly Property LabelSettingSheetNameString As String = "Setting sheet name"
        Public ReadOnly Property LabelTypeChartString As String = "Type chart"
        Public ReadOnly Property LabelViewOptionsString As String = "View options"
        Public ReadOnly Property LabelVolumeString As String = "Volume"
        Public ReadOnly Property QuotesDataManagerString As String = "Quotes Data Manager"
        Public ReadOnly Property RestoreDefaultSettingsText As String = "Restore default settings?"
        Public ReadOnly Property TabPage2String As String = "Formatting"
        Public ReadOnly Property TabPage3String As String = "Headers"
        Public ReadOnly Property TabPage4String As String = "Chart"
        Public ReadOnly Property TextBoxAdjCloseString As String = "Adj. close"
        Public ReadOnly Property TextBoxCloseString As String = "Close"
        Public ReadOnly Property TextBoxDateString As String = "Date"
        Public ReadOnly Property TextBoxDividendtring As String = "Dividend"
        Public ReadOnly Property TextBoxHighString As String = "High"
        Public ReadOnly Property TextBoxLowString As String = "Low"
        Public ReadOnly Property TextBoxOpenIntString As String = "Open int."
        Public ReadOnly Property TextBoxOpenString As String = "Open"
        Public ReadOnly Property TextBoxSettingSheetNameString As String = "Setting sheet name"
        Public ReadOnly Property TextBoxVolumeString As String = "Volume"
        Public ReadOnly Property WarningString As String = "Warning"

    End Module

End Namespace
