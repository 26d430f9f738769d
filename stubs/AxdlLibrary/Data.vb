' Stands in for the maker's quote loader (AxdlLibrary), which reads local CSV files here: the quote data it hands back.
Namespace AxdlLibrary.Api.Data

    ''' <summary>
    ''' One bar of a history: a day, or a week or month built from its days.
    ''' </summary>
    Public MustInherit Class HistoricalParameter
        Public Property QuoteDate As Date
        Public Property Open As Decimal
        Public Property High As Decimal
        Public Property Low As Decimal
        Public Property Close As Decimal
        Public Property Volume As Decimal

        ''' <summary>
        ''' Takes the bar's values from a file line (columns Date, Open, High, Low, Close, Volume).
        ''' </summary>
        Friend Overridable Sub Read(ByVal record As CsvRecord)
            QuoteDate = record.Day("Date")
            Open = record.Number("Open")
            High = record.Number("High")
            Low = record.Number("Low")
            Close = record.Number("Close")
            Volume = record.Number("Volume")
        End Sub

        ''' <summary>
        ''' Adds a later day of the same week or month: the bar keeps its date and open, takes the
        ''' highest high, the lowest low, the later close, and sums the volume.
        ''' </summary>
        Friend Overridable Sub Merge(ByVal later As HistoricalParameter)
            High = Math.Max(High, later.High)
            Low = Math.Min(Low, later.Low)
            Close = later.Close
            Volume += later.Volume
        End Sub
    End Class

    Public Class YahooHistoricalParameter
        Inherits HistoricalParameter
        Public Property AdjClose As Decimal

        Friend Overrides Sub Read(ByVal record As CsvRecord)
            MyBase.Read(record)
            AdjClose = record.Number("AdjClose")
        End Sub

        Friend Overrides Sub Merge(ByVal later As HistoricalParameter)
            MyBase.Merge(later)
            AdjClose = DirectCast(later, YahooHistoricalParameter).AdjClose
        End Sub
    End Class

    Public Class GoogleHistoricalParameter
        Inherits HistoricalParameter
        Public Property AdjClose As Decimal

        Friend Overrides Sub Read(ByVal record As CsvRecord)
            MyBase.Read(record)
            AdjClose = record.Number("AdjClose")
        End Sub

        Friend Overrides Sub Merge(ByVal later As HistoricalParameter)
            MyBase.Merge(later)
            AdjClose = DirectCast(later, GoogleHistoricalParameter).AdjClose
        End Sub
    End Class

    Public Class PIFINHistoricalParameter
        Inherits HistoricalParameter
        Public Property OpenInterest As Decimal

        Friend Overrides Sub Read(ByVal record As CsvRecord)
            MyBase.Read(record)
            OpenInterest = record.Number("OpenInterest")
        End Sub
    End Class

    ''' <summary>
    ''' Yahoo history, newest bar first.
    ''' </summary>
    Public Class YahooHistoricalData
        Public Property TickerName As String
        Public Property ParameterList As List(Of YahooHistoricalParameter)
    End Class

    ''' <summary>
    ''' Google history, newest bar first.
    ''' </summary>
    Public Class GoogleHistoricalData
        Public Property TickerName As String
        Public Property ParameterList As List(Of GoogleHistoricalParameter)
    End Class

    ''' <summary>
    ''' PIFIN history, oldest day first.
    ''' </summary>
    Public Class PIFINHistoricalData
        Public Property TickerName As String
        Public Property ParameterList As List(Of PIFINHistoricalParameter)
    End Class

    Public Class YahooDividend
        Public Property DividendDate As Date
        Public Property Dividend As Decimal
    End Class

    ''' <summary>
    ''' Yahoo dividends, oldest first.
    ''' </summary>
    Public Class YahooDividendData
        Public Property TickerName As String
        Public Property Dividends As List(Of YahooDividend)
    End Class

    ''' <summary>
    ''' One option of a chain, read from a line with the columns Expiration, Strike, Symbol, Last,
    ''' Change, Bid, Ask, Volume, OpenInterest.
    ''' </summary>
    Public Class YahooOption
        Public Property Name As String
        Public Property ExpirationDate As Date
        Public Property Strike As Decimal
        Public Property LastSalePrice As Decimal
        Public Property Change As Decimal
        Public Property Bid As Decimal
        Public Property Ask As Decimal
        Public Property Volume As Decimal
        Public Property OpenInterest As Decimal

        Friend Sub New(ByVal record As CsvRecord)
            Name = record.Text("Symbol")
            ExpirationDate = record.Day("Expiration")
            Strike = record.Number("Strike")
            LastSalePrice = record.Number("Last")
            Change = record.Number("Change")
            Bid = record.Number("Bid")
            Ask = record.Number("Ask")
            Volume = record.Number("Volume")
            OpenInterest = record.Number("OpenInterest")
        End Sub
    End Class

    ''' <summary>
    ''' A Yahoo option chain; each list is in ascending order of expiration, then strike.
    ''' </summary>
    Public Class YahooOptionsData
        Public Property Name As String
        Public Property CallOptions As List(Of YahooOption)
        Public Property PutOptions As List(Of YahooOption)
    End Class

    ''' <summary>
    ''' One CBOE option, read from a line with the same columns as a Yahoo option (Change is its
    ''' Net).
    ''' </summary>
    Public Class CBOEOption
        Public Property Name As String
        Public Property ExpirationDate As Date
        Public Property Strike As Decimal
        Public Property LastSalePrice As Decimal
        Public Property Net As Decimal
        Public Property Bid As Decimal
        Public Property Ask As Decimal
        Public Property Volume As Decimal
        Public Property OpenInterest As Decimal

        Friend Sub New(ByVal record As CsvRecord)
            Name = record.Text("Symbol")
            ExpirationDate = record.Day("Expiration")
            Strike = record.Number("Strike")
            LastSalePrice = record.Number("Last")
            Net = record.Number("Change")
            Bid = record.Number("Bid")
            Ask = record.Number("Ask")
            Volume = record.Number("Volume")
            OpenInterest = record.Number("OpenInterest")
        End Sub
    End Class

    ''' <summary>
    ''' The underlying stock's quote (columns Name, Date, Price, Change, Bid, Ask, Size, Volume) and
    ''' its option chain, each list in ascending order of expiration, then strike.
    ''' </summary>
    Public Class CBOEStock
        Public Property Name As String
        Public Property StockDate As Date
        Public Property Price As Decimal
        Public Property Net As Decimal
        Public Property Bid As Decimal
        Public Property Ask As Decimal
        Public Property Size As Decimal
        Public Property Volume As Decimal
        Public Property CallOptions As List(Of CBOEOption)
        Public Property PutOptions As List(Of CBOEOption)
    End Class

End Namespace
