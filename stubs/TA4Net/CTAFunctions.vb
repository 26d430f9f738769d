' Stands in for the maker's TA4Net indicator library (TA4Net.CTAFunctions), written from the add-in's calls.
' Every method returns a series as long as its input, element i belonging to input bar i (oldest bar first);
' bars before an indicator is defined (warm-up) hold 0, which the add-in's PrintOutput can leave blank.
' Price matrices are shaped (4, n-1) as PrepareDataHLOCV fills them: rows 0 High, 1 Low, 2 Open, 3 Close, 4 Volume.
' The market-breadth methods that take a matrix read advancing issues from the Open row, declining issues from the
' High row and unchanged issues from the Low row, the slots their callers fill first, second and third; those that
' take one series read it as the net advances (advancing less declining issues) of each bar.


Namespace TA4Net

    Public Class CTAFunctions

        Public Enum axltaMovingAverageType
            Simple = 1
            Exponential = 2
            Weighted = 3
        End Enum

        ' 0 in a BillWilliamsProfitunity result means no flag (first bar, or no change in one of the two).
        Public Enum axltaBillWilliamsProfitunityFlag
            Green = 1
            Fade = 2
            Fake = 3
            Squat = 4
        End Enum

        Private Const H As Integer = 0, L As Integer = 1, O As Integer = 2, C As Integer = 3, V As Integer = 4

        ' The maker's contact and version texts; nothing reads them.
        Public Sub New(ByVal contact As String, ByVal version As String)
        End Sub

#Region "Helpers"

        ' A series of n values: 0 before first, f(i) from first on.
        Private Shared Function Calc(ByVal n As Integer, ByVal first As Integer, ByVal f As Func(Of Integer, Double)) As Double()
            Dim r(n - 1) As Double
            For i As Integer = Max(first, 0) To n - 1
                r(i) = f(i)
            Next
            Return r
        End Function

        Private Shared Function Row(ByVal m As Double(,), ByVal k As Integer) As Double()
            Return Calc(m.GetLength(1), 0, Function(i) m(k, i))
        End Function

        Private Shared Function Div(ByVal a As Double, ByVal b As Double) As Double
            Return If(b = 0, 0, a / b)
        End Function

        ' Sum, highest and lowest of the p values ending at i.
        Private Shared Function WSum(ByVal x As Double(), ByVal i As Integer, ByVal p As Integer) As Double
            Dim s As Double = 0
            For j As Integer = i - p + 1 To i : s += x(j) : Next
            Return s
        End Function

        Private Shared Function WMax(ByVal x As Double(), ByVal i As Integer, ByVal p As Integer) As Double
            Dim s As Double = x(i)
            For j As Integer = i - p + 1 To i : s = Max(s, x(j)) : Next
            Return s
        End Function

        Private Shared Function WMin(ByVal x As Double(), ByVal i As Integer, ByVal p As Integer) As Double
            Dim s As Double = x(i)
            For j As Integer = i - p + 1 To i : s = Min(s, x(j)) : Next
            Return s
        End Function

        ' Variance of the p values ending at i, divided by p - ddof (ddof 0 population, 1 sample).
        Private Shared Function WVar(ByVal x As Double(), ByVal i As Integer, ByVal p As Integer, ByVal ddof As Integer) As Double
            Return WCov(x, x, i, p, ddof)
        End Function

        Private Shared Function WCov(ByVal x As Double(), ByVal y As Double(), ByVal i As Integer, ByVal p As Integer, ByVal ddof As Integer) As Double
            Dim mx As Double = WSum(x, i, p) / p, my As Double = WSum(y, i, p) / p, s As Double = 0
            For j As Integer = i - p + 1 To i : s += (x(j) - mx) * (y(j) - my) : Next
            Return s / (p - ddof)
        End Function

        Private Shared Function Cum(ByVal x As Double()) As Double()
            Dim r(x.Length - 1) As Double
            For i As Integer = 0 To x.Length - 1
                r(i) = If(i > 0, r(i - 1), 0) + x(i)
            Next
            Return r
        End Function

        ' Moving averages of x whose values are defined from index first on; defined themselves from first + p - 1.
        Private Shared Function Sma(ByVal x As Double(), ByVal p As Integer, Optional ByVal first As Integer = 0) As Double()
            Return Calc(x.Length, first + p - 1, Function(i) WSum(x, i, p) / p)
        End Function

        Private Shared Function Wma(ByVal x As Double(), ByVal p As Integer, Optional ByVal first As Integer = 0) As Double()
            Return Calc(x.Length, first + p - 1,
                Function(i)
                    Dim s As Double = 0
                    For k As Integer = 1 To p : s += k * x(i - p + k) : Next
                    Return s / (p * (p + 1) / 2)
                End Function)
        End Function

        ' Exponential smoothing with factor a, seeded with the simple average of the first p values.
        Private Shared Function Smooth(ByVal x As Double(), ByVal p As Integer, ByVal first As Integer, ByVal a As Double) As Double()
            Dim r As Double() = Sma(x, p, first)
            For i As Integer = first + p To x.Length - 1
                r(i) = r(i - 1) + a * (x(i) - r(i - 1))
            Next
            Return r
        End Function

        Private Shared Function Ema(ByVal x As Double(), ByVal p As Integer, Optional ByVal first As Integer = 0) As Double()
            Return Smooth(x, p, first, 2 / (p + 1))
        End Function

        Private Shared Function Ma(ByVal x As Double(), ByVal p As Integer, ByVal type As axltaMovingAverageType, Optional ByVal first As Integer = 0) As Double()
            Select Case type
                Case axltaMovingAverageType.Simple
                    Return Sma(x, p, first)
                Case axltaMovingAverageType.Exponential
                    Return Ema(x, p, first)
                Case axltaMovingAverageType.Weighted
                    Return Wma(x, p, first)
                Case Else
                    Throw New ArgumentOutOfRangeException("type")
            End Select
        End Function

        ' Short average less long average, defined once both are.
        Private Shared Function MaDiff(ByVal x As Double(), ByVal p1 As Integer, ByVal p2 As Integer, ByVal type As axltaMovingAverageType, ByVal percent As Boolean) As Double()
            Dim a As Double() = Ma(x, p1, type), b As Double() = Ma(x, p2, type)
            Return Calc(x.Length, Max(p1, p2) - 1, Function(i) If(percent, 100 * Div(a(i) - b(i), b(i)), a(i) - b(i)))
        End Function

        ' One-bar gains and losses (losses as positive numbers), defined from bar 1.
        Private Shared Function Gains(ByVal x As Double()) As Double()
            Return Calc(x.Length, 1, Function(i) Max(x(i) - x(i - 1), 0))
        End Function

        Private Shared Function Losses(ByVal x As Double()) As Double()
            Return Calc(x.Length, 1, Function(i) Max(x(i - 1) - x(i), 0))
        End Function

        ' Close location value: +1 at the high, -1 at the low.
        Private Shared Function Clv(ByVal m As Double(,)) As Double()
            Return Calc(m.GetLength(1), 0, Function(i) Div((m(C, i) - m(L, i)) - (m(H, i) - m(C, i)), m(H, i) - m(L, i)))
        End Function

        ' 100 * (p - bars since the extreme of the last p + 1 bars) / p; s = 1 for the highest, -1 for the lowest.
        Private Shared Function Aroon(ByVal x As Double(), ByVal p As Integer, ByVal s As Integer) As Double()
            Return Calc(x.Length, p,
                Function(i)
                    Dim k As Integer = i - p
                    For j As Integer = i - p To i
                        If s * x(j) >= s * x(k) Then k = j
                    Next
                    Return 100.0 * (p - (i - k)) / p
                End Function)
        End Function

#End Region

#Region "Moving averages"

        Public Function MovAvg(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Sma(x, p)
        End Function

        Public Function Mean(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Sma(x, p)
        End Function

        Public Function ExpMovAvg(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Ema(x, p)
        End Function

        Public Function LineWeightedMovAvg(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Wma(x, p)
        End Function

        ' Exponential average with the smoothing factor given, starting from the first value.
        Public Function ExpMovAvgFactor(ByVal x As Double(), ByVal factor As Double) As Double()
            Dim r As Double() = CType(x.Clone(), Double())
            For i As Integer = 1 To x.Length - 1
                r(i) = r(i - 1) + factor * (x(i) - r(i - 1))
            Next
            Return r
        End Function

        Public Function ExpMovAvgFactorDiff(ByVal x As Double(), ByVal factor1 As Double, ByVal factor2 As Double) As Double()
            Dim a As Double() = ExpMovAvgFactor(x, factor1), b As Double() = ExpMovAvgFactor(x, factor2)
            Return Calc(x.Length, 0, Function(i) a(i) - b(i))
        End Function

        Public Function MovAvgDiff(ByVal x As Double(), ByVal p1 As Integer, ByVal p2 As Integer) As Double()
            Return MaDiff(x, p1, p2, axltaMovingAverageType.Simple, False)
        End Function

        Public Function ExpMovAvgDiff(ByVal x As Double(), ByVal p1 As Integer, ByVal p2 As Integer) As Double()
            Return MaDiff(x, p1, p2, axltaMovingAverageType.Exponential, False)
        End Function

        Public Function LineWeightedMovAvgDiff(ByVal x As Double(), ByVal p1 As Integer, ByVal p2 As Integer) As Double()
            Return MaDiff(x, p1, p2, axltaMovingAverageType.Weighted, False)
        End Function

        ' MACD line: EMA(fast) - EMA(slow).
        Public Function MACD(ByVal x As Double(), ByVal fast As Integer, ByVal slow As Integer) As Double()
            Return MaDiff(x, fast, slow, axltaMovingAverageType.Exponential, False)
        End Function

        Public Function DEMA(ByVal x As Double(), ByVal p As Integer) As Double()
            Dim e1 As Double() = Ema(x, p), e2 As Double() = Ema(e1, p, p - 1)
            Return Calc(x.Length, 2 * p - 2, Function(i) 2 * e1(i) - e2(i))
        End Function

        Public Function TEMA(ByVal x As Double(), ByVal p As Integer) As Double()
            Dim e1 As Double() = Ema(x, p), e2 As Double() = Ema(e1, p, p - 1), e3 As Double() = Ema(e2, p, 2 * p - 2)
            Return Calc(x.Length, 3 * p - 3, Function(i) 3 * e1(i) - 3 * e2(i) + e3(i))
        End Function

        Public Function PriceOscillatorPointsDiff(ByVal x As Double(), ByVal shortPeriod As Integer, ByVal longPeriod As Integer, ByVal type As axltaMovingAverageType) As Double()
            Return MaDiff(x, shortPeriod, longPeriod, type, False)
        End Function

        Public Function PriceOscillatorPercentDiff(ByVal x As Double(), ByVal shortPeriod As Integer, ByVal longPeriod As Integer, ByVal type As axltaMovingAverageType) As Double()
            Return MaDiff(x, shortPeriod, longPeriod, type, True)
        End Function

        Public Function VolumeOscillatorPointsDiff(ByVal volume As Double(), ByVal shortPeriod As Integer, ByVal longPeriod As Integer, ByVal type As axltaMovingAverageType) As Double()
            Return MaDiff(volume, shortPeriod, longPeriod, type, False)
        End Function

        Public Function VolumeOscillatorPercentDiff(ByVal volume As Double(), ByVal shortPeriod As Integer, ByVal longPeriod As Integer, ByVal type As axltaMovingAverageType) As Double()
            Return MaDiff(volume, shortPeriod, longPeriod, type, True)
        End Function

        ' Moving average of the centre line shifted by a percentage: a negative percentage gives the lower envelope.
        Public Function Envelope(ByVal x As Double(), ByVal p As Integer, ByVal percentage As Double, ByVal type As axltaMovingAverageType) As Double()
            Dim a As Double() = Ma(x, p, type)
            Return Calc(x.Length, p - 1, Function(i) a(i) * (1 + percentage / 100))
        End Function

#End Region

#Region "Changes"

        Public Function Change(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p, Function(i) x(i) - x(i - p))
        End Function

        Public Function PercentChange(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p, Function(i) 100 * Div(x(i) - x(i - p), x(i - p)))
        End Function

        ' 100 * value / value p bars earlier.
        Public Function Momentum(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p, Function(i) 100 * Div(x(i), x(i - p)))
        End Function

        ' Change over p bars of the change over p bars.
        Public Function Acceleration(ByVal x As Double(), ByVal p As Integer) As Double()
            Dim ch As Double() = Change(x, p)
            Return Calc(x.Length, 2 * p, Function(i) ch(i) - ch(i - p))
        End Function

        ' Percent of the first value gained since the first bar.
        Public Function Performance(ByVal x As Double()) As Double()
            Return Calc(x.Length, 0, Function(i) 100 * Div(x(i) - x(0), x(0)))
        End Function

        ' Positive part of the change over p bars, and the size of its negative part.
        Public Function PositiveChanges(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p, Function(i) Max(x(i) - x(i - p), 0))
        End Function

        Public Function NegativeChanges(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p, Function(i) Max(x(i - p) - x(i), 0))
        End Function

        ' Sums and averages of the one-bar gains and losses of the last p bars (losses as positive numbers).
        Public Function PositiveChangesSum(ByVal x As Double(), ByVal p As Integer) As Double()
            Dim g As Double() = Gains(x)
            Return Calc(x.Length, p, Function(i) WSum(g, i, p))
        End Function

        Public Function NegativeChangesSum(ByVal x As Double(), ByVal p As Integer) As Double()
            Dim g As Double() = Losses(x)
            Return Calc(x.Length, p, Function(i) WSum(g, i, p))
        End Function

        Public Function PositiveNegativeChangesDiff(ByVal x As Double(), ByVal p As Integer) As Double()
            Dim a As Double() = PositiveChangesSum(x, p), b As Double() = NegativeChangesSum(x, p)
            Return Calc(x.Length, p, Function(i) a(i) - b(i))
        End Function

        Public Function AveragePositiveChanges(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Sma(Gains(x), p, 1)
        End Function

        Public Function AverageNegativeChanges(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Sma(Losses(x), p, 1)
        End Function

        ' Average signed one-bar change of the last p bars.
        Public Function AverageChanges(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Sma(Calc(x.Length, 1, Function(i) x(i) - x(i - 1)), p, 1)
        End Function

        ' Simple average over p bars of the percent change over p bars.
        Public Function AverageOfVolumeROC(ByVal volume As Double(), ByVal p As Integer) As Double()
            Return Sma(PercentChange(volume, p), p, p)
        End Function

        Public Function CumulativeSum(ByVal x As Double()) As Double()
            Return Cum(x)
        End Function

        ' Sum of the last p values.
        Public Function SumLag(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p - 1, Function(i) WSum(x, i, p))
        End Function

        Public Function HighValue(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p - 1, Function(i) WMax(x, i, p))
        End Function

        Public Function LowValue(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p - 1, Function(i) WMin(x, i, p))
        End Function

#End Region

#Region "Oscillators"

        ' Cutler's RSI: 100 * gains / (gains + losses) of the last p one-bar changes; 50 when nothing moved.
        Public Function RSI(ByVal x As Double(), ByVal p As Integer) As Double()
            Dim u As Double() = PositiveChangesSum(x, p), d As Double() = NegativeChangesSum(x, p)
            Return Calc(x.Length, p, Function(i) If(u(i) + d(i) = 0, 50, 100 * u(i) / (u(i) + d(i))))
        End Function

        ' Wilder's RSI: gains and losses smoothed with factor 1/p, seeded with their simple average of bars 1..p.
        Public Function WilderRSI(ByVal x As Double(), ByVal p As Integer) As Double()
            Dim u As Double() = Smooth(Gains(x), p, 1, 1 / p), d As Double() = Smooth(Losses(x), p, 1, 1 / p)
            Return Calc(x.Length, p, Function(i) If(u(i) + d(i) = 0, 50, 100 * u(i) / (u(i) + d(i))))
        End Function

        ' Slow %K: simple average over periodD of 100 * (close - lowest low) / (highest high - lowest low) over periodK.
        Public Function StochasticOscillator(ByVal m As Double(,), ByVal periodK As Integer, ByVal periodD As Integer) As Double()
            Dim hi As Double() = Row(m, H), lo As Double() = Row(m, L), cl As Double() = Row(m, C)
            Dim k As Double() = Calc(cl.Length, periodK - 1,
                Function(i)
                    Dim hh As Double = WMax(hi, i, periodK), ll As Double = WMin(lo, i, periodK)
                    Return If(hh = ll, 50, 100 * (cl(i) - ll) / (hh - ll))
                End Function)
            Return Sma(k, periodD, periodK - 1)
        End Function

        ' -100 * (highest high - close) / (highest high - lowest low) over p bars: -100 at the low, 0 at the high.
        Public Function WilliamsR(ByVal m As Double(,), ByVal p As Integer) As Double()
            Dim hi As Double() = Row(m, H), lo As Double() = Row(m, L), cl As Double() = Row(m, C)
            Return Calc(cl.Length, p - 1,
                Function(i)
                    Dim hh As Double = WMax(hi, i, p), ll As Double = WMin(lo, i, p)
                    Return If(hh = ll, -50, -100 * (hh - cl(i)) / (hh - ll))
                End Function)
        End Function

        ' (typical price - its average) / (0.015 * mean absolute deviation from that average) over p bars.
        Public Function CCI(ByVal m As Double(,), ByVal type As axltaMovingAverageType, ByVal p As Integer) As Double()
            Dim tp As Double() = TypicalPrice(m), a As Double() = Ma(tp, p, type)
            Return Calc(tp.Length, p - 1,
                Function(i)
                    Dim md As Double = 0
                    For j As Integer = i - p + 1 To i : md += Abs(tp(j) - a(i)) : Next
                    Return Div(tp(i) - a(i), 0.015 * md / p)
                End Function)
        End Function

        Public Function AroonUp(ByVal high As Double(), ByVal p As Integer) As Double()
            Return Aroon(high, p, 1)
        End Function

        Public Function AroonDown(ByVal low As Double(), ByVal p As Integer) As Double()
            Return Aroon(low, p, -1)
        End Function

        Public Function AroonOscillator(ByVal m As Double(,), ByVal p As Integer) As Double()
            Dim u As Double() = Aroon(Row(m, H), p, 1), d As Double() = Aroon(Row(m, L), p, -1)
            Return Calc(u.Length, p, Function(i) u(i) - d(i))
        End Function

        ' Moving average over p bars of (close - open) / (high - low).
        Public Function BalanceOfPower(ByVal m As Double(,), ByVal type As axltaMovingAverageType, ByVal p As Integer) As Double()
            Return Ma(Calc(m.GetLength(1), 0, Function(i) Div(m(C, i) - m(O, i), m(H, i) - m(L, i))), p, type)
        End Function

        ' Moving average over p bars of close - open.
        Public Function QstickIndicator(ByVal m As Double(,), ByVal p As Integer, ByVal type As axltaMovingAverageType) As Double()
            Return Ma(Calc(m.GetLength(1), 0, Function(i) m(C, i) - m(O, i)), p, type)
        End Function

        ' 100 * simple average over p bars of the close location value ((close - low) - (high - close)) / (high - low).
        Public Function MorrisDailyPressure(ByVal m As Double(,), ByVal p As Integer) As Double()
            Dim a As Double() = Sma(Clv(m), p)
            Return Calc(a.Length, p - 1, Function(i) 100 * a(i))
        End Function

#End Region

#Region "Bands and dispersion"

        ' Moving average of type over p bars plus deviations times the population standard deviation:
        ' positive deviations give the upper band, negative the lower band, 0 the middle line.
        Public Function BollingerBand(ByVal x As Double(), ByVal p As Integer, ByVal deviations As Double, ByVal type As axltaMovingAverageType) As Double()
            Dim a As Double() = Ma(x, p, type)
            Return Calc(x.Length, p - 1, Function(i) a(i) + deviations * Sqrt(WVar(x, i, p, 0)))
        End Function

        ' %b: (close - lower band) / (upper band - lower band) around the simple average; 0.5 when the bands meet.
        Public Function BollingerBandPercent(ByVal x As Double(), ByVal p As Integer, ByVal deviations As Double) As Double()
            Dim a As Double() = Sma(x, p)
            Return Calc(x.Length, p - 1,
                Function(i)
                    Dim w As Double = deviations * Sqrt(WVar(x, i, p, 0))
                    Return If(w = 0, 0.5, (x(i) - (a(i) - w)) / (2 * w))
                End Function)
        End Function

        ' (upper band - lower band) / simple average.
        Public Function BollingerBandWidth(ByVal x As Double(), ByVal p As Integer, ByVal deviations As Double) As Double()
            Dim a As Double() = Sma(x, p)
            Return Calc(x.Length, p - 1, Function(i) Div(2 * deviations * Sqrt(WVar(x, i, p, 0)), a(i)))
        End Function

        ' Sample variance, standard deviation and covariance of the last p values.
        Public Function Variance(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p - 1, Function(i) WVar(x, i, p, 1))
        End Function

        Public Function StandardDeviation(ByVal x As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p - 1, Function(i) Sqrt(WVar(x, i, p, 1)))
        End Function

        Public Function Covariance(ByVal x As Double(), ByVal y As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p - 1, Function(i) WCov(x, y, i, p, 1))
        End Function

        ' Pearson correlation of the last p pairs.
        Public Function CorrelationCoefficient(ByVal x As Double(), ByVal y As Double(), ByVal p As Integer) As Double()
            Return Calc(x.Length, p - 1, Function(i) Div(WCov(x, y, i, p, 1), Sqrt(WVar(x, i, p, 1) * WVar(y, i, p, 1))))
        End Function

        ' 100 * sample standard deviation of the last p one-bar log returns (per bar, not annualised).
        Public Function Volatility(ByVal x As Double(), ByVal p As Integer) As Double()
            Dim r As Double() = Calc(x.Length, 1, Function(i) Log(x(i) / x(i - 1)))
            Return Calc(x.Length, p, Function(i) 100 * Sqrt(WVar(r, i, p, 1)))
        End Function

        ' Percent change over rocPeriod bars of the exponential average over emaPeriod bars of high - low.
        Public Function VolatilityChaikin(ByVal m As Double(,), ByVal rocPeriod As Integer, ByVal emaPeriod As Integer) As Double()
            Dim e As Double() = Ema(Calc(m.GetLength(1), 0, Function(i) m(H, i) - m(L, i)), emaPeriod)
            Return Calc(e.Length, emaPeriod - 1 + rocPeriod, Function(i) 100 * Div(e(i) - e(i - rocPeriod), e(i - rocPeriod)))
        End Function

#End Region

#Region "Prices and ranges"

        Public Function TypicalPrice(ByVal m As Double(,)) As Double()
            Return Calc(m.GetLength(1), 0, Function(i) (m(H, i) + m(L, i) + m(C, i)) / 3)
        End Function

        Public Function MedianPrice(ByVal m As Double(,)) As Double()
            Return Calc(m.GetLength(1), 0, Function(i) (m(H, i) + m(L, i)) / 2)
        End Function

        Public Function WeightedClose(ByVal m As Double(,)) As Double()
            Return Calc(m.GetLength(1), 0, Function(i) (m(H, i) + m(L, i) + 2 * m(C, i)) / 4)
        End Function

        ' High - low on the first bar, then the range stretched to the previous close.
        Public Function TrueRange(ByVal m As Double(,)) As Double()
            Return Calc(m.GetLength(1), 0, Function(i) If(i = 0, m(H, i) - m(L, i), Max(m(H, i), m(C, i - 1)) - Min(m(L, i), m(C, i - 1))))
        End Function

        ' Wilder's average of the true range: simple average of the first p, then smoothed with factor 1/p.
        Public Function AverageTrueRange(ByVal m As Double(,), ByVal p As Integer) As Double()
            Return Smooth(TrueRange(m), p, 0, 1 / p)
        End Function

        ' Moving average over p bars of (midpoint move) / (volume / 10000 / (high - low)).
        Public Function EaseOfMovement(ByVal m As Double(,), ByVal p As Integer, ByVal type As axltaMovingAverageType) As Double()
            Dim e As Double() = Calc(m.GetLength(1), 1, Function(i) Div(((m(H, i) + m(L, i)) - (m(H, i - 1) + m(L, i - 1))) / 2 * (m(H, i) - m(L, i)) * 10000, m(V, i)))
            Return Ma(e, p, type, 1)
        End Function

        ' (high - low) / volume.
        Public Function MarketFacilitationIndex(ByVal m As Double(,)) As Double()
            Return Calc(m.GetLength(1), 0, Function(i) Div(m(H, i) - m(L, i), m(V, i)))
        End Function

        ' Flags from the moves of the market facilitation index and of volume against the previous bar.
        Public Function BillWilliamsProfitunity(ByVal m As Double(,)) As Double()
            Dim f As Double() = MarketFacilitationIndex(m)
            Return Calc(f.Length, 1,
                Function(i)
                    Dim df As Integer = Sign(f(i) - f(i - 1)), dv As Integer = Sign(m(V, i) - m(V, i - 1))
                    If df > 0 AndAlso dv > 0 Then Return axltaBillWilliamsProfitunityFlag.Green
                    If df < 0 AndAlso dv < 0 Then Return axltaBillWilliamsProfitunityFlag.Fade
                    If df > 0 AndAlso dv < 0 Then Return axltaBillWilliamsProfitunityFlag.Fake
                    If df < 0 AndAlso dv > 0 Then Return axltaBillWilliamsProfitunityFlag.Squat
                    Return 0
                End Function)
        End Function

#End Region

#Region "Volume"

        ' Running sum of the volume, added on an up close and taken off on a down close; 0 on the first bar.
        Public Function OnBalanceVolume(ByVal m As Double(,)) As Double()
            Return Cum(Calc(m.GetLength(1), 1, Function(i) Sign(m(C, i) - m(C, i - 1)) * m(V, i)))
        End Function

        ' On-balance volume less its simple average over p bars.
        Public Function OBVOscillator(ByVal m As Double(,), ByVal p As Integer) As Double()
            Dim obv As Double() = OnBalanceVolume(m), a As Double() = Sma(obv, p, 1)
            Return Calc(obv.Length, p, Function(i) obv(i) - a(i))
        End Function

        ' On-balance volume that adds the simple average volume of the last p bars instead of the bar's volume.
        Public Function OBVwithAverageVolume(ByVal m As Double(,), ByVal p As Integer) As Double()
            Dim a As Double() = Sma(Row(m, V), p)
            Return Cum(Calc(a.Length, Max(p - 1, 1), Function(i) Sign(m(C, i) - m(C, i - 1)) * a(i)))
        End Function

        ' Running sum of close location value times volume.
        Public Function AccumulationDistribution(ByVal m As Double(,)) As Double()
            Dim k As Double() = Clv(m)
            Return Cum(Calc(k.Length, 0, Function(i) k(i) * m(V, i)))
        End Function

        ' Exponential average of the accumulation/distribution line over fast bars less that over slow bars.
        Public Function ChaikinADOscillator(ByVal m As Double(,), ByVal fast As Integer, ByVal slow As Integer) As Double()
            Return MaDiff(AccumulationDistribution(m), fast, slow, axltaMovingAverageType.Exponential, False)
        End Function

        ' Sum of close location value times volume over p bars divided by the volume of those bars.
        Public Function ChaikinMoneyFlow(ByVal m As Double(,), ByVal p As Integer) As Double()
            Dim k As Double() = Clv(m), vol As Double() = Row(m, V)
            Dim mf As Double() = Calc(k.Length, 0, Function(i) k(i) * vol(i))
            Return Calc(k.Length, p - 1, Function(i) Div(WSum(mf, i, p), WSum(vol, i, p)))
        End Function

#End Region

#Region "Market breadth"

        ' Running sum of the net advances (advancing less declining issues) of each bar.
        Public Function AdvanceDeclineLine(ByVal netAdvances As Double()) As Double()
            Return Cum(netAdvances)
        End Function

        ' Exponential average over p bars of advancing / (advancing + declining) issues.
        Public Function BreadthAdvanceDecline(ByVal m As Double(,), ByVal p As Integer) As Double()
            Return Ema(Calc(m.GetLength(1), 0, Function(i) Div(m(O, i), m(O, i) + m(H, i))), p)
        End Function

        ' Simple average over p bars of the net advances (advancing less declining issues).
        Public Function Nicoski(ByVal m As Double(,), ByVal p As Integer) As Double()
            Return Sma(Calc(m.GetLength(1), 0, Function(i) m(O, i) - m(H, i)), p)
        End Function

        ' Unchanged issues / all issues.
        Public Function FosbackUnchangedIssues(ByVal m As Double(,)) As Double()
            Return Calc(m.GetLength(1), 0, Function(i) Div(m(L, i), m(O, i) + m(H, i) + m(L, i)))
        End Function

        ' (advancing - declining issues) / all issues.
        Public Function HughesBreadthIndex(ByVal m As Double(,)) As Double()
            Return Calc(m.GetLength(1), 0, Function(i) Div(m(O, i) - m(H, i), m(O, i) + m(H, i) + m(L, i)))
        End Function

        ' 19-bar less 39-bar exponential average of the net advances.
        Public Function McClellanOscillator(ByVal netAdvances As Double()) As Double()
            Return MaDiff(netAdvances, 19, 39, axltaMovingAverageType.Exponential, False)
        End Function

        ' Running sum of the McClellan oscillator.
        Public Function McClellanSumIndex(ByVal netAdvances As Double()) As Double()
            Return Cum(McClellanOscillator(netAdvances))
        End Function

#End Region

    End Class

End Namespace
