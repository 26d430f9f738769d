' Stands in for the maker's quote loader (AxdlLibrary), which reads local CSV files here: the requests it answers.
Namespace AxdlLibrary.Api.Requests

    ''' <summary>
    ''' One request of MainLoader; its events hand it over, its type says what was asked.
    ''' </summary>
    Public MustInherit Class AxdlRequest

        ''' <summary>
        ''' The file the request reads: it stands where the maker's loader had the server address.
        ''' </summary>
        Public Property GetRequestUrl As String

        ''' <summary>
        ''' The Load...Response of the request's kind, set before OnRequestFinished; Nothing when
        ''' the request failed.
        ''' </summary>
        Public Property Response As Object

    End Class

    Public Class LoadYahooHistoricalDataRequest
        Inherits AxdlRequest
    End Class

    Public Class LoadGoogleHistoricalDataRequest
        Inherits AxdlRequest
    End Class

    Public Class LoadPIFINHistoricalDataRequest
        Inherits AxdlRequest
    End Class

    Public Class LoadYahooDividendsDataRequest
        Inherits AxdlRequest
    End Class

    ''' <summary>
    ''' A request for a chain's expiration dates. The stand-in never sends one: its option requests
    ''' read the whole chain at once.
    ''' </summary>
    Public Class LoadOptionExpirationDatesRequest
        Inherits AxdlRequest
    End Class

    Public Class LoadYahooOptionsDataRequest
        Inherits AxdlRequest
    End Class

    Public Class LoadCBOEOptionDataRequest
        Inherits AxdlRequest
    End Class

End Namespace
