' Stands in for the maker's range-address box (RefEditControl.Excel2010RefEdit): a text box that
' holds a range address.

Namespace RefEditControl

    Public Class Excel2010RefEdit
        Inherits UserControl

        Private WithEvents _textBox As New TextBox

        Public Event RefEditGotFocus(ByVal sender As TextBox)
        Public Event RefEditTextChanged(ByVal sender As TextBox)

        ''' <summary>The Excel application the address refers to.</summary>
        Public Property Connection As Object
        Public Property AddressRangeAbsolute As Boolean
        Public Property SheetAddRange As Boolean
        Public Property ViewRangeAll As Boolean
        Public Property ParentFormRefEdit As Form
        Public Property ShortFormRefEdit As Object

        Public Sub New()
            _textBox.Dock = DockStyle.Fill
            Controls.Add(_textBox)
            Height = _textBox.Height
        End Sub

        ''' <summary>The address text.</summary>
        Public Property RefEditValue As String
            Get
                Return _textBox.Text
            End Get
            Set(ByVal value As String)
                _textBox.Text = value
            End Set
        End Property

        Private Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _textBox.GotFocus
            RaiseEvent RefEditGotFocus(_textBox)
        End Sub

        Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _textBox.TextChanged
            RaiseEvent RefEditTextChanged(_textBox)
        End Sub
    End Class

End Namespace
