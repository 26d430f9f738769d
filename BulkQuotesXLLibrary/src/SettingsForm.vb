' Edits the add-in's persisted user settings: column header texts, number formatting, view option,
' settings sheet name, table style, chart type, style and size, trendline regression options and a
' color. When the form is shown, LoadSettings copies My.Settings into the controls. The
' CheckedChanged handlers then enable or disable the dependent controls, and they also fire while
' loading. Save validates that the sheet name and every header box are non-empty, writes all
' control values back and persists them, while Cancel closes without writing anything. Restore
' defaults resets My.Settings and reloads the controls.
#Region "Import"
Imports System.ComponentModel
Imports EncryptData.My.Resources

#End Region


Public Class SettingsForm

  Private Sub SettingsForm_Disposed(sender As System.Object, e As System.EventArgs) Handles Me.Disposed

  End Sub

  Private Sub SettingsForm_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown

    With My.Settings
      ' Size and Location come from the settings that Save writes, so the window reopens with the
      ' bounds it had at its last save.
      Size = .SettingsForm
      Location = .SettingsPosition

      ' LoadSettings runs after the form is visible. Setting control values raises their
      ' CheckedChanged handlers, which align the enabled state of dependent controls with the
      ' stored values.
      LoadSettings()
    End With

  End Sub

  Private Sub SettingsForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

  End Sub


  Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
    ' Nothing here writes settings, so closing the window by any route other than the Save button
    ' discards edits just as Cancel does.
    MyBase.OnClosing(e)


  End Sub

  Protected Overridable Sub ml_UpdateControls()
    ' Each caption comes from ml_string with a numeric id and a resource string from
    ' EncryptData.My.Resources. The header text boxes also get texts here, so if this runs after
    ' LoadSettings they show these strings instead of the stored headers.
    Text = ml_string(59, QuotesDataManagerString)
    btnRestoreDefaultSettings.Text = ml_string(111, btnRestoreDefaultSettingsString)
    ButtonCancel.Text = ml_string(20, ButtonCancelString)
    ButtonColorDialog.Text = ml_string(68, ButtonColorDialogString)
    ButtonSave.Text = ml_string(6, ButtonSaveString)
    CheckBoxAddTrendline.Text = ml_string(102, CheckBoxAddTrendlineString)
    CheckBoxNull.Text = ml_string(71, CheckBoxNullString)
    CheckBoxNumberFormating.Text = ml_string(70, CheckBoxNumberFormatingString)
    CheckBoxShowVolume.Text = ml_string(103, CheckBoxShowVolumeString)
    CheckBoxTableStyle.Text = ml_string(65, CheckBoxTableStyleString)
    ' Indexes 0 and 1 are overwritten, not added, so both AutoCompleteCustomSource and Items must
    ' already hold at least two entries or the indexer throws.
    ComboBoxViewOptions.AutoCompleteCustomSource(0) = ml_string(62, ComboBoxViewOptionsString1)
    ComboBoxViewOptions.AutoCompleteCustomSource(1) = ml_string(63, ComboBoxViewOptionsString2)
    ComboBoxViewOptions.Items(0) = ml_string(62, ComboBoxViewOptionsString1)
    ComboBoxViewOptions.Items(1) = ml_string(63, ComboBoxViewOptionsString2)
    GroupBoxTrendRegression.Text = ml_string(93, GroupBoxTrendRegressionString)
    LabelAdjClose.Text = ml_string(74, LabelAdjCloseString)
    LabelChartSize.Text = ml_string(90, LabelChartSizeString)
    LabelChartStyle.Text = ml_string(89, LabelChartStyleString)
    LabelClose.Text = ml_string(78, LabelCloseString)
    LabelDate.Text = ml_string(76, LabelDateString)
    LabelDividend.Text = ml_string(73, LabelDividendString)
    LabelForward.Text = ml_string(91, LabelForwardString)
    LabelHigh.Text = ml_string(80, LabelHighString)
    LabelLow.Text = ml_string(79, LabelLowString)
    LabelOpen.Text = ml_string(81, LabelOpenString)
    LabelOpenInt.Text = ml_string(75, LabelOpenIntString)
    LabelOrder.Text = ml_string(95, LabelOrderString)
    LabelPeriod.Text = ml_string(94, LabelPeriodString)
    LabelPeriods.Text = ml_string(92, LabelPeriodsString)
    LabelSettingSheetName.Text = ml_string(64, LabelSettingSheetNameString)
    LabelTypeChart.Text = ml_string(104, LabelTypeChartString)
    LabelViewOptions.Text = ml_string(61, LabelViewOptionsString)
    LabelVolume.Text = ml_string(77, LabelVolumeString)
    lblDecimalPlaces.Text = ml_string(69, LabelDecimalPlacesString)
    TabPage1.Text = ml_string(60, BulkQuotesString)
    TabPage2.Text = ml_string(67, TabPage2String)
    TabPage3.Text = ml_string(72, TabPage3String)
    TabPage4.Text = ml_string(88, TabPage4String)
    TextBoxAdjClose.Text = ml_string(82, TextBoxAdjCloseString)
    TextBoxClose.Text = ml_string(84, TextBoxCloseString)
    TextBoxClose.Text = ml_string(84, TextBoxCloseString)
    TextBoxDate.Text = ml_string(10, TextBoxDateString)
    TextBoxDividend.Text = ml_string(18, TextBoxDividendtring)
    TextBoxHigh.Text = ml_string(86, TextBoxHighString)
    TextBoxLow.Text = ml_string(85, TextBoxLowString)
    TextBoxOpen.Text = ml_string(87, TextBoxOpenString)
    TextBoxOpen.Text = ml_string(87, TextBoxOpenString)
    TextBoxOpenInt.Text = ml_string(83, TextBoxOpenIntString)
    TextBoxSettingSheetName.Text = ml_string(66, TextBoxSettingSheetNameString)
    TextBoxVolume.Text = ml_string(15, TextBoxVolumeString)
  End Sub


  ''' <summary>
  ''' Salva le impostazioni del programma
  ''' </summary>
  Private Sub Save()
    With My.Settings
      ' Until the final .Save call these assignments change only the in-memory settings.
      .SettingsForm = Size
      .SettingsPosition = Location

      .HeadersDate = TextBoxDate.Text
      .HeadersOpen = TextBoxOpen.Text
      .HeadersHigh = TextBoxHigh.Text
      .HeadersLow = TextBoxLow.Text
      .HeadersClose = TextBoxClose.Text
      .HeadersVolume = TextBoxVolume.Text
      .HeadersAdjClose = TextBoxAdjClose.Text
      .HeadersOpenInterest = TextBoxOpenInt.Text
      .HeadersDividend = TextBoxDividend.Text
      ' The decimal places are stored even when number formatting is off and the control is
      ' disabled.
      .BulkQuotesDecimalPlaces = NumericUpDownPredictionDecimalPlaces.Value
      .CheckBoxNumberFormating = CheckBoxNumberFormating.Checked
      .CheckBoxNull = CheckBoxNull.Checked
      ' SelectedIndex is -1 when nothing is selected, and LoadSettings writes the same value back.
      .ComboBoxViewOptions = ComboBoxViewOptions.SelectedIndex

      .SettingSheetName = TextBoxSettingSheetName.Text
      .CheckBoxTableStyle = CheckBoxTableStyle.Checked

      ' When table style is unchecked, CheckTableStyle has already forced this index to
      ' IndexTableStillNone, so that is the value stored.
      .TableStyleIndex = ComboBoxTableStyle.SelectedIndex

      .ShowVolume = CheckBoxShowVolume.Checked
      .CheckBoxAddTrendline = CheckBoxAddTrendline.Checked


      ' Chart options are stored as positions in their combo boxes, not as the item texts, so
      ' reordering the source arrays changes what a saved index means.
      .TypeChart = ComboBoxTypeChart.SelectedIndex
      .ChartStyle = ComboBoxChartStyle.SelectedIndex
      .ChartSize = ComboBoxChartSize.SelectedIndex
      ' Each regression button is stored separately, and LoadSettings restores them in the same
      ' order.
      .RadioButtonExponential = RadioButtonExponential.Checked
      .RadioButtonLinear = RadioButtonLinear.Checked
      .RadioButtonLogarithmic = RadioButtonLogarithmic.Checked
      .RadioButtonPolynomial = RadioButtonPolynomial.Checked
      .RadioButtonPower = RadioButtonPower.Checked
      .RadioButtonMovingAverage = RadioButtonMovingAverage.Checked
      .NumericUpDownOrder = NumericUpDownOrder.Value
      .NumericUpDownPeriod = NumericUpDownPeriod.Value
      .NumericUpDownForward = NumericUpDownForward.Value

      .BackColor = ButtonColorDialog.BackColor

      ' Persists every value assigned above in one call.
      .Save()
    End With
  End Sub

  ''' <summary>
  ''' Carica le impostazioni del programma
  ''' </summary>
  Private Sub LoadSettings()
    With My.Settings
      TextBoxDate.Text = .HeadersDate
      TextBoxOpen.Text = .HeadersOpen
      TextBoxHigh.Text = .HeadersHigh
      TextBoxLow.Text = .HeadersLow
      TextBoxClose.Text = .HeadersClose
      TextBoxVolume.Text = .HeadersVolume
      TextBoxAdjClose.Text = .HeadersAdjClose
      TextBoxOpenInt.Text = .HeadersOpenInterest
      TextBoxDividend.Text = .HeadersDividend
      ' Number formatting is set after the decimal places, so its handler decides whether the
      ' just-loaded value is editable.
      NumericUpDownPredictionDecimalPlaces.Value = .BulkQuotesDecimalPlaces
      CheckBoxNumberFormating.Checked = .CheckBoxNumberFormating
      CheckBoxNull.Checked = .CheckBoxNull
      ComboBoxViewOptions.SelectedIndex = .ComboBoxViewOptions
      TextBoxSettingSheetName.Text = .SettingSheetName
      ' The stored index is applied before the table style checkbox, so an unchecked box can then
      ' reset it to IndexTableStillNone through CheckTableStyle.
      LoadComboBox(ComboBoxTableStyle, ArrayTableStill, .TableStyleIndex) 'Tabella
      ' CheckedChanged fires only when the value differs from the current one, so if the control
      ' already matches, its dependent controls keep their design-time enabled state.
      CheckBoxTableStyle.Checked = .CheckBoxTableStyle


      CheckBoxShowVolume.Checked = .ShowVolume
      ' Trendline is restored before the radio buttons, so SubGroupBoxes sees the loaded trendline
      ' state when their handlers fire.
      CheckBoxAddTrendline.Checked = .CheckBoxAddTrendline


      LoadComboBox(ComboBoxTypeChart, ArrayChartStillEOD, .TypeChart)
      LoadComboBox(ComboBoxChartStyle, ArrayChartStyle, .ChartStyle)
      LoadComboBox(ComboBoxChartSize, ArrayChartSize, .ChartSize)
      RadioButtonExponential.Checked = .RadioButtonExponential
      RadioButtonLinear.Checked = .RadioButtonLinear
      RadioButtonLogarithmic.Checked = .RadioButtonLogarithmic
      RadioButtonPolynomial.Checked = .RadioButtonPolynomial
      RadioButtonPower.Checked = .RadioButtonPower
      RadioButtonMovingAverage.Checked = .RadioButtonMovingAverage
      NumericUpDownOrder.Value = .NumericUpDownOrder
      NumericUpDownPeriod.Value = .NumericUpDownPeriod
      NumericUpDownForward.Value = .NumericUpDownForward
      ' The color lives only as the button's BackColor, and Save reads it back from there.
      ButtonColorDialog.BackColor = .BackColor
    End With
  End Sub

  ''' <summary>
  ''' Pulsante [Cancel].
  ''' Chiude il form senza salvare le impostazioni del programma.
  ''' </summary>
  Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click

    Close()

  End Sub

  ''' <summary>
  ''' Pulsante [Save].
  ''' Attiva il salvataggio delle impostazioni del programma e chiude il form
  ''' </summary>
  Private Sub ButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSave.Click

    ' The checks stop at the first empty box, so only that box is flagged and its tab selected.
    ' For example, if Date and Open are both empty, only Date gets an error, while an earlier
    ' filled box such as the sheet name has its error cleared.
    If Not doesTextBoxContainValue(TextBoxSettingSheetName, LabelSettingSheetName) Then Exit Sub
    If Not doesTextBoxContainValue(TextBoxDate, LabelDate) Then Exit Sub
    If Not doesTextBoxContainValue(TextBoxOpen, LabelOpen) Then Exit Sub
    If Not doesTextBoxContainValue(TextBoxHigh, LabelHigh) Then Exit Sub
    If Not doesTextBoxContainValue(TextBoxLow, LabelLow) Then Exit Sub
    If Not doesTextBoxContainValue(TextBoxClose, LabelClose) Then Exit Sub
    If Not doesTextBoxContainValue(TextBoxVolume, LabelVolume) Then Exit Sub
    If Not doesTextBoxContainValue(TextBoxAdjClose, LabelAdjClose) Then Exit Sub
    If Not doesTextBoxContainValue(TextBoxOpenInt, LabelOpenInt) Then Exit Sub
    If Not doesTextBoxContainValue(TextBoxDividend, LabelDividend) Then Exit Sub

    ' Save runs only after all ten boxes pass, and the form closes only after saving.
    Save()
    Close()

  End Sub

  ''' <summary>
  ''' Convalida l'inserimento
  ''' </summary>
  ''' <param name="TextBox">Controllo in cui viene inserito il testo</param>
  ''' <param name="Label">Etichetta che identifica il controllo TextBox</param>
  Private Function doesTextBoxContainValue(
     ByRef TextBox As TextBox,
     ByRef Label As Label) As Boolean

    Dim Result As Boolean = False

    ' Only null or empty text fails, so a text of spaces counts as a value.
    If String.IsNullOrEmpty(TextBox.Text) Then
      'ATTIVA TAB CONTROLLO DI ERRORE SULLA PAGINA DELLE OPZIONI
      For Each page As TabPage In TabControl1.TabPages
        If page.Contains(TextBox) Then TabControl1.SelectedTab = page
      Next

      ' Every occurrence of DQuotesString in TextErrorField is replaced by the label's caption to
      ' name the empty field.
      ErrorProvider.SetError(TextBox, Replace(TextErrorField,
                                              DQuotesString, Label.Text))
    Else
      ' Clearing the error here removes a message left by an earlier failed attempt.
      ErrorProvider.SetError(TextBox, String.Empty)
      Result = True
    End If

    Return Result

  End Function

  Private Sub CheckBoxNumberFormating_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxNumberFormating.CheckedChanged
    ' sender is the checkbox itself, read late-bound.
    Dim ntc As Boolean = sender.Checked

    lblDecimalPlaces.Enabled = ntc
    NumericUpDownPredictionDecimalPlaces.Enabled = ntc

  End Sub

  Private Sub btnRestoreDefaultSettings_Click(sender As System.Object, e As System.EventArgs) Handles btnRestoreDefaultSettings.Click
    BtnRestoreDefaultSettingsClick()
  End Sub

  Private Sub BtnRestoreDefaultSettingsClick()
    Dim MyValue As MsgBoxResult = MsgBox(ml_string(172, RestoreDefaultSettingsText), MsgBoxStyle.YesNo, WarningString)
    ' Only a Yes answer resets; No leaves both the settings and the controls untouched.
    If MyValue = MsgBoxResult.Yes Then
      My.Settings.Reset()
      ' LoadSettings does not touch Size or Location, so the window keeps its current bounds until
      ' it is shown again.
      LoadSettings()
    End If
  End Sub

  Private Sub CheckBoxTableStyle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTableStyle.CheckedChanged
    CheckTableStyle()
  End Sub

  Private Sub CheckTableStyle()
    Dim valore As Boolean = CheckBoxTableStyle.Checked
    ' Forcing IndexTableStillNone before disabling means Save stores None, and checking the box
    ' again does not bring back the earlier choice.
    If valore = False Then
      ComboBoxTableStyle.SelectedIndex = velranoEnums.IndexTableStil.IndexTableStillNone
    End If
    ComboBoxTableStyle.Enabled = valore
  End Sub

  Private Sub btnColorDialog_Click(sender As System.Object, e As System.EventArgs) Handles ButtonColorDialog.Click

    ' The dialog opens on the current button color, and FullOpen False shows only the basic
    ' palette at first.
    ColorDialog1.Color = ButtonColorDialog.BackColor
    ColorDialog1.FullOpen = False

    ' Only OK applies the pick; Cancel keeps the previous color.
    If ColorDialog1.ShowDialog = DialogResult.OK Then

      ButtonColorDialog.BackColor = ColorDialog1.Color

    End If

  End Sub

  Private Sub CheckBoxAddTrendline_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxAddTrendline.CheckedChanged

    GroupBoxes()

  End Sub

  Private Sub GroupBoxes()

    ' Both panels follow the trendline checkbox, and the inner controls keep whatever state they
    ' last had.
    GroupBoxTrendRegression.Enabled = CheckBoxAddTrendline.Checked
    GroupBoxForecast.Enabled = CheckBoxAddTrendline.Checked

    If CheckBoxAddTrendline.Checked Then
      ' This runs after the forecast panel has been enabled, so a checked MovingAverage can turn
      ' it off again.
      SubGroupBoxes()
    End If
  End Sub

  ''' <summary>
  ''' Only Polynomial enables Order, and only MovingAverage enables Period and disables the forecast
  ''' panel. If no button is checked, or the trendline option is off, nothing changes.
  ''' </summary>
  Private Sub SubGroupBoxes()
    ' The regression type matters only while the trendline option is on.
    If Not CheckBoxAddTrendline.Checked Then Exit Sub

    ' The Exponential, Linear, Logarithmic and Power branches are identical: Order and Period
    ' disabled, forecast enabled.
    If RadioButtonExponential.Checked = True Then
      LabelOrder.Enabled = False
      NumericUpDownOrder.Enabled = False
      LabelPeriod.Enabled = False
      NumericUpDownPeriod.Enabled = False

      GroupBoxForecast.Enabled = True

    ElseIf RadioButtonLinear.Checked = True Then

      LabelOrder.Enabled = False
      NumericUpDownOrder.Enabled = False
      LabelPeriod.Enabled = False
      NumericUpDownPeriod.Enabled = False

      GroupBoxForecast.Enabled = True


    ElseIf RadioButtonLogarithmic.Checked = True Then

      LabelOrder.Enabled = False
      NumericUpDownOrder.Enabled = False
      LabelPeriod.Enabled = False
      NumericUpDownPeriod.Enabled = False

      GroupBoxForecast.Enabled = True

    ElseIf RadioButtonPolynomial.Checked = True Then

      LabelOrder.Enabled = True
      NumericUpDownOrder.Enabled = True
      LabelPeriod.Enabled = False
      NumericUpDownPeriod.Enabled = False

      GroupBoxForecast.Enabled = True

    ElseIf RadioButtonPower.Checked = True Then

      LabelOrder.Enabled = False
      NumericUpDownOrder.Enabled = False
      LabelPeriod.Enabled = False
      NumericUpDownPeriod.Enabled = False

      GroupBoxForecast.Enabled = True

    ElseIf RadioButtonMovingAverage.Checked = True Then

      ' Moving average is the only type that turns Period on and the forecast panel off.
      LabelOrder.Enabled = False
      NumericUpDownOrder.Enabled = False
      LabelPeriod.Enabled = True
      NumericUpDownPeriod.Enabled = True

      GroupBoxForecast.Enabled = False

    End If

  End Sub

  ''' <summary>
  ''' The handler runs both when a button is checked and when it is unchecked, and SubGroupBoxes
  ''' reads the current state of all buttons, so the extra call gives the same result.
  ''' </summary>
  Private Sub RadioButtonExponential_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonExponential.CheckedChanged
    SubGroupBoxes()
  End Sub

  Private Sub RadioButtonLogarithmic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLogarithmic.CheckedChanged
    SubGroupBoxes()
  End Sub

  Private Sub RadioButtonLinear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLinear.CheckedChanged
    SubGroupBoxes()
  End Sub

  Private Sub RadioButtonPower_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPower.CheckedChanged
    SubGroupBoxes()
  End Sub

  Private Sub RadioButtonPolynomial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPolynomial.CheckedChanged
    SubGroupBoxes()
  End Sub

  Private Sub RadioButtonMovingAverage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonMovingAverage.CheckedChanged
    SubGroupBoxes()
  End Sub
End Class
