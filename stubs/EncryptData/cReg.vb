' Stands in for the maker's licence check (EncryptData.cReg). It always refuses: there is no key,
' setting or date that makes the product registered.

Namespace EncryptData

    Public Class cReg

        Public Property GroupProduct As Long

        Public Sub New(ByVal groupNameProduct As String, ByVal secredID As String)
        End Sub

        Public Function IsRegistered() As Boolean
            Return False
        End Function

        Public ReadOnly Property IsTrial As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property RestDays As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property AllowedOptions As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property RegisteredName As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property RegisteredEmail As String
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The modules a registration includes: none.
        ''' </summary>
        Public Function ShowRegistrationInformationGroupProduct() As String
            Return String.Empty
        End Function
    End Class

End Namespace
