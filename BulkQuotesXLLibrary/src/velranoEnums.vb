''' <summary>
''' Gathers the library's enumerations as types nested inside one class, so outside code names them
''' as velranoEnums.EnumName.Member; the class has no state or methods, so no call order applies.
''' Every enum here except ColumnNameTable is numbered from zero in declaration order. Because an
''' enum variable defaults to zero, each first member is what an unassigned variable of that type
''' holds.
''' </summary>
Public Class velranoEnums

    ''' <summary>
    ''' Call members take 0 through 6, Strike takes 7 and put members take 8 through 14, so each put
    ''' member equals its call counterpart plus 8; for example, BidCall is 1 and BidPut is 9.
    ''' </summary>
    Public Enum mOptClassic
        NameCall
        BidCall
        AskCall
        LastSalePriceCall
        ChangeCall
        VolumeCall
        OpenInterestCall
        Strike
        NamePut
        BidPut
        AskPut
        LastSalePricePut
        ChangePut
        VolumePut
        OpenInterestPut
    End Enum

    Public Enum TypeFunctions
        AllFunctions
        TrendIndicators
        VolatilityIndicators
        MomentumIndicators
        MarketStrengthIndicators
        SupportandResistanceIndicators
        BasicFunctions
        StatisticalFunctions
        AlertFunctions
        ToolDeveloper
    End Enum

    Public Enum typeChartSize
        typeSmall
        typeNormal
    End Enum

    Public Enum IndexChartStill
        IndexStyleChartDark
        IndexStyleChartLight
    End Enum

    Public Enum EnumTypeFunctionsTA
        Alert
        BillWilliamsProfitunity
        Values
        Run
    End Enum

    ''' <summary>
    ''' The three codes are numbered 0 to 2, so CodeParametersAreNotValid is also the default value
    ''' of an unassigned variable.
    ''' </summary>
    Public Enum CodeErrorBulkQuoresXL
        CodeParametersAreNotValid
        CodeErrorAddress
        CodeErrorNotSheet
    End Enum

    Public Enum ColumnNameTable
        ''' <summary>
        ''' Numbering starts at 1 instead of zero, so the eleven members run from 1 through 11 and
        ''' ColumnLastStatusMessage is 11.
        ''' </summary>
        ColumnTicker = 1
        ColumnStartDate
        ColumnEndDate
        ColumnPeriodicity
        ColumnDataDirection
        ColumnDataLocation
        ColumnDataBeginning
        ColumnDataSource
        ColumnDataFields
        ColumnAutorunMacro
        ColumnLastStatusMessage
    End Enum

    Public Enum TypeViewOptions
        Classic
        Standart
    End Enum

    Public Enum IndexTableStil
        IndexTableStillBlue
        IndexTableStillGreen
        IndexTableStillYellow
        IndexTableStillNone
    End Enum

    Public Enum Order
        Ascending
        Descending
    End Enum

    ''' <summary>
    ''' Members carry 0 to 6 in the listed order, so reordering them changes the integer behind each
    ''' request type.
    ''' </summary>
    Public Enum TypeManagerRequest
        YahooHistAdjValues
        YahooHistNoAdjValues
        YahooDividends
        YahooOptions
        Pifin
        GoogleHist
        CBOEOptions
    End Enum

    Public Enum ProcessExecute
        ExecuteDownloadAndRunMacro
        ExecuteRunMacro
    End Enum

    ''' <summary>
    ''' Hold is 0, so a freshly declared variable of this type reads as Hold until it is assigned
    ''' Buy (1) or Sell (2).
    ''' </summary>
    Public Enum EnumAlertFunctions
        Hold
        Buy
        Sell
    End Enum

    ''' <summary>
    ''' None sits last at 12 and ASCII is 0, so adding a format ahead of None raises None's value.
    ''' </summary>
    Public Enum typeDataFormatExportData
        ASCII
        SC_4
        Metastock
        Metastock_m
        Metastock_r
        Metastock_d
        Metastock_db
        CSV
        Quicken
        Excel
        Walmaster
        tsv
        None
    End Enum
    ''' <summary>
    ''' Only two members exist: FTB is 0 and FBT is 1.
    ''' </summary>
    Public Enum TypeDirectionOfData
        FTB
        FBT
    End Enum
    ''' <summary>
    ''' The ten members run from 0 for WebYahooServer to 9 for WebMSNMoney.
    ''' </summary>
    Public Enum TypeWebRequest
        WebYahooServer
        WebGoogleServer
        WebPiFinServer
        WebYahooServerDividends
        WebCboeServerOptions
        WebYahooServerOptions
        WebYahooServerFree15mDelayedQuotes
        WebYahooServerSummaryQuotes
        WebYahooServerOrderBookQuotes
        WebMSNMoney
    End Enum

    ''' <summary>
    ''' keyNone comes last with value 89, one past keyTool_StockChart at 88, so its value equals the
    ''' count of the other members. Inserting a key anywhere shifts every later value, keyNone's
    ''' included.
    ''' </summary>
    Public Enum keyFunctions
        keyAcceleration
        keyAccumulationDistribution
        keyAdvanceDeclineLine
        keyAroonDown
        keyAroonOscillator
        keyAroonUp
        keyAverageChanges
        keyAverageNegativeChanges
        keyAverageOfVolumeROC
        keyAveragePositiveChanges
        keyAverageTrueRange
        keyBalanceOfPower
        keyBillWilliamsProfitunity
        keyBollingerBand
        KeyBollingerBandPercent
        keyBollingerBandWidth
        keyBreadthAdvanceDecline
        keyCCI
        keyCCIAlert
        keyChaikinADOscillator
        keyChaikinMoneyFlow
        keyChange
        keyCorrelationCoefficient
        keyCovariance
        keyCumulativeSum
        keyDEMA
        keyEaseOfMovement
        keyEnvelope
        keyExpMovAvg
        keyExpMovAvgDiff
        keyExpMovAvgFactor
        keyExpMovAvgFactorDiff
        keyFosbackUnchangedIssues
        keyHighValue
        keyHughesBreadthIndex
        keyLinearWeightedMovAvg
        keyLinearWeightedMovAvgDiff
        keyLowValue
        keyMACD
        keyMarketFacilitationIndex
        keyMcClellanOscillator
        keyMcClellanSumIndex
        keyMean
        keyMedianPrice
        keyMomentum
        keyMorrisDailyPressure
        keyMovAvg
        keyMovAvgDiff
        keyNegativeChanges
        keyNegativeChangesSum
        keyNicoski
        keyOBVOscillator
        keyOBVwithAverageVolume
        keyOnBalanceVolume
        keyPercentChange
        keyPerformance
        keyPositiveChanges
        keyPositiveChangesSum
        keyPositiveNegativeChangesDiff
        keyPriceOscillatorPercentDiff
        keyPriceOscillatorPointsDiff
        keyQstickIndicator
        keyRSI
        keyRSIAlert
        keyStandardDeviation
        keyStochasticOscillator
        keyStochasticOscillatorAlert
        keySumLag
        KeyTEMA
        keyTrueRange
        keyTypicalPrice
        keyVariance
        keyVolatility
        keyVolatilityChaikin
        keyVolumeOscillatorPercentDiff
        keyVolumeOscillatorPointsDiff
        keyWeightedClose
        keyWilderRSI
        keyWilderRSIAlert
        keyWilliamsR
        keyWilliamsRAlert
        ''' <summary>
        ''' The keyTool_ members take 81 through 88, after all indicator keys and before keyNone.
        ''' </summary>
        keyTool_ClearRNG
        keyTool_CopyData
        keyTool_CreateSummary
        keyTool_ExportData
        keyTool_PrevClose
        keyTool_TickerHeader
        keyTool_TransposeData
        keyTool_StockChart
        keyNone
    End Enum

End Class
