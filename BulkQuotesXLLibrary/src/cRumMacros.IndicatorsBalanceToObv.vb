' Exposes TA4Net technical indicators as private shared helpers of cRumMacros, each turning a
' contract's quote columns into one indicator series. Each helper first asks cSheetExcelBulkQuotes
' to load the named fields in the requested order. Single-series indicators use PrepareData, which
' yields one array. Multi-field indicators use PrepareDataHLOCV, which yields a matrix whose open,
' high, low, close and volume slots are filled or left as Nothing. Only when loading returns True
' is the data passed to the shared TA4Net object in BulkQuotesXLManager.mTA4Net, and its array is
' returned as is. Every helper starts its result at Nothing and catches all exceptions, so a
' failed load or a throwing indicator call both return Nothing, which callers must test for.
Imports Microsoft.Office.Interop
Imports TA4Net

Partial Public Class cRumMacros

#Region "TA4Net Macros"

#Region "Private Functions"

    ''' <summary>
    ''' Balance of Power needs all four price columns, so open, high, low and close field names are
    ''' forwarded, and the volume slot of PrepareDataHLOCV is given Nothing.
    ''' </summary>
    Private Shared Function RUMBalanceOfPower(ByRef contract As String, ByRef open_field As String _
      , ByRef high_field As String, ByRef low_field As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef m_variant As Integer, ByRef order As velranoEnums.Order) As Double()
        ' Assigning Nothing to the function name first makes Nothing the return value on every
        ' path that does not reach the assignment below: a False result from loading, or any
        ' exception caught by the empty Catch.
        RUMBalanceOfPower = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mBoP() As Double = Nothing
            ' mHLOCV starts as Nothing and is only read after this call returns True, so the
            ' method relies on PrepareDataHLOCV to fill the matrix for the given contract and
            ' order.
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, open_field _
              , high_field, low_field, close_field, Nothing, order) Then
                ' The argument order differs from the wrapper's signature: the variant goes before
                ' the period count. For example, num_periods 14 with m_variant 2 reaches
                ' BalanceOfPower as (mHLOCV, 2, 14).
                mBoP = BulkQuotesXLManager.mTA4Net.BalanceOfPower(mHLOCV, m_variant, num_periods)
                RUMBalanceOfPower = mBoP
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Profitunity uses only high, low and volume, so the open and close slots are passed as
    ''' Nothing, and no period or variant is forwarded.
    ''' </summary>
    Private Shared Function RUMBillWilliamsProfitunity(ByRef contract As String, ByRef high_field As String _
      , ByRef low_field As String, ByRef volume_field As String, ByRef order As velranoEnums.Order) As Double()
        RUMBillWilliamsProfitunity = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mProfitunity() As Double = Nothing
            ' Leaving open and close as Nothing lets PrepareDataHLOCV build the matrix with only
            ' the three columns this indicator reads.
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, Nothing _
              , high_field, low_field, Nothing, volume_field, order) Then
                mProfitunity = BulkQuotesXLManager.mTA4Net.BillWilliamsProfitunity(mHLOCV)
                RUMBillWilliamsProfitunity = mProfitunity
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Bollinger Bands are computed from a single close column, so the simpler PrepareData loader
    ''' is used instead of the matrix form.
    ''' </summary>
    Private Shared Function RUMBollingerBand(ByRef contract As String, ByRef close_field As String _
      , ByRef m_variant As Integer, ByRef num_periods As Integer _
      , ByRef dDeviations As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMBollingerBand = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mBB() As Double = Nothing
            ' mClose is filled by PrepareData for this contract and order; if that returns False,
            ' BollingerBand is never called and the result stays Nothing.
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract, close_field, order) Then
                ' TA4Net takes periods, deviations, then variant, unlike the wrapper's
                ' variant-first signature. For example, m_variant 1, num_periods 20, dDeviations 2
                ' arrives as (mClose, 20, 2, 1). dDeviations is an Integer, so only whole
                ' deviation counts can be passed.
                mBB = BulkQuotesXLManager.mTA4Net.BollingerBand(mClose, num_periods, dDeviations, m_variant)
                RUMBollingerBand = mBB
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same close-only loading as RUMBollingerBand, but with no variant argument. The period count
    ''' and Integer deviation count go to BollingerBandPercent in the order the wrapper receives
    ''' them.
    ''' </summary>
    Private Shared Function RUMBollingerBandPercent(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef dDeviations As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMBollingerBandPercent = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mBB() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract, close_field, order) Then
                mBB = BulkQuotesXLManager.mTA4Net.BollingerBandPercent(mClose, num_periods, dDeviations)
                RUMBollingerBandPercent = mBB
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Differs from RUMBollingerBandPercent only in the TA4Net method called; the loading step and
    ''' the (close, periods, deviations) argument order are the same.
    ''' </summary>
    Private Shared Function RUMBollingerBandWidth(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef dDeviations As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMBollingerBandWidth = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mBB() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract, close_field, order) Then
                mBB = BulkQuotesXLManager.mTA4Net.BollingerBandWidth(mClose, num_periods, dDeviations)
                RUMBollingerBandWidth = mBB
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' soptv_field and close_field are placed in the third and fourth field positions of
    ''' PrepareDataHLOCV, the positions other helpers here fill with open and high names.
    ''' BreadthAdvanceDecline therefore reads them from those matrix columns, and low, close and
    ''' volume are left empty.
    ''' </summary>
    Private Shared Function RUMBreadthAdvanceDecline(ByRef contract As String, ByRef soptv_field As String _
      , ByRef close_field As String, ByRef exponential_ma As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMBreadthAdvanceDecline = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mBAD() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, soptv_field _
              , close_field, Nothing, Nothing, Nothing, order) Then
                ' exponential_ma is the only tuning value passed; it is an Integer, so it cannot
                ' carry a fractional factor the way RUMExpMovAvgFactor does.
                mBAD = BulkQuotesXLManager.mTA4Net.BreadthAdvanceDecline(mHLOCV, exponential_ma)
                RUMBreadthAdvanceDecline = mBAD
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' CCI uses high, low and close, so open and volume are passed as Nothing.
    ''' </summary>
    Private Shared Function RUMCCI(ByRef contract As String, ByRef high_field As String _
      , ByRef low_field As String, ByRef close_field As String, ByRef num_periods As Integer _
      , ByRef m_variant As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMCCI = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mCCI() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, Nothing _
              , high_field, low_field, close_field, Nothing, order) Then
                ' As with BalanceOfPower, the variant goes before the period count. For example,
                ' num_periods 20 with m_variant 0 becomes CCI(mHLOCV, 0, 20).
                mCCI = BulkQuotesXLManager.mTA4Net.CCI(mHLOCV, m_variant, num_periods)
                RUMCCI = mCCI
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The Chaikin A/D oscillator needs high, low, close and volume; only the open slot is left as
    ''' Nothing.
    ''' </summary>
    Private Shared Function RUMChaikinADOscillator(ByRef contract As String, ByRef high_field As String _
    , ByRef low_field As String, ByRef close_field As String, ByRef volume_field As String _
    , ByRef exponential_ma As Integer, ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMChaikinADOscillator = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mADOsc() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, Nothing _
              , high_field, low_field, close_field, volume_field, order) Then
                ' exponential_ma and num_periods are forwarded in the same order the wrapper
                ' receives them.
                mADOsc = BulkQuotesXLManager.mTA4Net.ChaikinADOscillator(mHLOCV, exponential_ma, num_periods)
                RUMChaikinADOscillator = mADOsc
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Loads the same four columns as RUMChaikinADOscillator, but forwards only a period count to
    ''' ChaikinMoneyFlow.
    ''' </summary>
    Private Shared Function RUMChaikinMoneyFlow(ByRef contract As String, ByRef high_field As String _
      , ByRef low_field As String, ByRef close_field As String, ByRef volume_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMChaikinMoneyFlow = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mCMF() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, Nothing _
              , high_field, low_field, close_field, volume_field, order) Then
                mCMF = BulkQuotesXLManager.mTA4Net.ChaikinMoneyFlow(mHLOCV, num_periods)
                RUMChaikinMoneyFlow = mCMF
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Single close series loaded through PrepareData, then passed with a period count to TA4Net
    ''' Change.
    ''' </summary>
    Private Shared Function RUMChange(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMChange = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mChanges() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mChanges = BulkQuotesXLManager.mTA4Net.Change(mClose, num_periods)
                RUMChange = mChanges
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Both series come from the same contract_x and differ only in the field name. Each is loaded
    ''' into its own array before CorrelationCoefficient pairs them.
    ''' </summary>
    Private Shared Function RUMCorrelationCoefficient(ByRef contract_x As String, ByRef close_field_x As String _
      , ByRef close_field_y As String, ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMCorrelationCoefficient = Nothing
        Try
            Dim mClose_x() As Double = Nothing
            Dim mClose_y() As Double = Nothing
            Dim mCorrelCoeff() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose_x, contract_x _
              , close_field_x, order) Then
                ' The nested If means the y series is loaded only after the x series succeeds, and
                ' the coefficient is computed only when both loads return True. Otherwise Nothing
                ' is returned.
                If cSheetExcelBulkQuotes.PrepareData(mClose_y, contract_x _
                  , close_field_y, order) Then
                    ' Both arrays are loaded with the same order argument, so
                    ' CorrelationCoefficient receives them aligned the same way.
                    mCorrelCoeff = BulkQuotesXLManager.mTA4Net.CorrelationCoefficient(mClose_x, mClose_y, num_periods)
                    RUMCorrelationCoefficient = mCorrelCoeff
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same two-field loading as RUMCorrelationCoefficient: both series come from contract_x with
    ''' separate field names.
    ''' </summary>
    Private Shared Function RUMCovariance(ByRef contract_x As String, ByRef close_field_x As String _
      , ByRef close_field_y As String, ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMCovariance = Nothing
        Try
            Dim mClose_x() As Double = Nothing
            Dim mClose_y() As Double = Nothing
            Dim mCovar() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose_x, contract_x _
              , close_field_x, order) Then
                ' Covariance is reached only if both PrepareData calls return True; a failure on
                ' either one leaves the result at Nothing.
                If cSheetExcelBulkQuotes.PrepareData(mClose_y, contract_x _
                  , close_field_y, order) Then
                    mCovar = BulkQuotesXLManager.mTA4Net.Covariance(mClose_x, mClose_y, num_periods)
                    RUMCovariance = mCovar
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Cumulative sum takes no window, so only the loaded close series is forwarded.
    ''' </summary>
    Private Shared Function RUMCumulativeSum(ByRef contract As String, ByRef close_field As String _
      , ByRef order As velranoEnums.Order) As Double()
        RUMCumulativeSum = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mCumSum() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mCumSum = BulkQuotesXLManager.mTA4Net.CumulativeSum(mClose)
                RUMCumulativeSum = mCumSum
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' DEMA over the close column with a single period count; the loading step matches
    ''' RUMExpMovAvg.
    ''' </summary>
    Private Shared Function RUMDEMA(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMDEMA = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mDEMA() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mDEMA = BulkQuotesXLManager.mTA4Net.DEMA(mClose, num_periods)
                RUMDEMA = mDEMA
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Ease of Movement reads high, low and volume; open and close slots are passed as Nothing.
    ''' </summary>
    Private Shared Function RUMEaseOfMovement(ByRef contract As String, ByRef high_field As String _
      , ByRef low_field As String, ByRef volume_field As String _
      , ByRef num_periods As Integer, ByRef m_variant As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMEaseOfMovement = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mEMV() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, Nothing _
              , high_field, low_field, Nothing, volume_field, order) Then
                ' Here the period count goes before the variant, matching the wrapper's own order,
                ' unlike the variant-first BalanceOfPower and CCI calls.
                mEMV = BulkQuotesXLManager.mTA4Net.EaseOfMovement(mHLOCV, num_periods, m_variant)
                RUMEaseOfMovement = mEMV
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Envelope bands around the close series; dPercentage is an Integer, so only whole-number
    ''' percentages can be expressed.
    ''' </summary>
    Private Shared Function RUMEnvelope(ByRef contract As String, ByRef close_field As String _
      , ByRef m_variant As Integer, ByRef num_periods As Integer _
      , ByRef dPercentage As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMEnvelope = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mEnvelope() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract, close_field, order) Then
                ' TA4Net receives periods, percentage, then variant. For example, m_variant 1,
                ' num_periods 10, dPercentage 3 becomes Envelope(mClose, 10, 3, 1).
                mEnvelope = BulkQuotesXLManager.mTA4Net.Envelope(mClose, num_periods, dPercentage, m_variant)
                RUMEnvelope = mEnvelope
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exponential moving average of the close column over num_periods bars.
    ''' </summary>
    Private Shared Function RUMExpMovAvg(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMExpMovAvg = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mEMA() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mEMA = BulkQuotesXLManager.mTA4Net.ExpMovAvg(mClose, num_periods)
                RUMExpMovAvg = mEMA
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Only the close column is loaded here; the two exponential_ma values are the inputs that
    ''' shape the difference.
    ''' </summary>
    Private Shared Function RUMExpMovAvgDiff(ByRef contract As String, ByRef high_field As String _
      , ByRef low_field As String, ByRef close_field As String, ByRef volume_field As String _
      , ByRef exponential_ma_1 As Integer, ByRef exponential_ma_2 As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMExpMovAvgDiff = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mEMADiff() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                ' exponential_ma_1 and exponential_ma_2 go to ExpMovAvgDiff in the order received,
                ' so swapping them at the call site swaps which average is taken first.
                mEMADiff = BulkQuotesXLManager.mTA4Net.ExpMovAvgDiff(mClose, exponential_ma_1, exponential_ma_2)
                RUMExpMovAvgDiff = mEMADiff
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Unlike RUMExpMovAvg, the smoothing is given directly as a Double factor rather than an
    ''' Integer period count.
    ''' </summary>
    Private Shared Function RUMExpMovAvgFactor(ByRef contract As String, ByRef close_field As String _
      , ByRef exponential_factor As Double, ByRef order As velranoEnums.Order) As Double()
        RUMExpMovAvgFactor = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mEMA() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                ' exponential_factor is forwarded unchanged; any range limits on it are left to
                ' ExpMovAvgFactor, and an exception from it is swallowed into a Nothing result.
                mEMA = BulkQuotesXLManager.mTA4Net.ExpMovAvgFactor(mClose, exponential_factor)
                RUMExpMovAvgFactor = mEMA
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Two Double smoothing factors over one close series. The loading step is the same as
    ''' RUMExpMovAvgFactor.
    ''' </summary>
    Private Shared Function RUMExpMovAvgFactorDiff(ByRef contract As String, ByRef close_field As String _
      , ByRef exponential_factor_1 As Double, ByRef exponential_factor_2 As Double _
      , ByRef order As velranoEnums.Order) As Double()
        RUMExpMovAvgFactorDiff = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mEMAdiff() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                ' The factors are passed in the order received, first then second.
                mEMAdiff = BulkQuotesXLManager.mTA4Net.ExpMovAvgFactorDiff(mClose, exponential_factor_1, exponential_factor_2)
                RUMExpMovAvgFactorDiff = mEMAdiff
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Fosback Unchanged Issues reads the open, high and low positions of the matrix; close and
    ''' volume are passed as Nothing, and no period is used.
    ''' </summary>
    Private Shared Function RUMFosbackUnchangedIssues(ByRef contract As String, ByRef open_field As String _
      , ByRef high_field As String, ByRef low_field As String, ByRef order As velranoEnums.Order) As Double()
        RUMFosbackUnchangedIssues = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mFUI() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, open_field _
              , high_field, low_field, Nothing, Nothing, order) Then
                mFUI = BulkQuotesXLManager.mTA4Net.FosbackUnchangedIssues(mHLOCV)
                RUMFosbackUnchangedIssues = mFUI
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Rolling high over num_periods, computed from the high column alone, which is loaded through
    ''' the single-array PrepareData.
    ''' </summary>
    Private Shared Function RUMHighValue(ByRef contract As String, ByRef high_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMHighValue = Nothing
        Try
            Dim mHigh() As Double = Nothing
            Dim mNHighs() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mHigh, contract _
            , high_field, order) Then
                mNHighs = BulkQuotesXLManager.mTA4Net.HighValue(mHigh, num_periods)
                RUMHighValue = mNHighs
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Uses the same open, high and low matrix layout as RUMFosbackUnchangedIssues, but a different
    ''' TA4Net calculation.
    ''' </summary>
    Private Shared Function RUMHughesBreadthIndex(ByRef contract As String, ByRef open_field As String _
      , ByRef high_field As String, ByRef low_field As String, ByRef order As velranoEnums.Order) As Double()
        RUMHughesBreadthIndex = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mBI() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, open_field _
              , high_field, low_field, Nothing, Nothing, order) Then
                mBI = BulkQuotesXLManager.mTA4Net.HughesBreadthIndex(mHLOCV)
                RUMHughesBreadthIndex = mBI
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Linear weighted moving average of the close column over num_periods bars.
    ''' </summary>
    Private Shared Function RUMLineWeightedMovAvg(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMLineWeightedMovAvg = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mLWMA() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mLWMA = BulkQuotesXLManager.mTA4Net.LineWeightedMovAvg(mClose, num_periods)
                RUMLineWeightedMovAvg = mLWMA
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' short_term_periods and long_term_periods are forwarded in that order to
    ''' LineWeightedMovAvgDiff, so the caller decides which window is short.
    ''' </summary>
    Private Shared Function RUMLineWeightedMovAvgDiff(ByRef contract As String, ByRef close_field As String _
      , ByRef short_term_periods As Integer, ByRef long_term_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMLineWeightedMovAvgDiff = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mIndicator() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mIndicator = BulkQuotesXLManager.mTA4Net.LineWeightedMovAvgDiff(mClose, short_term_periods, long_term_periods)
                RUMLineWeightedMovAvgDiff = mIndicator
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Mirror of RUMHighValue: the rolling low over num_periods, computed from the low column.
    ''' </summary>
    Private Shared Function RUMLowValue(ByRef contract As String, ByRef low_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMLowValue = Nothing
        Try
            Dim mLow() As Double = Nothing
            Dim mNLows() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mLow, contract _
            , low_field, order) Then
                mNLows = BulkQuotesXLManager.mTA4Net.LowValue(mLow, num_periods)
                RUMLowValue = mNLows
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' MACD over the close column. The short and long period counts are forwarded as given, without
    ''' checking that short is less than long.
    ''' </summary>
    Private Shared Function RUMMACD(ByRef contract As String, ByRef close_field As String _
      , ByRef short_term_periods As Integer, ByRef long_term_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMMACD = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mMACD() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
              , close_field, order) Then
                mMACD = BulkQuotesXLManager.mTA4Net.MACD(mClose, short_term_periods, long_term_periods)
                RUMMACD = mMACD
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Market Facilitation Index reads high, low and volume, with open and close left as Nothing
    ''' and no period argument.
    ''' </summary>
    Private Shared Function RUMMarketFacilitationIndex(ByRef contract As String, ByRef high_field As String _
      , ByRef low_field As String, ByRef volume_field As String, ByRef order As velranoEnums.Order) As Double()
        RUMMarketFacilitationIndex = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mMFI() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, Nothing _
              , high_field, low_field, Nothing, volume_field, order) Then
                mMFI = BulkQuotesXLManager.mTA4Net.MarketFacilitationIndex(mHLOCV)
                RUMMarketFacilitationIndex = mMFI
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The soptv column is loaded as a single series through PrepareData, not as a matrix.
    ''' McClellanOscillator takes no period argument.
    ''' </summary>
    Private Shared Function RUMMcClellanOscillator(ByRef contract As String, ByRef soptv_field As String _
      , ByRef order As velranoEnums.Order) As Double()
        RUMMcClellanOscillator = Nothing
        Try
            Dim mData() As Double = Nothing
            Dim mOutput() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mData, contract _
              , soptv_field, order) Then
                mOutput = BulkQuotesXLManager.mTA4Net.McClellanOscillator(mData)
                RUMMcClellanOscillator = mOutput
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same soptv loading as RUMMcClellanOscillator; only the TA4Net method differs.
    ''' </summary>
    Private Shared Function RUMMcClellanSumIndex(ByRef contract As String, ByRef soptv_field As String _
      , ByRef order As velranoEnums.Order) As Double()
        RUMMcClellanSumIndex = Nothing
        Try
            Dim mData() As Double = Nothing
            Dim mOutput() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mData, contract _
              , soptv_field, order) Then
                mOutput = BulkQuotesXLManager.mTA4Net.McClellanSumIndex(mData)
                RUMMcClellanSumIndex = mOutput
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Loads the close column and passes num_periods to TA4Net Mean. The call shape is identical to
    ''' RUMMovAvg; only the library method differs.
    ''' </summary>
    Private Shared Function RUMMean(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMMean = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mSMA() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mSMA = BulkQuotesXLManager.mTA4Net.Mean(mClose, num_periods)
                RUMMean = mSMA
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Median price needs only high and low, so every other slot of PrepareDataHLOCV is given
    ''' Nothing.
    ''' </summary>
    Private Shared Function RUMMedianPrice(ByRef contract As String, ByRef high_field As String _
      , ByRef low_field As String, ByRef order As velranoEnums.Order) As Double()
        RUMMedianPrice = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mMedPrice() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, Nothing _
              , high_field, low_field, Nothing, Nothing, order) Then
                mMedPrice = BulkQuotesXLManager.mTA4Net.MedianPrice(mHLOCV)
                RUMMedianPrice = mMedPrice
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Momentum over num_periods bars of the close series.
    ''' </summary>
    Private Shared Function RUMMomentum(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMMomentum = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mMoment() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
              , close_field, order) Then
                mMoment = BulkQuotesXLManager.mTA4Net.Momentum(mClose, num_periods)
                RUMMomentum = mMoment
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Morris Daily Pressure uses open, high, low and close with a period count; volume is passed
    ''' as Nothing.
    ''' </summary>
    Private Shared Function RUMMorrisDailyPressure(ByRef contract As String, ByRef open_field As String _
    , ByRef high_field As String, ByRef low_field As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMMorrisDailyPressure = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mPressure() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, open_field _
              , high_field, low_field, close_field, Nothing, order) Then
                mPressure = BulkQuotesXLManager.mTA4Net.MorrisDailyPressure(mHLOCV, num_periods)
                RUMMorrisDailyPressure = mPressure
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Simple moving average of the close column through TA4Net MovAvg.
    ''' </summary>
    Private Shared Function RUMMovAvg(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMMovAvg = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mSMA() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mSMA = BulkQuotesXLManager.mTA4Net.MovAvg(mClose, num_periods)
                RUMMovAvg = mSMA
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Both period counts go to MovAvgDiff in the order received.
    ''' </summary>
    Private Shared Function RUMMovAvgDiff(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods_1 As Integer, ByRef num_periods_2 As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMMovAvgDiff = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mSMADiff() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mSMADiff = BulkQuotesXLManager.mTA4Net.MovAvgDiff(mClose, num_periods_1, num_periods_2)
                RUMMovAvgDiff = mSMADiff
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Close-column negative changes over num_periods, loaded the same way as RUMChange.
    ''' </summary>
    Private Shared Function RUMNegativeChanges(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMNegativeChanges = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mNegChanges() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mNegChanges = BulkQuotesXLManager.mTA4Net.NegativeChanges(mClose, num_periods)
                RUMNegativeChanges = mNegChanges
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same inputs as RUMNegativeChanges, but calls the summing variant in TA4Net.
    ''' </summary>
    Private Shared Function RUMNegativeChangesSum(ByRef contract As String, ByRef close_field As String _
      , ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMNegativeChangesSum = Nothing
        Try
            Dim mClose() As Double = Nothing
            Dim mNegChanges() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(mClose, contract _
            , close_field, order) Then
                mNegChanges = BulkQuotesXLManager.mTA4Net.NegativeChangesSum(mClose, num_periods)
                RUMNegativeChangesSum = mNegChanges
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Uses the same matrix layout as RUMBreadthAdvanceDecline: soptv_field in the third field
    ''' position and close_field in the fourth, with the remaining slots left empty.
    ''' </summary>
    Private Shared Function RUMNicoski(ByRef contract As String, ByRef soptv_field As String _
      , ByRef close_field As String, ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMNicoski = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mOutput() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, soptv_field _
              , close_field, Nothing, Nothing, Nothing, order) Then
                mOutput = BulkQuotesXLManager.mTA4Net.Nicoski(mHLOCV, num_periods)
                RUMNicoski = mOutput
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The OBV oscillator reads only close and volume, so the open, high and low slots are all
    ''' passed as Nothing.
    ''' </summary>
    Private Shared Function RUMOBVOscillator(ByRef contract As String, ByRef close_field As String _
      , ByRef volume_field As String, ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMOBVOscillator = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mOutput() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, Nothing, Nothing _
              , Nothing, close_field, volume_field, order) Then
                mOutput = BulkQuotesXLManager.mTA4Net.OBVOscillator(mHLOCV, num_periods)
                RUMOBVOscillator = mOutput
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Same close and volume matrix as RUMOBVOscillator, with num_periods forwarded to
    ''' OBVwithAverageVolume.
    ''' </summary>
    Private Shared Function RUMOBVwithAverageVolume(ByRef contract As String, ByRef close_field As String _
      , ByRef volume_field As String, ByRef num_periods As Integer, ByRef order As velranoEnums.Order) As Double()
        RUMOBVwithAverageVolume = Nothing
        Try
            Dim mHLOCV(,) As Double = Nothing
            Dim mOutput() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareDataHLOCV(mHLOCV, contract, Nothing, Nothing _
              , Nothing, close_field, volume_field, order) Then
                mOutput = BulkQuotesXLManager.mTA4Net.OBVwithAverageVolume(mHLOCV, num_periods)
                RUMOBVwithAverageVolume = mOutput
            End If
        Catch ex As Exception

        End Try
    End Function
#End Region
#End Region
End Class
