' Defines a serializable exception whose default message is looked up in the shared message store
' under the invalid-parameters message type.
Imports zaltaRio.Shared

<Serializable()> _
Public Class BulkQuotesXLFunParametersNotValidException
    Inherits Exception
    Public Sub New()
        MyBase.New(Language.MessageStore(MessageType.BulkQuotesXLFunParametersNotValid))
    End Sub
    Public Sub New(ByVal e As Exception)
        MyBase.New(Language.MessageStore(MessageType.BulkQuotesXLFunParametersNotValid), e)
    End Sub
    ''' <summary>
    ''' Unlike the other two constructors, this one uses the given string as the message itself
    ''' rather than looking one up in the message store.
    ''' </summary>
    Public Sub New(ByVal Parameter As String)
        MyBase.New(Parameter)
    End Sub
End Class
