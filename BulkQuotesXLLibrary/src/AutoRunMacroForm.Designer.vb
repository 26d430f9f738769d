<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoRunMacroForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoRunMacroForm))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.LabelCategory = New System.Windows.Forms.Label()
        Me.ListBoxCategory = New System.Windows.Forms.ListBox()
        Me.ListBoxFunctions = New System.Windows.Forms.ListBox()
        Me.LabelFunction = New System.Windows.Forms.Label()
        Me.ListBoxMacroFunctions = New System.Windows.Forms.ListBox()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.RichTextBoxDescription = New System.Windows.Forms.RichTextBox()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonRightAll = New System.Windows.Forms.Button()
        Me.ButtonLeft = New System.Windows.Forms.Button()
        Me.ButtonRight = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ButtonLeftAll = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelCategory)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListBoxCategory)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ListBoxFunctions)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LabelFunction)
        '
        'LabelCategory
        '
        resources.ApplyResources(Me.LabelCategory, "LabelCategory")
        Me.LabelCategory.Name = "LabelCategory"
        '
        'ListBoxCategory
        '
        resources.ApplyResources(Me.ListBoxCategory, "ListBoxCategory")
        Me.ListBoxCategory.FormattingEnabled = True
        Me.ListBoxCategory.Name = "ListBoxCategory"
        '
        'ListBoxFunctions
        '
        resources.ApplyResources(Me.ListBoxFunctions, "ListBoxFunctions")
        Me.ListBoxFunctions.FormattingEnabled = True
        Me.ListBoxFunctions.Name = "ListBoxFunctions"
        '
        'LabelFunction
        '
        resources.ApplyResources(Me.LabelFunction, "LabelFunction")
        Me.LabelFunction.Name = "LabelFunction"
        '
        'ListBoxMacroFunctions
        '
        resources.ApplyResources(Me.ListBoxMacroFunctions, "ListBoxMacroFunctions")
        Me.ListBoxMacroFunctions.FormattingEnabled = True
        Me.ListBoxMacroFunctions.Name = "ListBoxMacroFunctions"
        '
        'LabelDescription
        '
        resources.ApplyResources(Me.LabelDescription, "LabelDescription")
        Me.LabelDescription.Name = "LabelDescription"
        '
        'RichTextBoxDescription
        '
        resources.ApplyResources(Me.RichTextBoxDescription, "RichTextBoxDescription")
        Me.RichTextBoxDescription.Name = "RichTextBoxDescription"
        Me.RichTextBoxDescription.ReadOnly = True
        '
        'ButtonSave
        '
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ButtonRightAll
        '
        Me.ButtonRightAll.Image = My.Resources.AR
        resources.ApplyResources(Me.ButtonRightAll, "ButtonRightAll")
        Me.ButtonRightAll.Name = "ButtonRightAll"
        Me.ButtonRightAll.UseVisualStyleBackColor = True
        '
        'ButtonLeft
        '
        Me.ButtonLeft.Image = My.Resources.AW
        resources.ApplyResources(Me.ButtonLeft, "ButtonLeft")
        Me.ButtonLeft.Name = "ButtonLeft"
        Me.ButtonLeft.UseVisualStyleBackColor = True
        '
        'ButtonRight
        '
        Me.ButtonRight.Image = My.Resources.AX
        resources.ApplyResources(Me.ButtonRight, "ButtonRight")
        Me.ButtonRight.Name = "ButtonRight"
        Me.ButtonRight.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RichTextBoxDescription)
        Me.Panel1.Controls.Add(Me.LabelDescription)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.SplitContainer1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 2, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ListBoxMacroFunctions)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ButtonLeftAll)
        Me.Panel3.Controls.Add(Me.ButtonRight)
        Me.Panel3.Controls.Add(Me.ButtonRightAll)
        Me.Panel3.Controls.Add(Me.ButtonLeft)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'ButtonLeftAll
        '
        Me.ButtonLeftAll.Image = My.Resources.ZL
        resources.ApplyResources(Me.ButtonLeftAll, "ButtonLeftAll")
        Me.ButtonLeftAll.Name = "ButtonLeftAll"
        Me.ButtonLeftAll.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ButtonSave)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'AutoRunMacroForm
        '
        Me.AcceptButton = Me.ButtonSave
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AutoRunMacroForm"
        Me.ShowIcon = False
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents LabelCategory As System.Windows.Forms.Label
    Friend WithEvents ListBoxCategory As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxFunctions As System.Windows.Forms.ListBox
    Friend WithEvents LabelFunction As System.Windows.Forms.Label
    Friend WithEvents ButtonLeft As System.Windows.Forms.Button
    Friend WithEvents ButtonRight As System.Windows.Forms.Button
    Friend WithEvents ListBoxMacroFunctions As System.Windows.Forms.ListBox
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents RichTextBoxDescription As System.Windows.Forms.RichTextBox
    Friend WithEvents ButtonRightAll As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ButtonLeftAll As System.Windows.Forms.Button
End Class
