<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataFieldsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataFieldsForm))
        Me.CheckBoxDate = New System.Windows.Forms.CheckBox
        Me.CheckBoxOpenPrice = New System.Windows.Forms.CheckBox
        Me.CheckBoxHighPrice = New System.Windows.Forms.CheckBox
        Me.CheckBoxLowPrice = New System.Windows.Forms.CheckBox
        Me.CheckBoxClosePrice = New System.Windows.Forms.CheckBox
        Me.CheckBoxVolume = New System.Windows.Forms.CheckBox
        Me.CheckBoxOpenInterest = New System.Windows.Forms.CheckBox
        Me.CheckBoxAdjustedClose = New System.Windows.Forms.CheckBox
        Me.CheckBoxDividends = New System.Windows.Forms.CheckBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CheckBoxDate
        '
        resources.ApplyResources(Me.CheckBoxDate, "CheckBoxDate")
        Me.CheckBoxDate.Checked = True
        Me.CheckBoxDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDate.Name = "CheckBoxDate"
        Me.CheckBoxDate.UseVisualStyleBackColor = True
        '
        'CheckBoxOpenPrice
        '
        resources.ApplyResources(Me.CheckBoxOpenPrice, "CheckBoxOpenPrice")
        Me.CheckBoxOpenPrice.Checked = True
        Me.CheckBoxOpenPrice.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxOpenPrice.Name = "CheckBoxOpenPrice"
        Me.CheckBoxOpenPrice.UseVisualStyleBackColor = True
        '
        'CheckBoxHighPrice
        '
        resources.ApplyResources(Me.CheckBoxHighPrice, "CheckBoxHighPrice")
        Me.CheckBoxHighPrice.Checked = True
        Me.CheckBoxHighPrice.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxHighPrice.Name = "CheckBoxHighPrice"
        Me.CheckBoxHighPrice.UseVisualStyleBackColor = True
        '
        'CheckBoxLowPrice
        '
        resources.ApplyResources(Me.CheckBoxLowPrice, "CheckBoxLowPrice")
        Me.CheckBoxLowPrice.Checked = True
        Me.CheckBoxLowPrice.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLowPrice.Name = "CheckBoxLowPrice"
        Me.CheckBoxLowPrice.UseVisualStyleBackColor = True
        '
        'CheckBoxClosePrice
        '
        resources.ApplyResources(Me.CheckBoxClosePrice, "CheckBoxClosePrice")
        Me.CheckBoxClosePrice.Checked = True
        Me.CheckBoxClosePrice.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxClosePrice.Name = "CheckBoxClosePrice"
        Me.CheckBoxClosePrice.UseVisualStyleBackColor = True
        '
        'CheckBoxVolume
        '
        resources.ApplyResources(Me.CheckBoxVolume, "CheckBoxVolume")
        Me.CheckBoxVolume.Checked = True
        Me.CheckBoxVolume.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxVolume.Name = "CheckBoxVolume"
        Me.CheckBoxVolume.UseVisualStyleBackColor = True
        '
        'CheckBoxOpenInterest
        '
        resources.ApplyResources(Me.CheckBoxOpenInterest, "CheckBoxOpenInterest")
        Me.CheckBoxOpenInterest.Checked = True
        Me.CheckBoxOpenInterest.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxOpenInterest.Name = "CheckBoxOpenInterest"
        Me.CheckBoxOpenInterest.UseVisualStyleBackColor = True
        '
        'CheckBoxAdjustedClose
        '
        resources.ApplyResources(Me.CheckBoxAdjustedClose, "CheckBoxAdjustedClose")
        Me.CheckBoxAdjustedClose.Checked = True
        Me.CheckBoxAdjustedClose.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAdjustedClose.Name = "CheckBoxAdjustedClose"
        Me.CheckBoxAdjustedClose.UseVisualStyleBackColor = True
        '
        'CheckBoxDividends
        '
        resources.ApplyResources(Me.CheckBoxDividends, "CheckBoxDividends")
        Me.CheckBoxDividends.Checked = True
        Me.CheckBoxDividends.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDividends.Name = "CheckBoxDividends"
        Me.CheckBoxDividends.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'DataFieldsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.CheckBoxDividends)
        Me.Controls.Add(Me.CheckBoxAdjustedClose)
        Me.Controls.Add(Me.CheckBoxOpenInterest)
        Me.Controls.Add(Me.CheckBoxVolume)
        Me.Controls.Add(Me.CheckBoxClosePrice)
        Me.Controls.Add(Me.CheckBoxLowPrice)
        Me.Controls.Add(Me.CheckBoxHighPrice)
        Me.Controls.Add(Me.CheckBoxOpenPrice)
        Me.Controls.Add(Me.CheckBoxDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataFieldsForm"
        Me.ShowIcon = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxDate As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOpenPrice As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHighPrice As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLowPrice As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxClosePrice As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxVolume As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOpenInterest As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAdjustedClose As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDividends As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
