<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManagerForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManagerForm))
        Me.btnSymbolLookup = New System.Windows.Forms.LinkLabel()
        Me.LabelCommentDataSource = New System.Windows.Forms.Label()
        Me.ComboBoxSourceOfData = New System.Windows.Forms.ComboBox()
        Me.LabelSourceOfData = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelDataBeginning = New System.Windows.Forms.Label()
        Me.ButtonAutorunMacro = New System.Windows.Forms.Button()
        Me.TextBoxAutorunMacro = New System.Windows.Forms.TextBox()
        Me.LabelAutorunMacro = New System.Windows.Forms.Label()
        Me.TextBoxDataFields = New System.Windows.Forms.TextBox()
        Me.LabelDataFields = New System.Windows.Forms.Label()
        Me.TextBoxDataLocation = New System.Windows.Forms.TextBox()
        Me.LabelDataLocation = New System.Windows.Forms.Label()
        Me.ComboBoxDataDirection = New System.Windows.Forms.ComboBox()
        Me.LabelDataDirection = New System.Windows.Forms.Label()
        Me.ComboBoxPeriodicity = New System.Windows.Forms.ComboBox()
        Me.LabelPeriodicity = New System.Windows.Forms.Label()
        Me.TextBoxEndDate = New System.Windows.Forms.TextBox()
        Me.LabelEndDate = New System.Windows.Forms.Label()
        Me.TextBoxStartDate = New System.Windows.Forms.TextBox()
        Me.LabelStartDate = New System.Windows.Forms.Label()
        Me.TextBoxTicker = New System.Windows.Forms.TextBox()
        Me.LabelTicker = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ButtonStartDate = New System.Windows.Forms.Button()
        Me.ButtonEndDate = New System.Windows.Forms.Button()
        Me.ButtonDataFields = New System.Windows.Forms.Button()
        Me.ButtonInsertAndNew = New System.Windows.Forms.Button()
        Me.ButtonInsert = New System.Windows.Forms.Button()
        Me.RefEditDataBeginning = New RefEditControl.Excel2010RefEdit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSymbolLookup
        '
        resources.ApplyResources(Me.btnSymbolLookup, "btnSymbolLookup")
        Me.btnSymbolLookup.Name = "btnSymbolLookup"
        Me.btnSymbolLookup.TabStop = True
        '
        'LabelCommentDataSource
        '
        resources.ApplyResources(Me.LabelCommentDataSource, "LabelCommentDataSource")
        Me.LabelCommentDataSource.Name = "LabelCommentDataSource"
        '
        'ComboBoxSourceOfData
        '
        Me.ComboBoxSourceOfData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSourceOfData.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxSourceOfData, "ComboBoxSourceOfData")
        Me.ComboBoxSourceOfData.Name = "ComboBoxSourceOfData"
        '
        'LabelSourceOfData
        '
        resources.ApplyResources(Me.LabelSourceOfData, "LabelSourceOfData")
        Me.LabelSourceOfData.Name = "LabelSourceOfData"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.RefEditDataBeginning)
        Me.GroupBox1.Controls.Add(Me.ButtonDataFields)
        Me.GroupBox1.Controls.Add(Me.ButtonEndDate)
        Me.GroupBox1.Controls.Add(Me.ButtonStartDate)
        Me.GroupBox1.Controls.Add(Me.LabelDataBeginning)
        Me.GroupBox1.Controls.Add(Me.ButtonAutorunMacro)
        Me.GroupBox1.Controls.Add(Me.TextBoxAutorunMacro)
        Me.GroupBox1.Controls.Add(Me.LabelAutorunMacro)
        Me.GroupBox1.Controls.Add(Me.TextBoxDataFields)
        Me.GroupBox1.Controls.Add(Me.LabelDataFields)
        Me.GroupBox1.Controls.Add(Me.TextBoxDataLocation)
        Me.GroupBox1.Controls.Add(Me.LabelDataLocation)
        Me.GroupBox1.Controls.Add(Me.ComboBoxDataDirection)
        Me.GroupBox1.Controls.Add(Me.LabelDataDirection)
        Me.GroupBox1.Controls.Add(Me.ComboBoxPeriodicity)
        Me.GroupBox1.Controls.Add(Me.LabelPeriodicity)
        Me.GroupBox1.Controls.Add(Me.TextBoxEndDate)
        Me.GroupBox1.Controls.Add(Me.LabelEndDate)
        Me.GroupBox1.Controls.Add(Me.TextBoxStartDate)
        Me.GroupBox1.Controls.Add(Me.LabelStartDate)
        Me.GroupBox1.Controls.Add(Me.TextBoxTicker)
        Me.GroupBox1.Controls.Add(Me.LabelTicker)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'LabelDataBeginning
        '
        resources.ApplyResources(Me.LabelDataBeginning, "LabelDataBeginning")
        Me.LabelDataBeginning.Name = "LabelDataBeginning"
        '
        'ButtonAutorunMacro
        '
        resources.ApplyResources(Me.ButtonAutorunMacro, "ButtonAutorunMacro")
        Me.ButtonAutorunMacro.Name = "ButtonAutorunMacro"
        Me.ButtonAutorunMacro.UseVisualStyleBackColor = True
        '
        'TextBoxAutorunMacro
        '
        resources.ApplyResources(Me.TextBoxAutorunMacro, "TextBoxAutorunMacro")
        Me.TextBoxAutorunMacro.Name = "TextBoxAutorunMacro"
        '
        'LabelAutorunMacro
        '
        resources.ApplyResources(Me.LabelAutorunMacro, "LabelAutorunMacro")
        Me.LabelAutorunMacro.Name = "LabelAutorunMacro"
        '
        'TextBoxDataFields
        '
        resources.ApplyResources(Me.TextBoxDataFields, "TextBoxDataFields")
        Me.TextBoxDataFields.Name = "TextBoxDataFields"
        '
        'LabelDataFields
        '
        resources.ApplyResources(Me.LabelDataFields, "LabelDataFields")
        Me.LabelDataFields.Name = "LabelDataFields"
        '
        'TextBoxDataLocation
        '
        resources.ApplyResources(Me.TextBoxDataLocation, "TextBoxDataLocation")
        Me.TextBoxDataLocation.Name = "TextBoxDataLocation"
        '
        'LabelDataLocation
        '
        resources.ApplyResources(Me.LabelDataLocation, "LabelDataLocation")
        Me.LabelDataLocation.Name = "LabelDataLocation"
        '
        'ComboBoxDataDirection
        '
        Me.ComboBoxDataDirection.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("ComboBoxDataDirection.AutoCompleteCustomSource"), resources.GetString("ComboBoxDataDirection.AutoCompleteCustomSource1")})
        Me.ComboBoxDataDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDataDirection.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxDataDirection, "ComboBoxDataDirection")
        Me.ComboBoxDataDirection.Name = "ComboBoxDataDirection"
        '
        'LabelDataDirection
        '
        resources.ApplyResources(Me.LabelDataDirection, "LabelDataDirection")
        Me.LabelDataDirection.Name = "LabelDataDirection"
        '
        'ComboBoxPeriodicity
        '
        Me.ComboBoxPeriodicity.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("ComboBoxPeriodicity.AutoCompleteCustomSource"), resources.GetString("ComboBoxPeriodicity.AutoCompleteCustomSource1"), resources.GetString("ComboBoxPeriodicity.AutoCompleteCustomSource2")})
        Me.ComboBoxPeriodicity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPeriodicity.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxPeriodicity, "ComboBoxPeriodicity")
        Me.ComboBoxPeriodicity.Name = "ComboBoxPeriodicity"
        '
        'LabelPeriodicity
        '
        resources.ApplyResources(Me.LabelPeriodicity, "LabelPeriodicity")
        Me.LabelPeriodicity.Name = "LabelPeriodicity"
        '
        'TextBoxEndDate
        '
        resources.ApplyResources(Me.TextBoxEndDate, "TextBoxEndDate")
        Me.TextBoxEndDate.Name = "TextBoxEndDate"
        '
        'LabelEndDate
        '
        resources.ApplyResources(Me.LabelEndDate, "LabelEndDate")
        Me.LabelEndDate.Name = "LabelEndDate"
        '
        'TextBoxStartDate
        '
        resources.ApplyResources(Me.TextBoxStartDate, "TextBoxStartDate")
        Me.TextBoxStartDate.Name = "TextBoxStartDate"
        '
        'LabelStartDate
        '
        resources.ApplyResources(Me.LabelStartDate, "LabelStartDate")
        Me.LabelStartDate.Name = "LabelStartDate"
        '
        'TextBoxTicker
        '
        resources.ApplyResources(Me.TextBoxTicker, "TextBoxTicker")
        Me.TextBoxTicker.Name = "TextBoxTicker"
        '
        'LabelTicker
        '
        resources.ApplyResources(Me.LabelTicker, "LabelTicker")
        Me.LabelTicker.Name = "LabelTicker"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        resources.ApplyResources(Me.ErrorProvider, "ErrorProvider")
        '
        'ButtonStartDate
        '
        resources.ApplyResources(Me.ButtonStartDate, "ButtonStartDate")
        Me.ButtonStartDate.Name = "ButtonStartDate"
        Me.ButtonStartDate.UseVisualStyleBackColor = True
        '
        'ButtonEndDate
        '
        resources.ApplyResources(Me.ButtonEndDate, "ButtonEndDate")
        Me.ButtonEndDate.Name = "ButtonEndDate"
        Me.ButtonEndDate.UseVisualStyleBackColor = True
        '
        'ButtonDataFields
        '
        resources.ApplyResources(Me.ButtonDataFields, "ButtonDataFields")
        Me.ButtonDataFields.Name = "ButtonDataFields"
        Me.ButtonDataFields.UseVisualStyleBackColor = True
        '
        'ButtonInsertAndNew
        '
        resources.ApplyResources(Me.ButtonInsertAndNew, "ButtonInsertAndNew")
        Me.ButtonInsertAndNew.Name = "ButtonInsertAndNew"
        Me.ButtonInsertAndNew.UseVisualStyleBackColor = True
        '
        'ButtonInsert
        '
        resources.ApplyResources(Me.ButtonInsert, "ButtonInsert")
        Me.ButtonInsert.Name = "ButtonInsert"
        Me.ButtonInsert.UseVisualStyleBackColor = True
        '
        'RefEditDataBeginning
        '
        Me.RefEditDataBeginning.AddressRangeAbsolute = False
        Me.RefEditDataBeginning.Connection = Nothing
        resources.ApplyResources(Me.RefEditDataBeginning, "RefEditDataBeginning")
        Me.RefEditDataBeginning.Name = "RefEditDataBeginning"
        Me.RefEditDataBeginning.ParentFormRefEdit = Nothing
        Me.RefEditDataBeginning.RefEditValue = String.Empty
        Me.RefEditDataBeginning.SheetAddRange = False
        Me.RefEditDataBeginning.ShortFormRefEdit = Nothing
        Me.RefEditDataBeginning.ViewRangeAll = True
        '
        'ManagerForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButtonInsertAndNew)
        Me.Controls.Add(Me.ButtonInsert)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSymbolLookup)
        Me.Controls.Add(Me.LabelCommentDataSource)
        Me.Controls.Add(Me.ComboBoxSourceOfData)
        Me.Controls.Add(Me.LabelSourceOfData)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ManagerForm"
        Me.ShowIcon = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSymbolLookup As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelCommentDataSource As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSourceOfData As System.Windows.Forms.ComboBox
    Friend WithEvents LabelSourceOfData As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelDataBeginning As System.Windows.Forms.Label
    Friend WithEvents ButtonAutorunMacro As System.Windows.Forms.Button
    Friend WithEvents TextBoxAutorunMacro As System.Windows.Forms.TextBox
    Friend WithEvents LabelAutorunMacro As System.Windows.Forms.Label
    Friend WithEvents TextBoxDataFields As System.Windows.Forms.TextBox
    Friend WithEvents LabelDataFields As System.Windows.Forms.Label
    Friend WithEvents TextBoxDataLocation As System.Windows.Forms.TextBox
    Friend WithEvents LabelDataLocation As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDataDirection As System.Windows.Forms.ComboBox
    Friend WithEvents LabelDataDirection As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPeriodicity As System.Windows.Forms.ComboBox
    Friend WithEvents LabelPeriodicity As System.Windows.Forms.Label
    Friend WithEvents TextBoxEndDate As System.Windows.Forms.TextBox
    Friend WithEvents LabelEndDate As System.Windows.Forms.Label
    Friend WithEvents TextBoxStartDate As System.Windows.Forms.TextBox
    Friend WithEvents LabelStartDate As System.Windows.Forms.Label
    Friend WithEvents TextBoxTicker As System.Windows.Forms.TextBox
    Friend WithEvents LabelTicker As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ButtonStartDate As System.Windows.Forms.Button
    Friend WithEvents ButtonEndDate As System.Windows.Forms.Button
    Friend WithEvents ButtonDataFields As System.Windows.Forms.Button
    Friend WithEvents ButtonInsertAndNew As System.Windows.Forms.Button
    Friend WithEvents ButtonInsert As System.Windows.Forms.Button

    Friend WithEvents RefEditDataBeginning As RefEditControl.Excel2010RefEdit
End Class
