<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.LabelViewOptions = New System.Windows.Forms.Label()
        Me.ComboBoxViewOptions = New System.Windows.Forms.ComboBox()
        Me.LabelSettingSheetName = New System.Windows.Forms.Label()
        Me.ComboBoxTableStyle = New System.Windows.Forms.ComboBox()
        Me.CheckBoxTableStyle = New System.Windows.Forms.CheckBox()
        Me.TextBoxSettingSheetName = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ButtonColorDialog = New System.Windows.Forms.Button()
        Me.lblDecimalPlaces = New System.Windows.Forms.Label()
        Me.CheckBoxNumberFormating = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNull = New System.Windows.Forms.CheckBox()
        Me.NumericUpDownPredictionDecimalPlaces = New System.Windows.Forms.NumericUpDown()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.SplitContainerHeaders = New System.Windows.Forms.SplitContainer()
        Me.PanelLabel = New System.Windows.Forms.Panel()
        Me.LabelDividend = New System.Windows.Forms.Label()
        Me.LabelAdjClose = New System.Windows.Forms.Label()
        Me.LabelOpenInt = New System.Windows.Forms.Label()
        Me.LabelDate = New System.Windows.Forms.Label()
        Me.LabelVolume = New System.Windows.Forms.Label()
        Me.LabelClose = New System.Windows.Forms.Label()
        Me.LabelLow = New System.Windows.Forms.Label()
        Me.LabelHigh = New System.Windows.Forms.Label()
        Me.LabelOpen = New System.Windows.Forms.Label()
        Me.PanelText = New System.Windows.Forms.Panel()
        Me.TextBoxDividend = New System.Windows.Forms.TextBox()
        Me.TextBoxAdjClose = New System.Windows.Forms.TextBox()
        Me.TextBoxOpenInt = New System.Windows.Forms.TextBox()
        Me.TextBoxDate = New System.Windows.Forms.TextBox()
        Me.TextBoxVolume = New System.Windows.Forms.TextBox()
        Me.TextBoxClose = New System.Windows.Forms.TextBox()
        Me.TextBoxLow = New System.Windows.Forms.TextBox()
        Me.TextBoxHigh = New System.Windows.Forms.TextBox()
        Me.TextBoxOpen = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.LabelChartStyle = New System.Windows.Forms.Label()
        Me.ComboBoxChartStyle = New System.Windows.Forms.ComboBox()
        Me.ComboBoxChartSize = New System.Windows.Forms.ComboBox()
        Me.LabelChartSize = New System.Windows.Forms.Label()
        Me.GroupBoxForecast = New System.Windows.Forms.Panel()
        Me.LabelForward = New System.Windows.Forms.Label()
        Me.LabelPeriods = New System.Windows.Forms.Label()
        Me.NumericUpDownForward = New System.Windows.Forms.NumericUpDown()
        Me.GroupBoxTrendRegression = New System.Windows.Forms.GroupBox()
        Me.LabelPeriod = New System.Windows.Forms.Label()
        Me.LabelOrder = New System.Windows.Forms.Label()
        Me.NumericUpDownPeriod = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDownOrder = New System.Windows.Forms.NumericUpDown()
        Me.RadioButtonMovingAverage = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPower = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPolynomial = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLogarithmic = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLinear = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExponential = New System.Windows.Forms.RadioButton()
        Me.CheckBoxAddTrendline = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowVolume = New System.Windows.Forms.CheckBox()
        Me.LabelTypeChart = New System.Windows.Forms.Label()
        Me.ComboBoxTypeChart = New System.Windows.Forms.ComboBox()
        Me.btnRestoreDefaultSettings = New System.Windows.Forms.Button()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.NumericUpDownPredictionDecimalPlaces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SplitContainerHeaders.Panel1.SuspendLayout()
        Me.SplitContainerHeaders.Panel2.SuspendLayout()
        Me.SplitContainerHeaders.SuspendLayout()
        Me.PanelLabel.SuspendLayout()
        Me.PanelText.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBoxForecast.SuspendLayout()
        CType(Me.NumericUpDownForward, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxTrendRegression.SuspendLayout()
        CType(Me.NumericUpDownPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.LabelViewOptions)
        Me.TabPage1.Controls.Add(Me.ComboBoxViewOptions)
        Me.TabPage1.Controls.Add(Me.LabelSettingSheetName)
        Me.TabPage1.Controls.Add(Me.ComboBoxTableStyle)
        Me.TabPage1.Controls.Add(Me.CheckBoxTableStyle)
        Me.TabPage1.Controls.Add(Me.TextBoxSettingSheetName)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'LabelViewOptions
        '
        resources.ApplyResources(Me.LabelViewOptions, "LabelViewOptions")
        Me.LabelViewOptions.Name = "LabelViewOptions"
        '
        'ComboBoxViewOptions
        '
        Me.ComboBoxViewOptions.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("ComboBoxViewOptions.AutoCompleteCustomSource"), resources.GetString("ComboBoxViewOptions.AutoCompleteCustomSource1")})
        Me.ComboBoxViewOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxViewOptions.FormattingEnabled = True
        Me.ComboBoxViewOptions.Items.AddRange(New Object() {resources.GetString("ComboBoxViewOptions.Items"), resources.GetString("ComboBoxViewOptions.Items1")})
        resources.ApplyResources(Me.ComboBoxViewOptions, "ComboBoxViewOptions")
        Me.ComboBoxViewOptions.Name = "ComboBoxViewOptions"
        '
        'LabelSettingSheetName
        '
        resources.ApplyResources(Me.LabelSettingSheetName, "LabelSettingSheetName")
        Me.LabelSettingSheetName.Name = "LabelSettingSheetName"
        '
        'ComboBoxTableStyle
        '
        Me.ComboBoxTableStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTableStyle.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxTableStyle, "ComboBoxTableStyle")
        Me.ComboBoxTableStyle.Name = "ComboBoxTableStyle"
        '
        'CheckBoxTableStyle
        '
        Me.CheckBoxTableStyle.Checked = True
        Me.CheckBoxTableStyle.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.CheckBoxTableStyle, "CheckBoxTableStyle")
        Me.CheckBoxTableStyle.Name = "CheckBoxTableStyle"
        Me.CheckBoxTableStyle.UseVisualStyleBackColor = True
        '
        'TextBoxSettingSheetName
        '
        resources.ApplyResources(Me.TextBoxSettingSheetName, "TextBoxSettingSheetName")
        Me.TextBoxSettingSheetName.Name = "TextBoxSettingSheetName"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ButtonColorDialog)
        Me.TabPage2.Controls.Add(Me.lblDecimalPlaces)
        Me.TabPage2.Controls.Add(Me.CheckBoxNumberFormating)
        Me.TabPage2.Controls.Add(Me.CheckBoxNull)
        Me.TabPage2.Controls.Add(Me.NumericUpDownPredictionDecimalPlaces)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ButtonColorDialog
        '
        resources.ApplyResources(Me.ButtonColorDialog, "ButtonColorDialog")
        Me.ButtonColorDialog.Name = "ButtonColorDialog"
        Me.ButtonColorDialog.UseVisualStyleBackColor = True
        '
        'lblDecimalPlaces
        '
        resources.ApplyResources(Me.lblDecimalPlaces, "LabelDecimalPlaces")
        Me.lblDecimalPlaces.Name = "LabelDecimalPlaces"
        '
        'CheckBoxNumberFormating
        '
        resources.ApplyResources(Me.CheckBoxNumberFormating, "CheckBoxNumberFormating")
        Me.CheckBoxNumberFormating.Checked = True
        Me.CheckBoxNumberFormating.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxNumberFormating.Name = "CheckBoxNumberFormating"
        Me.CheckBoxNumberFormating.UseVisualStyleBackColor = True
        '
        'CheckBoxNull
        '
        resources.ApplyResources(Me.CheckBoxNull, "CheckBoxNull")
        Me.CheckBoxNull.Checked = True
        Me.CheckBoxNull.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxNull.Name = "CheckBoxNull"
        Me.CheckBoxNull.UseVisualStyleBackColor = True
        '
        'NumericUpDownPredictionDecimalPlaces
        '
        resources.ApplyResources(Me.NumericUpDownPredictionDecimalPlaces, "NumericUpDownPredictionDecimalPlaces")
        Me.NumericUpDownPredictionDecimalPlaces.Name = "NumericUpDownPredictionDecimalPlaces"
        Me.NumericUpDownPredictionDecimalPlaces.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.SplitContainerHeaders)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'SplitContainerHeaders
        '
        resources.ApplyResources(Me.SplitContainerHeaders, "SplitContainerHeaders")
        Me.SplitContainerHeaders.Name = "SplitContainerHeaders"
        '
        'SplitContainerHeaders.Panel1
        '
        Me.SplitContainerHeaders.Panel1.Controls.Add(Me.PanelLabel)
        '
        'SplitContainerHeaders.Panel2
        '
        Me.SplitContainerHeaders.Panel2.Controls.Add(Me.PanelText)
        '
        'PanelLabel
        '
        Me.PanelLabel.Controls.Add(Me.LabelDividend)
        Me.PanelLabel.Controls.Add(Me.LabelAdjClose)
        Me.PanelLabel.Controls.Add(Me.LabelOpenInt)
        Me.PanelLabel.Controls.Add(Me.LabelDate)
        Me.PanelLabel.Controls.Add(Me.LabelVolume)
        Me.PanelLabel.Controls.Add(Me.LabelClose)
        Me.PanelLabel.Controls.Add(Me.LabelLow)
        Me.PanelLabel.Controls.Add(Me.LabelHigh)
        Me.PanelLabel.Controls.Add(Me.LabelOpen)
        resources.ApplyResources(Me.PanelLabel, "PanelLabel")
        Me.PanelLabel.Name = "PanelLabel"
        '
        'LabelDividend
        '
        resources.ApplyResources(Me.LabelDividend, "LblDividend")
        Me.LabelDividend.Name = "LblDividend"
        '
        'LabelAdjClose
        '
        resources.ApplyResources(Me.LabelAdjClose, "LabelAdjClose")
        Me.LabelAdjClose.Name = "LabelAdjClose"
        '
        'LabelOpenInt
        '
        resources.ApplyResources(Me.LabelOpenInt, "LabelOpenInt")
        Me.LabelOpenInt.Name = "LabelOpenInt"
        '
        'LabelDate
        '
        resources.ApplyResources(Me.LabelDate, "LabelDate")
        Me.LabelDate.Name = "LabelDate"
        '
        'LabelVolume
        '
        resources.ApplyResources(Me.LabelVolume, "LabelVolume")
        Me.LabelVolume.Name = "LabelVolume"
        '
        'LabelClose
        '
        resources.ApplyResources(Me.LabelClose, "LabelClose")
        Me.LabelClose.Name = "LabelClose"
        '
        'LabelLow
        '
        resources.ApplyResources(Me.LabelLow, "LabelLow")
        Me.LabelLow.Name = "LabelLow"
        '
        'LabelHigh
        '
        resources.ApplyResources(Me.LabelHigh, "LabelHigh")
        Me.LabelHigh.Name = "LabelHigh"
        '
        'LabelOpen
        '
        resources.ApplyResources(Me.LabelOpen, "LabelOpen")
        Me.LabelOpen.Name = "LabelOpen"
        '
        'PanelText
        '
        Me.PanelText.Controls.Add(Me.TextBoxDividend)
        Me.PanelText.Controls.Add(Me.TextBoxAdjClose)
        Me.PanelText.Controls.Add(Me.TextBoxOpenInt)
        Me.PanelText.Controls.Add(Me.TextBoxDate)
        Me.PanelText.Controls.Add(Me.TextBoxVolume)
        Me.PanelText.Controls.Add(Me.TextBoxClose)
        Me.PanelText.Controls.Add(Me.TextBoxLow)
        Me.PanelText.Controls.Add(Me.TextBoxHigh)
        Me.PanelText.Controls.Add(Me.TextBoxOpen)
        resources.ApplyResources(Me.PanelText, "PanelText")
        Me.PanelText.Name = "PanelText"
        '
        'TextBoxDividend
        '
        resources.ApplyResources(Me.TextBoxDividend, "TextBoxDividend")
        Me.TextBoxDividend.Name = "TextBoxDividend"
        '
        'TextBoxAdjClose
        '
        resources.ApplyResources(Me.TextBoxAdjClose, "TextBoxAdjClose")
        Me.TextBoxAdjClose.Name = "TextBoxAdjClose"
        '
        'TextBoxOpenInt
        '
        resources.ApplyResources(Me.TextBoxOpenInt, "TextBoxOpenInt")
        Me.TextBoxOpenInt.Name = "TextBoxOpenInt"
        '
        'TextBoxDate
        '
        resources.ApplyResources(Me.TextBoxDate, "TextBoxDate")
        Me.TextBoxDate.Name = "TextBoxDate"
        '
        'TextBoxVolume
        '
        resources.ApplyResources(Me.TextBoxVolume, "TextBoxVolume")
        Me.TextBoxVolume.Name = "TextBoxVolume"
        '
        'TextBoxClose
        '
        resources.ApplyResources(Me.TextBoxClose, "TextBoxClose")
        Me.TextBoxClose.Name = "TextBoxClose"
        '
        'TextBoxLow
        '
        resources.ApplyResources(Me.TextBoxLow, "TextBoxLow")
        Me.TextBoxLow.Name = "TextBoxLow"
        '
        'TextBoxHigh
        '
        resources.ApplyResources(Me.TextBoxHigh, "TextBoxHigh")
        Me.TextBoxHigh.Name = "TextBoxHigh"
        '
        'TextBoxOpen
        '
        resources.ApplyResources(Me.TextBoxOpen, "TextBoxOpen")
        Me.TextBoxOpen.Name = "TextBoxOpen"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.LabelChartStyle)
        Me.TabPage4.Controls.Add(Me.ComboBoxChartStyle)
        Me.TabPage4.Controls.Add(Me.ComboBoxChartSize)
        Me.TabPage4.Controls.Add(Me.LabelChartSize)
        Me.TabPage4.Controls.Add(Me.GroupBoxForecast)
        Me.TabPage4.Controls.Add(Me.GroupBoxTrendRegression)
        Me.TabPage4.Controls.Add(Me.CheckBoxAddTrendline)
        Me.TabPage4.Controls.Add(Me.CheckBoxShowVolume)
        Me.TabPage4.Controls.Add(Me.LabelTypeChart)
        Me.TabPage4.Controls.Add(Me.ComboBoxTypeChart)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'LabelChartStyle
        '
        resources.ApplyResources(Me.LabelChartStyle, "LabelChartStyle")
        Me.LabelChartStyle.Name = "LabelChartStyle"
        '
        'ComboBoxChartStyle
        '
        resources.ApplyResources(Me.ComboBoxChartStyle, "ComboBoxChartStyle")
        Me.ComboBoxChartStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxChartStyle.FormattingEnabled = True
        Me.ComboBoxChartStyle.Name = "ComboBoxChartStyle"
        '
        'ComboBoxChartSize
        '
        resources.ApplyResources(Me.ComboBoxChartSize, "ComboBoxChartSize")
        Me.ComboBoxChartSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxChartSize.FormattingEnabled = True
        Me.ComboBoxChartSize.Name = "ComboBoxChartSize"
        '
        'LabelChartSize
        '
        resources.ApplyResources(Me.LabelChartSize, "LabelChartSize")
        Me.LabelChartSize.Name = "LabelChartSize"
        '
        'GroupBoxForecast
        '
        Me.GroupBoxForecast.Controls.Add(Me.LabelForward)
        Me.GroupBoxForecast.Controls.Add(Me.LabelPeriods)
        Me.GroupBoxForecast.Controls.Add(Me.NumericUpDownForward)
        resources.ApplyResources(Me.GroupBoxForecast, "GroupBoxForecast")
        Me.GroupBoxForecast.Name = "GroupBoxForecast"
        '
        'LabelForward
        '
        resources.ApplyResources(Me.LabelForward, "LabelForward")
        Me.LabelForward.Name = "LabelForward"
        '
        'LabelPeriods
        '
        resources.ApplyResources(Me.LabelPeriods, "LabelPeriods")
        Me.LabelPeriods.Name = "LabelPeriods"
        '
        'NumericUpDownForward
        '
        resources.ApplyResources(Me.NumericUpDownForward, "NumericUpDownForward")
        Me.NumericUpDownForward.Name = "NumericUpDownForward"
        '
        'GroupBoxTrendRegression
        '
        resources.ApplyResources(Me.GroupBoxTrendRegression, "GroupBoxTrendRegression")
        Me.GroupBoxTrendRegression.Controls.Add(Me.LabelPeriod)
        Me.GroupBoxTrendRegression.Controls.Add(Me.LabelOrder)
        Me.GroupBoxTrendRegression.Controls.Add(Me.NumericUpDownPeriod)
        Me.GroupBoxTrendRegression.Controls.Add(Me.NumericUpDownOrder)
        Me.GroupBoxTrendRegression.Controls.Add(Me.RadioButtonMovingAverage)
        Me.GroupBoxTrendRegression.Controls.Add(Me.RadioButtonPower)
        Me.GroupBoxTrendRegression.Controls.Add(Me.RadioButtonPolynomial)
        Me.GroupBoxTrendRegression.Controls.Add(Me.RadioButtonLogarithmic)
        Me.GroupBoxTrendRegression.Controls.Add(Me.RadioButtonLinear)
        Me.GroupBoxTrendRegression.Controls.Add(Me.RadioButtonExponential)
        Me.GroupBoxTrendRegression.Name = "GroupBoxTrendRegression"
        Me.GroupBoxTrendRegression.TabStop = False
        '
        'LabelPeriod
        '
        resources.ApplyResources(Me.LabelPeriod, "LabelPeriod")
        Me.LabelPeriod.Name = "LabelPeriod"
        '
        'LabelOrder
        '
        resources.ApplyResources(Me.LabelOrder, "LabelOrder")
        Me.LabelOrder.Name = "LabelOrder"
        '
        'NumericUpDownPeriod
        '
        resources.ApplyResources(Me.NumericUpDownPeriod, "NumericUpDownPeriod")
        Me.NumericUpDownPeriod.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDownPeriod.Name = "NumericUpDownPeriod"
        Me.NumericUpDownPeriod.Value = New Decimal(New Integer() {14, 0, 0, 0})
        '
        'NumericUpDownOrder
        '
        resources.ApplyResources(Me.NumericUpDownOrder, "NumericUpDownOrder")
        Me.NumericUpDownOrder.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.NumericUpDownOrder.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDownOrder.Name = "NumericUpDownOrder"
        Me.NumericUpDownOrder.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'RadioButtonMovingAverage
        '
        resources.ApplyResources(Me.RadioButtonMovingAverage, "RadioButtonMovingAverage")
        Me.RadioButtonMovingAverage.Name = "RadioButtonMovingAverage"
        Me.RadioButtonMovingAverage.UseVisualStyleBackColor = True
        '
        'RadioButtonPower
        '
        resources.ApplyResources(Me.RadioButtonPower, "RadioButtonPower")
        Me.RadioButtonPower.Name = "RadioButtonPower"
        Me.RadioButtonPower.UseVisualStyleBackColor = True
        '
        'RadioButtonPolynomial
        '
        resources.ApplyResources(Me.RadioButtonPolynomial, "RadioButtonPolynomial")
        Me.RadioButtonPolynomial.Name = "RadioButtonPolynomial"
        Me.RadioButtonPolynomial.UseVisualStyleBackColor = True
        '
        'RadioButtonLogarithmic
        '
        resources.ApplyResources(Me.RadioButtonLogarithmic, "RadioButtonLogarithmic")
        Me.RadioButtonLogarithmic.Name = "RadioButtonLogarithmic"
        Me.RadioButtonLogarithmic.UseVisualStyleBackColor = True
        '
        'RadioButtonLinear
        '
        resources.ApplyResources(Me.RadioButtonLinear, "RadioButtonLinear")
        Me.RadioButtonLinear.Name = "RadioButtonLinear"
        Me.RadioButtonLinear.UseVisualStyleBackColor = True
        '
        'RadioButtonExponential
        '
        resources.ApplyResources(Me.RadioButtonExponential, "RadioButtonExponential")
        Me.RadioButtonExponential.Checked = True
        Me.RadioButtonExponential.Name = "RadioButtonExponential"
        Me.RadioButtonExponential.TabStop = True
        Me.RadioButtonExponential.UseVisualStyleBackColor = True
        '
        'CheckBoxAddTrendline
        '
        resources.ApplyResources(Me.CheckBoxAddTrendline, "CheckBoxAddTrendline")
        Me.CheckBoxAddTrendline.Checked = True
        Me.CheckBoxAddTrendline.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAddTrendline.Name = "CheckBoxAddTrendline"
        Me.CheckBoxAddTrendline.UseVisualStyleBackColor = True
        '
        'CheckBoxShowVolume
        '
        resources.ApplyResources(Me.CheckBoxShowVolume, "CheckBoxShowVolume")
        Me.CheckBoxShowVolume.Checked = True
        Me.CheckBoxShowVolume.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxShowVolume.Name = "CheckBoxShowVolume"
        Me.CheckBoxShowVolume.UseVisualStyleBackColor = True
        '
        'LabelTypeChart
        '
        resources.ApplyResources(Me.LabelTypeChart, "LabelTypeChart")
        Me.LabelTypeChart.Name = "LabelTypeChart"
        '
        'ComboBoxTypeChart
        '
        resources.ApplyResources(Me.ComboBoxTypeChart, "ComboBoxTypeChart")
        Me.ComboBoxTypeChart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTypeChart.FormattingEnabled = True
        Me.ComboBoxTypeChart.Items.AddRange(New Object() {resources.GetString("ComboBoxTypeChart.Items"), resources.GetString("ComboBoxTypeChart.Items1"), resources.GetString("ComboBoxTypeChart.Items2"), resources.GetString("ComboBoxTypeChart.Items3"), resources.GetString("ComboBoxTypeChart.Items4"), resources.GetString("ComboBoxTypeChart.Items5")})
        Me.ComboBoxTypeChart.Name = "ComboBoxTypeChart"
        '
        'btnRestoreDefaultSettings
        '
        resources.ApplyResources(Me.btnRestoreDefaultSettings, "btnRestoreDefaultSettings")
        Me.btnRestoreDefaultSettings.Name = "btnRestoreDefaultSettings"
        Me.btnRestoreDefaultSettings.UseVisualStyleBackColor = True
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'SettingsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnRestoreDefaultSettings)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "SettingsForm"
        Me.ShowIcon = False
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.NumericUpDownPredictionDecimalPlaces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.SplitContainerHeaders.Panel1.ResumeLayout(False)
        Me.SplitContainerHeaders.Panel2.ResumeLayout(False)
        Me.SplitContainerHeaders.ResumeLayout(False)
        Me.PanelLabel.ResumeLayout(False)
        Me.PanelLabel.PerformLayout()
        Me.PanelText.ResumeLayout(False)
        Me.PanelText.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBoxForecast.ResumeLayout(False)
        Me.GroupBoxForecast.PerformLayout()
        CType(Me.NumericUpDownForward, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxTrendRegression.ResumeLayout(False)
        Me.GroupBoxTrendRegression.PerformLayout()
        CType(Me.NumericUpDownPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownOrder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents btnRestoreDefaultSettings As Windows.Forms.Button
    Friend WithEvents CheckBoxNull As Windows.Forms.CheckBox
    Friend WithEvents lblDecimalPlaces As Windows.Forms.Label
    Friend WithEvents NumericUpDownPredictionDecimalPlaces As Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxNumberFormating As Windows.Forms.CheckBox
    Friend WithEvents TextBoxSettingSheetName As Windows.Forms.TextBox
    Friend WithEvents LabelSettingSheetName As Windows.Forms.Label
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ComboBoxTableStyle As Windows.Forms.ComboBox
    Friend WithEvents CheckBoxTableStyle As Windows.Forms.CheckBox
    Friend WithEvents LabelViewOptions As Windows.Forms.Label
    Friend WithEvents ComboBoxViewOptions As Windows.Forms.ComboBox
    Friend WithEvents ButtonColorDialog As Windows.Forms.Button
    Friend WithEvents ColorDialog1 As Windows.Forms.ColorDialog
    Friend WithEvents TabPage3 As Windows.Forms.TabPage
    Friend WithEvents SplitContainerHeaders As Windows.Forms.SplitContainer
    Friend WithEvents PanelLabel As Windows.Forms.Panel
    Friend WithEvents LabelVolume As Windows.Forms.Label
    Friend WithEvents LabelClose As Windows.Forms.Label
    Friend WithEvents LabelLow As Windows.Forms.Label
    Friend WithEvents LabelHigh As Windows.Forms.Label
    Friend WithEvents LabelOpen As Windows.Forms.Label
    Friend WithEvents PanelText As Windows.Forms.Panel
    Friend WithEvents TextBoxVolume As Windows.Forms.TextBox
    Friend WithEvents TextBoxClose As Windows.Forms.TextBox
    Friend WithEvents TextBoxLow As Windows.Forms.TextBox
    Friend WithEvents TextBoxHigh As Windows.Forms.TextBox
    Friend WithEvents TextBoxOpen As Windows.Forms.TextBox
    Friend WithEvents LabelDate As Windows.Forms.Label
    Friend WithEvents TextBoxDate As Windows.Forms.TextBox
    Friend WithEvents LabelAdjClose As Windows.Forms.Label
    Friend WithEvents LabelOpenInt As Windows.Forms.Label
    Friend WithEvents TextBoxAdjClose As Windows.Forms.TextBox
    Friend WithEvents TextBoxOpenInt As Windows.Forms.TextBox
    Friend WithEvents TabPage4 As Windows.Forms.TabPage
    Friend WithEvents LabelChartStyle As Windows.Forms.Label
    Friend WithEvents ComboBoxChartStyle As Windows.Forms.ComboBox
    Friend WithEvents ComboBoxChartSize As Windows.Forms.ComboBox
    Friend WithEvents LabelChartSize As Windows.Forms.Label
    Friend WithEvents GroupBoxForecast As Windows.Forms.Panel
    Friend WithEvents LabelForward As Windows.Forms.Label
    Friend WithEvents LabelPeriods As Windows.Forms.Label
    Friend WithEvents NumericUpDownForward As Windows.Forms.NumericUpDown
    Friend WithEvents GroupBoxTrendRegression As Windows.Forms.GroupBox
    Friend WithEvents LabelPeriod As Windows.Forms.Label
    Friend WithEvents LabelOrder As Windows.Forms.Label
    Friend WithEvents NumericUpDownPeriod As Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownOrder As Windows.Forms.NumericUpDown
    Friend WithEvents RadioButtonMovingAverage As Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPower As Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPolynomial As Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLogarithmic As Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLinear As Windows.Forms.RadioButton
    Friend WithEvents RadioButtonExponential As Windows.Forms.RadioButton
    Friend WithEvents CheckBoxAddTrendline As Windows.Forms.CheckBox
    Friend WithEvents CheckBoxShowVolume As Windows.Forms.CheckBox
    Friend WithEvents LabelTypeChart As Windows.Forms.Label
    Friend WithEvents ComboBoxTypeChart As Windows.Forms.ComboBox
  Friend WithEvents LabelDividend As Windows.Forms.Label
  Friend WithEvents TextBoxDividend As Windows.Forms.TextBox
End Class
