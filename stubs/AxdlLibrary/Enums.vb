' Stands in for the maker's quote loader (AxdlLibrary), which reads local CSV files here: the exchanges it names.
Namespace AxdlLibrary.Enums

    Public Enum StockExchange
        NYSE
        NASDAQ
        NYSEMKT
        NYSEARCA
        OTC
        Toronto
        TSXV
        USINDICE
    End Enum

End Namespace
