' Stands in for the maker's shared message library (zaltaRio.Shared): the message store.

Namespace zaltaRio.Shared

    Public Enum MessageType
        BulkQuotesXLFunParametersNotValid
    End Enum

    Public Class Language

        Public Shared Function MessageStore(ByVal type As MessageType) As String
            Select Case type
                Case MessageType.BulkQuotesXLFunParametersNotValid
                    Return "The function parameters are not valid."
            End Select
            Return String.Empty
        End Function
    End Class

End Namespace
