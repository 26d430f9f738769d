' Stands in for the maker's quote loader (AxdlLibrary), which reads local CSV files here: the answers to its requests.

Namespace AxdlLibrary.Api.Responses

    Public Class LoadYahooHistoricalDataResponse
        Public Property HistoricalData As YahooHistoricalData
    End Class

    Public Class LoadGoogleHistoricalDataResponse
        Public Property HistoricalData As GoogleHistoricalData
    End Class

    Public Class LoadPIFINHistoricalDataResponse
        Public Property PIFINHistoricalData As PIFINHistoricalData
    End Class

    Public Class LoadYahooDividendsDataResponse
        Public Property YahooDividendData As YahooDividendData
    End Class

    Public Class LoadYahooOptionsDataResponse
        Public Property YahooOptionData As YahooOptionsData
    End Class

    Public Class LoadCBOEOptionDataResponse
        Public Property Stock As CBOEStock
    End Class

End Namespace
