' Stands in for the maker's registration dialogs (RegistrationForm.RegistrationForm and
' RegistrationInfoForm). No key is ever accepted: registering always fails.

Namespace RegistrationForm

    ''' <summary>
    ''' Asks for name, e-mail and key. Register checks that each field is filled, then reports
    ''' TextRegistrationError: there is no key that registers the product.
    ''' </summary>
    Public Class RegistrationForm
        Inherits Form

        Public Property GroupNameProduct As String
        Public Property GroupProduct As Long
        Public Property secredIDstring As String
        Public Property TextErrorField As String
        Public Property TextRegistrationError As String
        Public Property TextRegistrationSuccessfull As String
        Public Property TextTitleProject As String

        Private ReadOnly _fields As New List(Of TextBox)
        Private WithEvents _buttonRegister As New Button With {.Text = "Register", .AutoSize = True}
        Private ReadOnly _buttonClose As New Button With {.Text = "Close", .DialogResult = DialogResult.Cancel, .AutoSize = True}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim table As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Padding = New Padding(8)}
            For Each caption As String In {"Name", "E-mail", "Key"}
                Dim field As New TextBox With {.Width = 260, .Tag = caption}
                table.Controls.Add(New Label With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left})
                table.Controls.Add(field)
                _fields.Add(field)
            Next
            table.Controls.Add(_buttonClose)
            table.Controls.Add(_buttonRegister)
            Controls.Add(table)
            AcceptButton = _buttonRegister
            CancelButton = _buttonClose
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Text = TextTitleProject
            MyBase.OnLoad(e)
        End Sub

        Private Sub ButtonRegister_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _buttonRegister.Click
            For Each field As TextBox In _fields
                If field.Text.Trim() = String.Empty Then
                    ' The message marks the field name with a pair of double quotes, as in SettingsForm.
                    MsgBox(Replace(TextErrorField, """""", CStr(field.Tag)), MsgBoxStyle.Exclamation, TextTitleProject)
                    field.Focus()
                    Exit Sub
                End If
            Next
            MsgBox(TextRegistrationError, MsgBoxStyle.Critical, TextTitleProject)
        End Sub
    End Class

    ''' <summary>
    ''' Shows to whom the product is registered, the e-mail and the included modules, as given.
    ''' </summary>
    Public Class RegistrationInfoForm
        Inherits Form

        Public Property GroupNameProduct As String
        Public Property GroupProduct As Long
        Public Property secredIDstring As String
        Public Property TextErrorField As String
        Public Property TextRegistrationError As String
        Public Property TextRegistrationSuccessfull As String
        Public Property TextTitleProject As String
        Public Property TextRegisteredTo As String
        Public Property TextEmail As String
        Public Property TextIncludedModules As String

        Private ReadOnly _panel As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(8)}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Controls.Add(_panel)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Text = TextTitleProject
            For Each info As String In {TextRegisteredTo, TextEmail, TextIncludedModules}
                _panel.Controls.Add(New Label With {.Text = info, .AutoSize = True})
            Next
            Dim buttonOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .AutoSize = True}
            _panel.Controls.Add(buttonOk)
            AcceptButton = buttonOk
            MyBase.OnLoad(e)
        End Sub
    End Class

End Namespace
