' Turns worksheet ranges into indicator series and runs sheet tools, all as private shared members
' of the partial class cRumMacros. Each indicator wrapper first asks cSheetExcelBulkQuotes to read
' the range into an array. Single-column inputs go through PrepareData and multi-column price
' matrices through PrepareDataHLOCV. Only when that read reports success does the wrapper hand the
' array, with any period or type arguments, to the same-named mTA4Net routine. A failed read and a
' caught exception both end in Nothing, so a caller needs only one null check. A Select Case maps
' velranoEnums.keyFunctions values to name strings, and the tool wrappers forward to
' cSheetExcelBulkQuotes sheet operations and report True only when the forwarded call does.
Imports System.Windows
Imports TA4Net
Imports Microsoft.Office.Interop
Imports BulkQuotesXLLibrary.velranoEnums


Partial Public Class cRumMacros

#Region "ImportedProtectedFunctions"

    ''' <summary>
    ''' PrepareDataHLOCV takes header slots in the order open, high, low, close, volume, as every
    ''' call in this file shows. Here hd fills the close slot and vl the volume slot, and open, high
    ''' and low stay Nothing. Because every parameter is ByRef, any change PrepareDataHLOCV makes to
    ''' rng, hd, vl or order reaches the caller's own variables.
    ''' </summary>
    Private Shared Function ProverkakeyOnBalanceVolume(ByRef rng As String, ByRef hd As String, _
                                                   ByRef vl As String, ByRef order As Order) As Double()
        ' res is replaced only by the indicator output, so it is still Nothing on every path that
        ' fails before the last statement of the Try.
        Dim res() As Double
        res = Nothing

        Try
            Dim prices(,) As Double = Nothing
            Dim muls() As Double = Nothing

            ' prices is filled through the ByRef argument. When the read returns False, Exit
            ' Function returns the default of Double(), which is Nothing, so
            ' mTA4Net.OnBalanceVolume never sees the unfilled array.
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(prices, rng, Nothing, Nothing, Nothing, hd, vl, order) = False Then Exit Function
            ' Whatever the indicator returns, Nothing included, passes through muls to res
            ' unchanged; nothing here checks its length against the rows read.
            muls = mTA4Net.OnBalanceVolume(prices)
            res = muls
        Catch ex As Exception

        End Try

        ' The empty Catch discards the exception, and control arrives here with res still Nothing
        ' because the assignment to res is the final statement inside the Try.
        Return res
    End Function

    ''' <summary>
    ''' Single-column pattern that most wrappers below repeat: PrepareData reads the column named by
    ''' hd from rng, in the given order, into espres. days is forwarded unchanged, so its valid
    ''' range is whatever mTA4Net.PercentChange accepts.
    ''' </summary>
    Private Shared Function ProverkakeyPercentChange(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing

            ' The Boolean is tested before espres is used, so a read that reports failure never
            ' reaches mTA4Net. The function then returns Nothing through Exit Function.
            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.PercentChange(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Performance takes the series alone; unlike its neighbours there is no period to forward.
    ''' </summary>
    Private Shared Function ProverkakeyPerformance(ByRef rng As String, ByRef hd As String, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing

            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.Performance(espres)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Same read-then-compute flow as ProverkakeyPercentChange; only the mTA4Net routine differs.
    ''' ProverkaStringKeyTools names this key "PositiveGains", not the routine name.
    ''' </summary>
    Private Shared Function ProverkakeyPositiveChanges(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.PositiveChanges(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Same flow with mTA4Net.PositiveChangesSum and days. Here the key string "PositiveChangesSum"
    ''' does match the routine name.
    ''' </summary>
    Private Shared Function ProverkakeyPositiveChangesSum(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.PositiveChangesSum(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Same flow with mTA4Net.PositiveNegativeChangesDiff. Its key string is
    ''' "PositiveNegativeGainsDiff", so routine and key names cannot be assumed to match when keys
    ''' are added.
    ''' </summary>
    Private Shared Function ProverkakeyPositiveNegativeChangesDiff(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.PositiveNegativeChangesDiff(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' The parameters arrive as type, shortParam, longParam, but mTA4Net receives series,
    ''' shortParam, longParam, type. Anyone editing this call must reorder deliberately rather than
    ''' copy the signature's order.
    ''' </summary>
    Private Shared Function ProverkakeyPriceOscillatorPercentDiff(ByRef rng As String, ByRef hd As String, ByRef type As Integer, ByRef shortParam As Integer, _
                                                       ByRef longParam As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            ' CType from Integer to an enum does not validate in Visual Basic. A number with no
            ' named member of axltaMovingAverageType is passed on as that raw value. Nothing here
            ' compares shortParam with longParam either.
            muls = mTA4Net.PriceOscillatorPercentDiff(espres, shortParam, longParam, CType(type, CTAFunctions.axltaMovingAverageType))
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Same read and argument reordering as the percent-difference wrapper above, calling the
    ''' points-difference routine instead.
    ''' </summary>
    Private Shared Function ProverkakeyPriceOscillatorPointsDiff(ByRef rng As String, ByRef hd As String, ByRef type As Integer, ByRef shortParam As Integer, _
                                                         ByRef longParam As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            ' type is converted the same way as in ProverkakeyPriceOscillatorPercentDiff, with no range
            ' check.
            muls = mTA4Net.PriceOscillatorPointsDiff(espres, shortParam, longParam, CType(type, CTAFunctions.axltaMovingAverageType))
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Only the open and close columns are read. hdOpen fills the open slot and hdClose the close
    ''' slot, while high, low and volume stay Nothing. days and the converted moving-average type
    ''' follow the matrix to mTA4Net.QstickIndicator.
    ''' </summary>
    Private Shared Function ProverkakeyQstickIndicator(ByRef rng As String, ByRef hdOpen As String, ByRef hdClose As String, _
                                                   ByRef days As Integer, ByRef type As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim prices(,) As Double = Nothing
            Dim muls() As Double = Nothing


            ' If hdOpen or hdClose names no column PrepareDataHLOCV can use and it returns False,
            ' the result is Nothing, as in the other wrappers.
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(prices, rng, hdOpen, Nothing, Nothing, hdClose, Nothing, order) = False Then Exit Function
            muls = mTA4Net.QstickIndicator(prices, days, CType(type, CTAFunctions.axltaMovingAverageType))
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Single-column read with days forwarded unchanged. ProverkakeyWilderRSI repeats this exact
    ''' shape with a different routine.
    ''' </summary>
    Private Shared Function ProverkakeyRSI(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            ' The key string for this wrapper is "RSI", and "RSIAlert" belongs to a separate key
            ' with no wrapper in this class.
            muls = mTA4Net.RSI(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Single-column read; days passes unchanged to mTA4Net.StandardDeviation.
    ''' </summary>
    Private Shared Function ProverkakeyStandardDeviation(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.StandardDeviation(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' High, low and close fill their slots and open and volume stay Nothing. The two periods go to
    ''' mTA4Net in the order daysK then daysD, the same order as the parameters.
    ''' </summary>
    Private Shared Function ProverkakeyStochasticOscillator(ByRef rng As String, ByRef hdHigh As String, ByRef hdLow As String, _
                                                        ByRef hdClose As String, ByRef daysK As Integer, ByRef daysD As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim prices(,) As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareDataHLOCV(prices, rng, Nothing, hdHigh, hdLow, hdClose, Nothing, order) = False Then Exit Function
            muls = mTA4Net.StochasticOscillator(prices, daysK, daysD)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Single-column read passed to mTA4Net.SumLag with days. The key string ProverkaStringKeyTools
    ''' gives keySumLag is "SumGrouped_Lag".
    ''' </summary>
    Private Shared Function ProverkakeySumLag(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.SumLag(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Calls mTA4Net.TEMA with the series and days. The matching key is KeyTEMA, with a capital K,
    ''' and its string is "TEMA".
    ''' </summary>
    Private Shared Function ProverkakeyFunTEMA(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.TEMA(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Unlike TypicalPrice and WeightedClose, which read only high, low and close, this wrapper
    ''' also fills the volume slot from hdVolume. It then passes the matrix alone, with no period,
    ''' to mTA4Net.TrueRange.
    ''' </summary>
    Private Shared Function ProverkakeyTrueRange(ByRef rng As String, ByRef hdHigh As String, ByRef hdLow As String, _
                                             ByRef hdClose As String, ByRef hdVolume As String, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim prices(,) As Double = Nothing
            Dim muls() As Double = Nothing

            If cSheetExcelBulkQuotes.PrepareDataHLOCV(prices, rng, Nothing, hdHigh, hdLow, hdClose, hdVolume, order) = False Then Exit Function
            muls = mTA4Net.TrueRange(prices)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' High, low and close fill the matrix; no period is involved.
    ''' </summary>
    Private Shared Function ProverkakeyTypicalPrice(ByRef rng As String, ByRef hdHigh As String, ByRef hdLow As String, _
                                                ByRef hdClose As String, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim prices(,) As Double = Nothing
            Dim muls() As Double = Nothing

            If cSheetExcelBulkQuotes.PrepareDataHLOCV(prices, rng, Nothing, hdHigh, hdLow, hdClose, Nothing, order) = False Then Exit Function
            muls = mTA4Net.TypicalPrice(prices)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Single-column read; days goes unchanged to mTA4Net.Variance.
    ''' </summary>
    Private Shared Function ProverkakeyVariance(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.Variance(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Single-column read; days goes unchanged to mTA4Net.Volatility.
    ''' </summary>
    Private Shared Function ProverkakeyVolatility(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            muls = mTA4Net.Volatility(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Only high and low are read; open, close and volume stay Nothing. roc and sma are forwarded
    ''' unchanged in that order to mTA4Net.VolatilityChaikin.
    ''' </summary>
    Private Shared Function ProverkaKeyVolatilityChaikin(ByRef rng As String, ByRef hdHigh As String, ByRef hdLow As String, _
                                                     ByRef roc As Integer, ByRef sma As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim prices(,) As Double = Nothing
            Dim muls() As Double = Nothing


            ' Because the close slot is Nothing here, the matrix handed on holds fewer filled
            ' columns than the three-column wrappers produce.
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(prices, rng, Nothing, hdHigh, hdLow, Nothing, Nothing, order) = False Then Exit Function
            muls = mTA4Net.VolatilityChaikin(prices, roc, sma)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' The series comes from the single column hd through PrepareData, not from the volume slot of
    ''' PrepareDataHLOCV. type, shortParam and longParam are reordered and converted exactly as in
    ''' the price oscillator wrappers.
    ''' </summary>
    Private Shared Function ProverkakeyVolumeOscillatorPercentDiff(ByRef rng As String, ByRef hd As String, ByRef type As Integer, ByRef shortParam As Integer, _
                                                        ByRef longParam As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            ' As at the price oscillator, the Integer type is cast to axltaMovingAverageType
            ' without validation.
            muls = mTA4Net.VolumeOscillatorPercentDiff(espres, shortParam, longParam, CType(type, CTAFunctions.axltaMovingAverageType))
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Same pattern as ProverkakeyVolumeOscillatorPercentDiff: one column from hd, an unchecked type-to-enum
    ''' conversion, short period before long.
    ''' </summary>
    Private Shared Function ProverkakeyFunVolumeOscillatorPointsDiff(ByRef rng As String, ByRef hd As String, ByRef type As Integer, ByRef shortParam As Integer, _
                                                          ByRef longParam As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            ' The wrapper's name carries "Fun" but the routine it calls does not, and the key
            ' string for it is "VolumeOscillatorPointsDiff".
            muls = mTA4Net.VolumeOscillatorPointsDiff(espres, shortParam, longParam, CType(type, CTAFunctions.axltaMovingAverageType))
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' High, low and close fill the matrix and mTA4Net.WeightedClose receives it with no period.
    ''' This is the same slot layout as ProverkakeyTypicalPrice.
    ''' </summary>
    Private Shared Function ProverkakeyWeightedClose(ByRef rng As String, ByRef hdHigh As String, ByRef hdLow As String, _
                                                 ByRef hdClose As String, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim prices(,) As Double = Nothing
            Dim muls() As Double = Nothing

            If cSheetExcelBulkQuotes.PrepareDataHLOCV(prices, rng, Nothing, hdHigh, hdLow, hdClose, Nothing, order) = False Then Exit Function
            muls = mTA4Net.WeightedClose(prices)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Same single-column pattern as ProverkakeyRSI, but calls WilderRSI.
    ''' </summary>
    Private Shared Function ProverkakeyWilderRSI(ByRef rng As String, ByRef hd As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim espres() As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareData(espres, rng, hd, order) = False Then Exit Function
            ' The key string here is "WilderRSI". "WilderRSIAlert" is a separate key that no
            ' wrapper in this class uses.
            muls = mTA4Net.WilderRSI(espres, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' High, low and close fill the matrix and days is forwarded unchanged to mTA4Net.WilliamsR.
    ''' </summary>
    Private Shared Function ProverkakeyWilliamsR(ByRef rng As String, ByRef hdHigh As String, ByRef hdLow As String, _
                                             ByRef hdClose As String, ByRef days As Integer, ByRef order As Order) As Double()
        Dim res() As Double
        res = Nothing

        Try
            Dim prices(,) As Double = Nothing
            Dim muls() As Double = Nothing


            If cSheetExcelBulkQuotes.PrepareDataHLOCV(prices, rng, Nothing, hdHigh, hdLow, hdClose, Nothing, order) = False Then Exit Function
            ' On a failed read or an exception the result is Nothing, as in every indicator
            ' wrapper in this region.
            muls = mTA4Net.WilliamsR(prices, days)
            res = muls
        Catch ex As Exception

        End Try

        Return res
    End Function

#End Region ' ImportedProtectedFunctions

#Region "Imported dummy Functions Key"

    ''' <summary>
    ''' Most cases return the member name without its "key" prefix, but several do not. For example,
    ''' keyChange gives "Gain", keyAveragePositiveChanges "AverageGains", keyAverageNegativeChanges
    ''' "AverageLosses", keyNegativeChanges "NegativeGains", keyCumulativeSum
    ''' "SumGrouped_Cumulative" and keyBillWilliamsProfitunity "BWAlligator". e is ByRef but is only
    ''' read.
    ''' </summary>
    Private Shared Function ProverkaStringKeyTools(ByRef e As velranoEnums.keyFunctions) As String
        Dim function_name As String

        ' function_name stays Nothing only if something throws before it receives res; otherwise
        ' it always carries the Select Case result.
        function_name = Nothing

        Try
            Dim res As String

            res = Nothing
            ' A value with no Case, including an integer cast to keyFunctions that matches no
            ' member, falls to Case Else and yields "Unknown". For instance,
            ' keyAccumulationDistribution yields "AccumulationDistribution", while an unmatched
            ' value yields "Unknown".
            Select Case e
                Case velranoEnums.keyFunctions.keyAcceleration
                    res = "Acceleration"
                Case velranoEnums.keyFunctions.keyAccumulationDistribution
                    res = "AccumulationDistribution"
                Case velranoEnums.keyFunctions.keyAdvanceDeclineLine
                    res = "AdvanceDeclineLine"
                Case velranoEnums.keyFunctions.keyAroonDown
                    res = "AroonDown"
                Case velranoEnums.keyFunctions.keyAroonOscillator
                    res = "AroonOscillator"
                Case velranoEnums.keyFunctions.keyAroonUp
                    res = "AroonUp"
                Case velranoEnums.keyFunctions.keyAverageChanges
                    res = "AverageChanges"
                Case velranoEnums.keyFunctions.keyAverageNegativeChanges
                    res = "AverageLosses"
                Case velranoEnums.keyFunctions.keyAverageOfVolumeROC
                    res = "AverageOfVolumeROC"
                Case velranoEnums.keyFunctions.keyAveragePositiveChanges
                    res = "AverageGains"
                Case velranoEnums.keyFunctions.keyAverageTrueRange
                    res = "AverageTrueRange"
                Case velranoEnums.keyFunctions.keyBalanceOfPower
                    res = "BalanceOfPower"
                Case velranoEnums.keyFunctions.keyBillWilliamsProfitunity
                    res = "BWAlligator"
                Case velranoEnums.keyFunctions.keyBollingerBand
                    res = "BollingerBand"
                Case velranoEnums.keyFunctions.KeyBollingerBandPercent
                    res = "BollingerBandPercent"
                Case velranoEnums.keyFunctions.keyBollingerBandWidth
                    res = "BollingerBandWidth"
                Case velranoEnums.keyFunctions.keyBreadthAdvanceDecline
                    res = "BreadthAdvanceDecline"
                Case velranoEnums.keyFunctions.keyCCI
                    res = "CCI"
                Case velranoEnums.keyFunctions.keyCCIAlert
                    res = "CCIAlert"
                Case velranoEnums.keyFunctions.keyChaikinADOscillator
                    res = "ChaikinADOscillator"
                Case velranoEnums.keyFunctions.keyChaikinMoneyFlow
                    res = "ChaikinMoneyFlow"
                Case velranoEnums.keyFunctions.keyChange
                    res = "Gain"
                Case velranoEnums.keyFunctions.keyCorrelationCoefficient
                    res = "CorrelationCoefficient"
                Case velranoEnums.keyFunctions.keyCovariance
                    res = "Covariance"
                Case velranoEnums.keyFunctions.keyCumulativeSum
                    res = "SumGrouped_Cumulative"
                Case velranoEnums.keyFunctions.keyDEMA
                    res = "DEMA"
                Case velranoEnums.keyFunctions.keyEaseOfMovement
                    res = "EaseOfMovement"
                Case velranoEnums.keyFunctions.keyEnvelope
                    res = "Envelope"
                Case velranoEnums.keyFunctions.keyExpMovAvg
                    res = "ExpMovAvg"
                Case velranoEnums.keyFunctions.keyExpMovAvgDiff
                    res = "ExpMovAvgDiff"
                Case velranoEnums.keyFunctions.keyExpMovAvgFactor
                    res = "ExpMovAvgFactor"
                Case velranoEnums.keyFunctions.keyExpMovAvgFactorDiff
                    res = "ExpMovAvgFactorDiff"
                Case velranoEnums.keyFunctions.keyFosbackUnchangedIssues
                    res = "FosbackUnchangedIssues"
                Case velranoEnums.keyFunctions.keyHighValue
                    res = "HighValue"
                Case velranoEnums.keyFunctions.keyHughesBreadthIndex
                    res = "HughesBreadthIndex"
                Case velranoEnums.keyFunctions.keyLinearWeightedMovAvg
                    res = "LinearWeightedMovAvg"
                Case velranoEnums.keyFunctions.keyLinearWeightedMovAvgDiff
                    res = "LinearWeightedMovAvgDiff"
                Case velranoEnums.keyFunctions.keyLowValue
                    res = "LowValue"
                Case velranoEnums.keyFunctions.keyMACD
                    res = "MACD"
                Case velranoEnums.keyFunctions.keyMarketFacilitationIndex
                    res = "MarketFacilitationIndex"
                Case velranoEnums.keyFunctions.keyMcClellanOscillator
                    res = "McClellanOscillator"
                Case velranoEnums.keyFunctions.keyMcClellanSumIndex
                    res = "McClellanSumIndex"
                Case velranoEnums.keyFunctions.keyMean
                    res = "Mean"
                Case velranoEnums.keyFunctions.keyMedianPrice
                    res = "MedianPrice"
                Case velranoEnums.keyFunctions.keyMomentum
                    res = "Momentum"
                Case velranoEnums.keyFunctions.keyMorrisDailyPressure
                    res = "MorrisDailyPressure"
                Case velranoEnums.keyFunctions.keyMovAvg
                    res = "MovAvg"
                Case velranoEnums.keyFunctions.keyMovAvgDiff
                    res = "MovAvgDiff"
                Case velranoEnums.keyFunctions.keyNegativeChanges
                    res = "NegativeGains"
                Case velranoEnums.keyFunctions.keyNegativeChangesSum
                    res = "NegativeChangesSum"
                Case velranoEnums.keyFunctions.keyNicoski
                    res = "Nicoski"
                Case velranoEnums.keyFunctions.keyOBVOscillator
                    res = "OBVOscillator"
                Case velranoEnums.keyFunctions.keyOBVwithAverageVolume
                    res = "OBVwithAverageVolume"
                Case velranoEnums.keyFunctions.keyOnBalanceVolume
                    res = "OnBalanceVolume"
                Case velranoEnums.keyFunctions.keyPercentChange
                    res = "PercentChange"
                Case velranoEnums.keyFunctions.keyPerformance
                    res = "Performance"
                Case velranoEnums.keyFunctions.keyPositiveChanges
                    res = "PositiveGains"
                Case velranoEnums.keyFunctions.keyPositiveChangesSum
                    res = "PositiveChangesSum"
                Case velranoEnums.keyFunctions.keyPositiveNegativeChangesDiff
                    res = "PositiveNegativeGainsDiff"
                Case velranoEnums.keyFunctions.keyPriceOscillatorPercentDiff
                    res = "PriceOscillatorPercentDiff"
                Case velranoEnums.keyFunctions.keyPriceOscillatorPointsDiff
                    res = "PriceOscillatorPointsDiff"
                Case velranoEnums.keyFunctions.keyQstickIndicator
                    res = "QstickIndicator"
                Case velranoEnums.keyFunctions.keyRSI
                    res = "RSI"
                Case velranoEnums.keyFunctions.keyRSIAlert
                    res = "RSIAlert"
                Case velranoEnums.keyFunctions.keyStandardDeviation
                    res = "StandardDeviation"
                Case velranoEnums.keyFunctions.keyStochasticOscillator
                    res = "StochasticOscillator"
                Case velranoEnums.keyFunctions.keyStochasticOscillatorAlert
                    res = "StochasticOscillatorAlert"
                Case velranoEnums.keyFunctions.keySumLag
                    res = "SumGrouped_Lag"
                Case velranoEnums.keyFunctions.KeyTEMA
                    res = "TEMA"
                Case velranoEnums.keyFunctions.keyTrueRange
                    res = "TrueRange"
                Case velranoEnums.keyFunctions.keyTypicalPrice
                    res = "TypicalPrice"
                Case velranoEnums.keyFunctions.keyVariance
                    res = "Variance"
                Case velranoEnums.keyFunctions.keyVolatility
                    res = "Volatility"
                Case velranoEnums.keyFunctions.keyVolatilityChaikin
                    res = "VolatilityChaikin"
                Case velranoEnums.keyFunctions.keyVolumeOscillatorPercentDiff
                    res = "VolumeOscillatorPercentDiff"
                Case velranoEnums.keyFunctions.keyVolumeOscillatorPointsDiff
                    res = "VolumeOscillatorPointsDiff"
                Case velranoEnums.keyFunctions.keyWeightedClose
                    res = "WeightedClose"
                Case velranoEnums.keyFunctions.keyWilderRSI
                    res = "WilderRSI"
                Case velranoEnums.keyFunctions.keyWilderRSIAlert
                    res = "WilderRSIAlert"
                Case velranoEnums.keyFunctions.keyWilliamsR
                    res = "WilliamsR"
                Case velranoEnums.keyFunctions.keyWilliamsRAlert
                    res = "WilliamsRAlert"
                ' Tool keys return strings with a leading underscore, and no indicator string
                ' above starts with one, so the two groups never collide. keyTool_TickerHeader
                ' maps to "_TickerHeader", while its wrapper below is named keyTool_HeaderTicker
                ' and calls cSheetExcelBulkQuotes.TickerHeader.
                Case velranoEnums.keyFunctions.keyTool_ClearRNG
                    res = "_ClearRNG"
                Case velranoEnums.keyFunctions.keyTool_CopyData
                    res = "_CopyData"
                Case velranoEnums.keyFunctions.keyTool_CreateSummary
                    res = "_CreateSummary"
                Case velranoEnums.keyFunctions.keyTool_ExportData
                    res = "_ExportData"
                Case velranoEnums.keyFunctions.keyTool_PrevClose
                    res = "_PrevClose"
                Case velranoEnums.keyFunctions.keyTool_TickerHeader
                    res = "_TickerHeader"
                Case velranoEnums.keyFunctions.keyTool_TransposeData
                    res = "_TransposeData"
                Case velranoEnums.keyFunctions.keyTool_StockChart
                    res = "_StockChart"
                Case Else
                    res = "Unknown"
            End Select
            function_name = res
        Catch ex As Exception

        End Try


        Return function_name
    End Function

#End Region ' Imported dummy Functions Key

#Region "ImportedSubs"


    ''' <summary>
    ''' rng and shParam are ByVal here, unlike the ByRef parameters of the other tool wrappers, so
    ''' ClearRNG cannot alter the caller's strings. A Boolean function that ends without Return,
    ''' through Exit Function or End Function, yields False. As a result, a False from ClearRNG and
    ''' a caught exception both produce False.
    ''' </summary>
    Private Shared Function ProverkakeyTool_ClearRNG(ByVal rng As String, ByVal shParam As String) As Boolean

        Try


            ' For example, if ClearRNG returns False, Exit Function runs before Return True and
            ' the caller sees False.
            If cSheetExcelBulkQuotes.ClearRNG(rng, shParam) = False Then Exit Function

            Return True
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' type, shRNG, shUeB and shTicker are passed ByRef in the same order to CopyData. type stays a
    ''' plain Integer here and is not converted to an enum. The True-only-on-success convention is
    ''' the same as in ProverkakeyTool_ClearRNG.
    ''' </summary>
    Private Shared Function ProverkakeyTool_CopyData(ByRef type As Integer, ByRef shRNG As String, ByRef shUeB As String, _
                                ByRef shTicker As String) As Boolean

        Try


            ' A False from CopyData exits with the Boolean default, False, before Return True is
            ' reached.
            If cSheetExcelBulkQuotes.CopyData(type, shRNG, shUeB, shTicker) = False Then Exit Function

            Return True
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' The parameters are forwarded unchanged and in order, shTickersRange, shUeB, shHeadersRange,
    ''' shTicker, to cSheetExcelBulkQuotes.TickerHeader. The method returns True only when that call
    ''' returns True.
    ''' </summary>
    Private Shared Function keyTool_HeaderTicker(ByRef shTickersRange As String, ByRef shUeB As String, _
                                    ByRef shHeadersRange As String, ByRef shTicker As String) As Boolean

        Try


            If cSheetExcelBulkQuotes.TickerHeader(shTickersRange, shUeB, shHeadersRange, shTicker) = False Then Exit Function

            Return True
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' shOrdenDatos is typed as velranoEnums.Order and passed through as is, alongside the ticker
    ''' range, start range, result ticker and sum range. Any exception is caught and the method
    ''' returns False.
    ''' </summary>
    Private Shared Function ProverkakeyTool_CreateSummary(ByRef shTickersRange As String, ByRef rng_ini As String, ByRef shresult_ticker As String, _
                                    ByRef shOrdenDatos As velranoEnums.Order, ByRef shSumRange As String) As Boolean

        Try
            ' False from CreateSummary ends the function with False; only success reaches Return
            ' True.
            If cSheetExcelBulkQuotes.CreateSummary(shTickersRange, rng_ini, shresult_ticker, shOrdenDatos, shSumRange) = False Then Exit Function

            Return True
        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' shDataFormat is typed as velranoEnums.typeDataFormatExportData rather than an Integer, so no
    ''' CType conversion is needed. shFile and shSheetName are forwarded unchanged to ExportData,
    ''' and the True/False convention matches the other tool wrappers.
    ''' </summary>
    Private Shared Function ProverkakeyTool_ExportData(ByRef shTickersRange As String, ByRef shData As String, ByRef shTickers As String, _
                                    ByRef shDataFormat As velranoEnums.typeDataFormatExportData, ByRef shFile As String, ByRef shSheetName As String) As Boolean

        Try


            ' Because all arguments are ByRef, any change ExportData makes to them is visible to
            ' the caller after return.
            If cSheetExcelBulkQuotes.ExportData(shTickersRange, shData, shTickers, shDataFormat, shFile, shSheetName) = False Then Exit Function

            Return True
        Catch ex As Exception

        End Try

    End Function

#End Region ' ImportedSubs


End Class
