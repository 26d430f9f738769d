' Stands in for the maker's About box (AboutLibrary.AboutForm): it shows the assembly information
' it is given.

Namespace AboutLibrary

    Public Class AboutForm
        Inherits Form

        Public Property AssemblyInfoProgect As AssemblyInfo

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
            With AssemblyInfoProgect
                Text = "About " & .Title
                For Each info As String In {.Title, "Version " & .Version.ToString(), .Copyright, .Description}
                    _panel.Controls.Add(New Label With {.Text = info, .AutoSize = True})
                Next
            End With
            Dim buttonOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .AutoSize = True}
            _panel.Controls.Add(buttonOk)
            AcceptButton = buttonOk
            MyBase.OnLoad(e)
        End Sub
    End Class

End Namespace
