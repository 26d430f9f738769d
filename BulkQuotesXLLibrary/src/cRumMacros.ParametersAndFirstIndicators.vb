' Turns optional text arguments into typed settings for technical-analysis functions and runs a
' set of those functions over worksheet data. The support helpers treat a Nothing argument as "not
' supplied" and fill ByRef outputs with parsed numbers, a range address built by
' ReturnAddressRngToCell, or the caller's defaults and titles. They return False when the
' arguments cannot be used. The wrappers in the second region collect a one- or two-dimensional
' data array through PrepareData or PrepareDataHLOCV using an address, source columns and a sort
' order, then pass it with the period to the matching mTA4Net method. Every wrapper returns
' Nothing on any failure.
Imports System.Data
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports BulkQuotesXLLibrary.velranoEnums
Imports BulkQuotesXLLibrary.BulkQuotesXLManager
Imports BulkQuotesXLLibrary.cSheetExcelBulkQuotes
Imports System.Math
Partial Public Class cRumMacros

#Region "SuportFunctions"
    ''' <summary>
    ''' Str is lowercased before matching, so a Nothing argument raises a NullReferenceException
    ''' that is not caught here. Any text that equals one of the looked-up strings gives Run. All
    ''' other text keeps the starting value Values.
    ''' </summary>
    Private Shared Function ProverkaIntegerKeyFunTA(ByRef Str As String) As EnumTypeFunctionsTA
        Dim EnumTATypeTA As EnumTypeFunctionsTA = EnumTypeFunctionsTA.Values
        Select Case Str.ToLower
            Case EncodedStrings.GetString(-977703056)
                EnumTATypeTA = EnumTypeFunctionsTA.Run
            Case EncodedStrings.GetString(-977703079)
                EnumTATypeTA = EnumTypeFunctionsTA.Run
            Case EncodedStrings.GetString(-977703081)
                EnumTATypeTA = EnumTypeFunctionsTA.Run
            Case EncodedStrings.GetString(-977710913)
                EnumTATypeTA = EnumTypeFunctionsTA.Run
            Case EncodedStrings.GetString(-977703059)
                EnumTATypeTA = EnumTypeFunctionsTA.Run
            Case EncodedStrings.GetString(-977703157)
                EnumTATypeTA = EnumTypeFunctionsTA.Run
            Case EncodedStrings.GetString(-977703122)
                EnumTATypeTA = EnumTypeFunctionsTA.Run
            Case EncodedStrings.GetString(-977702917)
                EnumTATypeTA = EnumTypeFunctionsTA.Run
        End Select
        Return EnumTATypeTA
    End Function

    ''' <summary>
    ''' Maps an order keyword, compared in upper case, to a small code: the first keyword gives 1,
    ''' the second 3 and the third 2. Any other text gives 0, so an unknown keyword never fails
    ''' here. The fReturn*AndOrder helpers below use it to fill OrderType.
    ''' </summary>
    Private Shared Function fReturnOrderMinPeriod(ByVal Str As String) As Integer
        Select Case Str.ToUpper
            Case EncodedStrings.GetString(-977704829)
                Return 1
            Case EncodedStrings.GetString(-977704777)
                Return 3
            Case EncodedStrings.GetString(-977704795)
                Return 2
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Uses the enum's numeric value as a 1-based position in ArrayTypeMethod: an enum value of 1
    ''' reads element 0. A value of 0, or one past the array's end, throws IndexOutOfRangeException
    ''' to the caller.
    ''' </summary>
    Private Shared Function ProverkaStringMovingAverageMethod(ByVal e As TA4Net.CTAFunctions.axltaMovingAverageType) As String

        Return ArrayTypeMethod(CInt(e) - 1)
    End Function
    ''' <summary>
    ''' Derives a minimum count from the two periods for each indicator key. Worked cases:
    ''' keyAcceleration with MinPeriod 14 gives 2*14-1 = 27, KeyTEMA with 10 gives 3*10-2 = 28, and
    ''' keyStochasticOscillator with 14 and 3 gives 17. Keys not listed fall to Case Else and return
    ''' 0.
    ''' </summary>
    Private Shared Function ProverkakeyFunAddMethod(ByRef TypeCoreFunction As keyFunctions, ByVal MinPeriod As Integer, ByVal MaxPeriod As Integer) As Integer
        Dim TmpMinPeriod As Integer = 0
        Select Case TypeCoreFunction
            Case keyFunctions.keyAcceleration
                TmpMinPeriod = 2 * MinPeriod - 1
            Case keyFunctions.keyAroonUp, keyFunctions.keyAroonDown, keyFunctions.keyTool_PrevClose
                TmpMinPeriod = MinPeriod
            Case keyFunctions.keyAroonOscillator, keyFunctions.keyEaseOfMovement, keyFunctions.keyExpMovAvg, keyFunctions.keyMomentum, keyFunctions.keyOBVOscillator, keyFunctions.keyVolatility
                TmpMinPeriod = 1 + MinPeriod
            Case keyFunctions.keyAverageChanges, keyFunctions.keyNegativeChanges, keyFunctions.keyAverageNegativeChanges, keyFunctions.keyAveragePositiveChanges, keyFunctions.keyAverageTrueRange, keyFunctions.keyBalanceOfPower, keyFunctions.keyBollingerBand, keyFunctions.keyBollingerBandWidth, keyFunctions.keyBreadthAdvanceDecline, keyFunctions.keyCCI, keyFunctions.keyCCIAlert, keyFunctions.keyChaikinMoneyFlow, keyFunctions.keyChange, keyFunctions.keyCorrelationCoefficient, keyFunctions.keyCovariance, keyFunctions.keyEnvelope, keyFunctions.keyHighValue, keyFunctions.keyLinearWeightedMovAvg, keyFunctions.keyLowValue, keyFunctions.keyMean, keyFunctions.keyMorrisDailyPressure, keyFunctions.keyMovAvg, keyFunctions.keyNegativeChangesSum, keyFunctions.keyNicoski, keyFunctions.keyOBVwithAverageVolume, keyFunctions.keyPercentChange, keyFunctions.keyPositiveChanges, keyFunctions.keyPositiveChangesSum, keyFunctions.keyPositiveNegativeChangesDiff, keyFunctions.keyQstickIndicator, keyFunctions.keyRSI, keyFunctions.keyRSIAlert, keyFunctions.keyStandardDeviation, keyFunctions.keySumLag, keyFunctions.keyVariance, keyFunctions.keyWilderRSI, keyFunctions.keyWilderRSIAlert, keyFunctions.keyWilliamsR, keyFunctions.keyWilliamsRAlert, keyFunctions.KeyBollingerBandPercent
                TmpMinPeriod = MinPeriod
            Case keyFunctions.keyDEMA, keyFunctions.keyAverageOfVolumeROC
                TmpMinPeriod = 2 * MinPeriod
            ' For the difference-style keys, the result is whichever is larger of MaxPeriod+1 and
            ' MinPeriod. With 12 and 26 the result is 27. With MinPeriod 30 and MaxPeriod 26, 27
            ' is not above 30, so the result is 30.
            Case keyFunctions.keyExpMovAvgDiff, keyFunctions.keyVolumeOscillatorPointsDiff, keyFunctions.keyVolumeOscillatorPercentDiff, keyFunctions.keyPriceOscillatorPointsDiff, keyFunctions.keyPriceOscillatorPercentDiff, keyFunctions.keyChaikinADOscillator, keyFunctions.keyLinearWeightedMovAvgDiff, keyFunctions.keyMovAvgDiff
                If (MaxPeriod + 1) > MinPeriod Then
                    TmpMinPeriod = MaxPeriod + 1
                Else
                    TmpMinPeriod = MinPeriod
                End If
            ' MACD and the McClellan keys return fixed numbers and ignore both periods.
            Case keyFunctions.keyMACD
                TmpMinPeriod = 26
            Case keyFunctions.keyMcClellanSumIndex, keyFunctions.keyMcClellanOscillator
                TmpMinPeriod = 38
            Case keyFunctions.keyStochasticOscillator, keyFunctions.keyStochasticOscillatorAlert, keyFunctions.keyVolatilityChaikin
                TmpMinPeriod = MinPeriod + MaxPeriod
            Case keyFunctions.KeyTEMA
                TmpMinPeriod = 3 * MinPeriod - 2
            Case keyFunctions.keyExpMovAvgFactor, keyFunctions.keyExpMovAvgFactorDiff, keyFunctions.keyOnBalanceVolume, keyFunctions.keyPerformance, keyFunctions.keyTrueRange
                TmpMinPeriod = 1
            Case Else
        End Select
        Return TmpMinPeriod

    End Function

    ''' <summary>
    ''' Returns either the fallback title or an address resolved from StrAddrHigh and StrHigh. It
    ''' reports False only when ReturnAddressRngToCell throws, and in that case RangeOutput is left
    ''' unchanged.
    ''' </summary>
    Private Shared Function fReturnHLOCV(ByRef StrHigh As String, ByRef StrAddrHigh As String, ByRef TitleHigh As String, ByRef RangeOutput As String) As Boolean
        Dim mOK As Boolean = False
        Try
            Dim tmpAddr As String = Nothing
            If StrHigh Is Nothing Then
                RangeOutput = TitleHigh
            Else
                tmpAddr = StrHigh
                RangeOutput = ReturnAddressRngToCell(StrAddrHigh, tmpAddr)
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' Arguments shift position with how many are supplied. With none, the default value and the
    ''' title are used. With one, it is the value and the title is kept. With two, the first is an
    ''' address and the second is the value. Example: ("A1", "20") resolves A1 and gives Value 20.
    ''' </summary>
    Private Shared Function fReturnParameter(ByRef StrParam1 As String, ByRef StrParam2 As String, ByRef StrAddr As String, ByRef TitleDefault As String, ByRef RangeOutput As String, ByRef Value As Integer, ByRef DefaultValue As Integer) As Boolean
        Dim mOK As Boolean = False
        Try
            Dim tmpAddr As String = Nothing
            If StrParam1 Is Nothing Then
                Value = DefaultValue
                RangeOutput = TitleDefault
            ElseIf StrParam2 Is Nothing Then
                ' CInt rounds text to even, so "14.5" becomes 14. Non-numeric text throws, which
                ' the Catch turns into False.
                Value = CInt(StrParam1)
                RangeOutput = TitleDefault
            Else
                Value = CInt(StrParam2)
                tmpAddr = StrParam1
                ' The address is resolved after Value is set, so a failed resolution leaves Value
                ' already changed while the function returns False.
                RangeOutput = ReturnAddressRngToCell(StrAddr, tmpAddr)
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' Same positional rules as the Integer overload, but CDbl parses with the current culture. A
    ''' decimal comma or point may therefore be read differently depending on the user's locale
    ''' settings.
    ''' </summary>
    Private Shared Function fReturnParameter(ByRef StrParam1 As String, ByRef StrParam2 As String, ByRef StrAddr As String, ByRef TitleDefault As String, ByRef RangeOutput As String, ByRef Value As Double, ByRef DefaultValue As Double) As Boolean
        Dim mOK As Boolean = False
        Try
            Dim tmpAddr As String = Nothing
            If StrParam1 Is Nothing Then
                Value = DefaultValue
                RangeOutput = TitleDefault
            ElseIf StrParam2 Is Nothing Then
                Value = CDbl(StrParam1)
                RangeOutput = TitleDefault
            Else
                Value = CDbl(StrParam2)
                tmpAddr = StrParam1
                RangeOutput = ReturnAddressRngToCell(StrAddr, tmpAddr)
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' With no arguments, Period defaults to 14 and OrderType to 1. When only an order word is
    ''' given, Period is still 14, but the word goes through fReturnOrderMinPeriod, so an unknown
    ''' word yields 0 rather than 1.
    ''' </summary>
    Private Shared Function fReturnPeriodAndOrder(ByRef StrParam1 As String, ByRef StrParam2 As String, ByRef StrParam3 As String, ByRef StrAddr As String, ByRef TitleDefault As String, ByRef RangeOutput As String, ByRef Period As Integer, ByRef OrderType As Integer) As Boolean
        Dim mOK As Boolean = False
        Try
            Dim tmpAddr As String = Nothing
            ' OrderType is cleared first, so it is 0 whenever an exception stops the method before
            ' an order is assigned.
            OrderType = 0
            If StrParam1 Is Nothing Then
                Period = 14
                RangeOutput = TitleDefault
                OrderType = 1
            ElseIf StrParam2 Is Nothing Then
                Period = 14
                OrderType = fReturnOrderMinPeriod(StrParam1)
                RangeOutput = TitleDefault
            ElseIf StrParam3 Is Nothing Then
                Period = CInt(StrParam1)
                OrderType = fReturnOrderMinPeriod(StrParam2)
                RangeOutput = TitleDefault
            Else
                ' In the four-argument form, RangeOutput is written before the period is parsed. A
                ' bad period text therefore returns False with RangeOutput already replaced.
                tmpAddr = StrParam1
                RangeOutput = ReturnAddressRngToCell(StrAddr, tmpAddr)
                Period = CInt(StrParam2)
                OrderType = fReturnOrderMinPeriod(StrParam3)
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' Three shapes are accepted: nothing, only an order word, or both periods with an order word,
    ''' optionally preceded by an address. Supplying exactly two arguments hits Exit Try, which
    ''' skips setting mOK, so the result is False with OrderType already cleared to 0.
    ''' </summary>
    Private Shared Function fReturnTwoPeriodsAndOrder(ByRef StrParam1 As String, ByRef StrParam2 As String, ByRef StrParam3 As String, ByRef StrParam4 As String, ByRef StrAddr As String, ByRef TitleDefault As String, ByRef RangeOutput As String, ByRef Period1 As Integer, ByRef Period2 As Integer, ByRef OrderType As Integer, ByRef DefaultPeriod1 As Integer, ByRef DefaultPeriod2 As Integer) As Boolean
        Dim mOK As Boolean = False
        Try
            Dim tmpAddr As String = Nothing
            OrderType = 0
            If StrParam1 Is Nothing Then
                Period1 = DefaultPeriod1
                Period2 = DefaultPeriod2
                RangeOutput = TitleDefault
                OrderType = 1
            ElseIf StrParam2 Is Nothing Then
                Period1 = DefaultPeriod1
                Period2 = DefaultPeriod2
                RangeOutput = TitleDefault
                OrderType = fReturnOrderMinPeriod(StrParam1)
            ElseIf StrParam3 Is Nothing Then
                ' Exit Try jumps past mOK = True to the Return, so this shape always reports
                ' False.
                Exit Try
            ElseIf StrParam4 Is Nothing Then
                Period1 = CInt(StrParam1)
                Period2 = CInt(StrParam2)
                RangeOutput = TitleDefault
                OrderType = fReturnOrderMinPeriod(StrParam3)
            Else
                tmpAddr = StrParam1
                RangeOutput = ReturnAddressRngToCell(StrAddr, tmpAddr)
                Period1 = CInt(StrParam2)
                Period2 = CInt(StrParam3)
                OrderType = fReturnOrderMinPeriod(StrParam4)
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' The two values must be given together. A single argument reaches Exit Try and returns False,
    ''' leaving both outputs untouched. Example: ("5", "10") gives Value1 5 and Value2 10 with the
    ''' default title, while ("B2", "5", "10") also resolves B2 as the output address.
    ''' </summary>
    Private Shared Function fReturnTwoParameters(ByRef StrParam1 As String, ByRef StrParam2 As String, ByRef StrParam3 As String, ByRef StrAddr As String, ByRef TitleDefault As String, ByRef RangeOutput As String, ByRef Value1 As Integer, ByRef Value2 As Integer, ByRef DefaultValue1 As Integer, ByRef DefaultValue2 As Integer) As Boolean
        Dim mOK As Boolean = False
        Try
            Dim tmpAddr As String = Nothing
            If StrParam1 Is Nothing Then
                Value1 = DefaultValue1
                Value2 = DefaultValue2
                RangeOutput = TitleDefault
            ElseIf StrParam2 Is Nothing Then
                Exit Try
            ElseIf StrParam3 Is Nothing Then
                Value1 = CInt(StrParam1)
                Value2 = CInt(StrParam2)
                RangeOutput = TitleDefault
            Else
                tmpAddr = StrParam1
                RangeOutput = ReturnAddressRngToCell(StrAddr, tmpAddr)
                Value1 = CInt(StrParam2)
                Value2 = CInt(StrParam3)
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' Double counterpart of the Integer overload above, with the same argument shapes. The
    ''' conversions use CDbl and the current culture.
    ''' </summary>
    Private Shared Function fReturnTwoParameters(ByRef StrParam1 As String, ByRef StrParam2 As String, ByRef StrParam3 As String, ByRef StrAddr As String, ByRef TitleDefault As String, ByRef RangeOutput As String, ByRef Value1 As Double, ByRef Value2 As Double, ByRef DefaultValue1 As Double, ByRef DefaultValue2 As Double) As Boolean
        Dim mOK As Boolean = False
        Try
            Dim tmpAddr As String = Nothing
            If StrParam1 Is Nothing Then
                Value1 = DefaultValue1
                Value2 = DefaultValue2
                RangeOutput = TitleDefault
            ElseIf StrParam2 Is Nothing Then
                Exit Try
            ElseIf StrParam3 Is Nothing Then
                Value1 = CDbl(StrParam1)
                Value2 = CDbl(StrParam2)
                RangeOutput = TitleDefault
            Else
                tmpAddr = StrParam1
                RangeOutput = ReturnAddressRngToCell(StrAddr, tmpAddr)
                Value1 = CDbl(StrParam2)
                Value2 = CDbl(StrParam3)
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' Needs either no arguments or all three of period, first value and second value, optionally
    ''' after an address. One or two arguments end in Exit Try and give False. The period is
    ''' converted with CInt and the two values with CDbl.
    ''' </summary>
    Private Shared Function fReturnPeriodAndTwoValues(ByRef StrParam1 As String, ByRef StrParam2 As String, ByRef StrParam3 As String, ByRef StrParam4 As String, ByRef StrAddr As String, ByRef TitleDefault As String, ByRef RangeOutput As String, ByRef Period As Integer, ByRef Value1 As Double, ByRef Value2 As Double, ByRef DefaultPeriod As Integer, ByRef DefaultValue1 As Double, ByRef DefaultValue2 As Double) As Boolean
        Dim mOK As Boolean = False
        Try
            Dim tmpAddr As String = Nothing
            If StrParam1 Is Nothing Then
                Period = DefaultPeriod
                Value1 = DefaultValue1
                Value2 = DefaultValue2
                RangeOutput = TitleDefault
            ElseIf StrParam2 Is Nothing Then
                Exit Try
            ElseIf StrParam3 Is Nothing Then
                Exit Try
            ElseIf StrParam4 Is Nothing Then
                Period = CInt(StrParam1)
                Value1 = CDbl(StrParam2)
                Value2 = CDbl(StrParam3)
                RangeOutput = TitleDefault
            Else
                tmpAddr = StrParam1
                RangeOutput = ReturnAddressRngToCell(StrAddr, tmpAddr)
                Period = CInt(StrParam2)
                Value1 = CDbl(StrParam3)
                Value2 = CDbl(StrParam4)
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' Accepts zero, four or five arguments: two periods and two values, optionally after an
    ''' address. Any count from one to three returns False without writing the outputs. Conversion
    ''' errors return False after earlier outputs may already have been written.
    ''' </summary>
    Private Shared Function fReturnTwoPeriodsAndTwoValues(ByRef StrParam1 As String, ByRef StrParam2 As String, ByRef StrParam3 As String, ByRef StrParam4 As String, ByRef StrParam5 As String, ByRef StrAddr As String, ByRef TitleDefault As String, ByRef RangeOutput As String, ByRef Period1 As Integer, ByRef Period2 As Integer, ByRef Value1 As Double, ByRef Value2 As Double, ByRef DefaultPeriod1 As Integer, ByRef DefaultPeriod2 As Integer, ByRef DefaultValue1 As Double, ByRef DefaultValue2 As Double) As Boolean
        Dim mOK As Boolean = False
        Try
            Dim tmpAddr As String = Nothing
            If StrParam1 Is Nothing Then
                Period1 = DefaultPeriod1
                Period2 = DefaultPeriod2
                Value1 = DefaultValue1
                Value2 = DefaultValue2
                RangeOutput = TitleDefault
            ElseIf StrParam2 Is Nothing Then
                Exit Try
            ElseIf StrParam3 Is Nothing Then
                Exit Try
            ElseIf StrParam4 Is Nothing Then
                Exit Try
            ElseIf StrParam5 Is Nothing Then
                Period1 = CInt(StrParam1)
                Period2 = CInt(StrParam2)
                Value1 = CDbl(StrParam3)
                Value2 = CDbl(StrParam4)
                RangeOutput = TitleDefault
            Else
                tmpAddr = StrParam1
                RangeOutput = ReturnAddressRngToCell(StrAddr, tmpAddr)
                Period1 = CInt(StrParam2)
                Period2 = CInt(StrParam3)
                Value1 = CDbl(StrParam4)
                Value2 = CDbl(StrParam5)
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' Each series falls back to its title when its argument is Nothing. If only StrLow is
    ''' supplied, no branch matches, both outputs stay unchanged and the function returns False.
    ''' Supplied text is trimmed but not otherwise checked here.
    ''' </summary>
    Private Shared Function fReturnHLOCV(ByRef StrHigh As String, ByRef StrLow As String, ByRef StrAddrHigh As String, ByRef StrAddrLow As String, ByRef TitleHigh As String, ByRef TitleLow As String) As Boolean
        Dim mOK As Boolean = False
        Try
            If StrHigh Is Nothing And StrLow Is Nothing Then
                StrAddrHigh = TitleHigh
                StrAddrLow = TitleLow
                mOK = True
            ElseIf Not StrHigh Is Nothing And Not StrLow Is Nothing Then
                StrAddrHigh = StrHigh.Trim
                StrAddrLow = StrLow.Trim
                mOK = True
            ElseIf Not StrHigh Is Nothing Then
                StrAddrHigh = StrHigh.Trim
                StrAddrLow = TitleLow
                mOK = True
            End If
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' Arguments are read left to right. If High and Close are given without Low, the third branch
    ''' fails and the fourth takes over, so the Close text is ignored and TitleClose is used. Any
    ''' combination without High returns False and leaves the outputs untouched.
    ''' </summary>
    Private Shared Function fReturnHLOCV(ByRef StrHigh As String, ByRef StrLow As String, ByRef StrClose As String, ByRef StrAddrHigh As String, ByRef StrAddrLow As String, ByRef StrAddrClose As String, ByRef TitleHigh As String, ByRef TitleLow As String, ByRef TitleClose As String) As Boolean
        Dim mOK As Boolean = False
        Try
            If StrHigh Is Nothing And StrLow Is Nothing And StrClose Is Nothing Then
                StrAddrHigh = TitleHigh
                StrAddrLow = TitleLow
                StrAddrClose = TitleClose
                mOK = True
            ElseIf Not StrHigh Is Nothing And Not StrLow Is Nothing And Not StrClose Is Nothing Then
                StrAddrHigh = StrHigh.Trim
                StrAddrLow = StrLow.Trim
                StrAddrClose = StrClose.Trim
                mOK = True
            ElseIf Not StrHigh Is Nothing And Not StrLow Is Nothing Then
                StrAddrHigh = StrHigh.Trim
                StrAddrLow = StrLow.Trim
                StrAddrClose = TitleClose
                mOK = True
            ElseIf Not StrHigh Is Nothing Then
                StrAddrHigh = StrHigh.Trim
                StrAddrLow = TitleLow
                StrAddrClose = TitleClose
                mOK = True
            End If
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' The defaults apply only when StrParam1 is Nothing. Otherwise the first four arguments must
    ''' all be present. Each string is trimmed and the second is converted with CInt to fill
    ''' OutPeriod.
    ''' </summary>
    Private Shared Function fReturnStringParameters(ByRef StrParam1 As String, ByRef StrParam2 As String, ByRef StrParam3 As String, ByRef StrParam4 As String, ByRef StrParam5 As String, ByRef OutParam1 As String, ByRef OutPeriod As Integer, ByRef OutParam3 As String, ByRef OutParam4 As String, ByRef DefaultParam1 As String, ByRef DefaultPeriod As Integer, ByRef DefaultParam3 As String, ByRef DefaultParam4 As String) As Boolean
        Dim mOK As Boolean = False
        Try
            If StrParam1 Is Nothing Then
                OutParam1 = DefaultParam1
                OutPeriod = DefaultPeriod
                OutParam3 = DefaultParam3
                OutParam4 = DefaultParam4
            ElseIf StrParam2 Is Nothing Then
                Exit Try
            ElseIf StrParam3 Is Nothing Then
                Exit Try
            ElseIf StrParam4 Is Nothing Then
                Exit Try
            Else
                OutParam1 = StrParam1.Trim
                OutPeriod = CInt(StrParam2.Trim)
                OutParam3 = StrParam3.Trim
                OutParam4 = StrParam4.Trim
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

    ''' <summary>
    ''' When StrTitle is supplied but CheckRangeAddress rejects it, TitleOutput is left as it was
    ''' and the function still returns True. A False result comes only from an exception.
    ''' </summary>
    Private Shared Function fReturnStrTitle(ByRef StrTitle As String, ByRef TitleDefault As String, ByRef TitleOutput As String) As Boolean
        Dim mOK As Boolean = False
        Try
            If StrTitle Is Nothing Then
                TitleOutput = EncodedStrings.GetString(-977705130)
            Else
                If CheckRangeAddress(StrTitle) Then
                    TitleOutput = StrTitle.Trim
                End If
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function
    ''' <summary>
    ''' Copies the trimmed argument, or the default when it is Nothing. The string operations used
    ''' here cannot throw for a non-Nothing value, so the result is True in practice.
    ''' </summary>
    Private Shared Function ProverkaStringParameters(ByRef StrSoc As String, ByRef StrSocAddr As String, ByRef Default_Soc As String) As Boolean
        Dim mOK As Boolean = False
        Try
            If StrSoc Is Nothing Then
                StrSocAddr = Default_Soc
            Else
                StrSocAddr = StrSoc.Trim
            End If
            mOK = True
        Catch ex As Exception
            mOK = False
        End Try
        Return mOK
    End Function

#End Region

#Region "TAFunctions"
    ''' <summary>
    ''' All wrappers in this region follow one pattern: build Data from the address, the source
    ''' column and the sort order, then call mTA4Net. A False from PrepareData, or any exception,
    ''' leaves Result as Nothing, and the empty Catch hides the cause from the caller.
    ''' </summary>
    Private Shared Function ProverkakeyAcceleration(ByRef StrAddr As String, ByRef StrValues As String, ByRef Period As Integer, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double() = Nothing
            Dim Values As Double() = Nothing
            If Not PrepareData(Data, StrAddr, StrValues, SortOrder) Then
                Exit Try
            End If
            ' The array returned by mTA4Net is handed back as-is, with no trimming to the length
            ' from ProverkakeyFunAddMethod.
            Values = mTA4Net.Acceleration(Data, Period)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Uses the two-dimensional path. High, low, close and volume columns are all passed to
    ''' PrepareDataHLOCV, and the second argument is Nothing.
    ''' </summary>
    Private Shared Function ProverkakeyAccumulationDistribution(ByRef StrAddr As String, ByRef StrHigh As String, ByRef StrLow As String, ByRef StrClose As String, ByRef StrVolume As String, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double(,) = Nothing
            Dim Values As Double() = Nothing
            If Not PrepareDataHLOCV(Data, StrAddr, Nothing, StrHigh, StrLow, StrClose, StrVolume, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AccumulationDistribution(Data)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Takes no period, so only the data array goes to AdvanceDeclineLine.
    ''' </summary>
    Private Shared Function ProverkakeyAdvancedeclineline(ByRef StrAddr As String, ByRef StrValues As String, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double() = Nothing
            Dim Values As Double() = Nothing
            If Not PrepareData(Data, StrAddr, StrValues, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AdvanceDeclineLine(Data)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    Private Shared Function ProverkakeyAroonDown(ByRef StrAddr As String, ByRef StrValues As String, ByRef Period As Integer, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double() = Nothing
            Dim Values As Double() = Nothing
            If Not PrepareData(Data, StrAddr, StrValues, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AroonDown(Data, Period)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Only the high and low columns are supplied. Close and volume are passed as Nothing, so
    ''' PrepareDataHLOCV must accept missing columns for this call to succeed.
    ''' </summary>
    Private Shared Function ProverkakeyAroonOscillator(ByRef StrAddr As String, ByRef StrHigh As String, ByRef StrLow As String, ByRef Period As Integer, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double(,) = Nothing
            Dim Values As Double() = Nothing
            If Not PrepareDataHLOCV(Data, StrAddr, Nothing, StrHigh, StrLow, Nothing, Nothing, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AroonOscillator(Data, Period)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    Private Shared Function ProverkakeyAroonUp(ByRef StrAddr As String, ByRef StrValues As String, ByRef Period As Integer, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double() = Nothing
            Dim Values As Double() = Nothing
            If Not PrepareData(Data, StrAddr, StrValues, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AroonUp(Data, Period)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    Private Shared Function ProverkakeyAverageChanges(ByRef StrAddr As String, ByRef StrValues As String, ByRef Period As Integer, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double() = Nothing
            Dim Values As Double() = Nothing
            If Not PrepareData(Data, StrAddr, StrValues, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AverageChanges(Data, Period)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    Private Shared Function ProverkakeyAverageNegativeChanges(ByRef StrAddr As String, ByRef StrValues As String, ByRef Period As Integer, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double() = Nothing
            Dim Values As Double() = Nothing
            If Not PrepareData(Data, StrAddr, StrValues, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AverageNegativeChanges(Data, Period)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Values is declared without an initializer and then set to Nothing on a separate line. The
    ''' behaviour matches the other wrappers.
    ''' </summary>
    Private Shared Function ProverkakeyAverageOfVolumeROC(ByRef StrAddr As String, ByRef StrValues As String, ByRef Period As Integer, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Values As Double()
            Dim Data As Double() = Nothing
            Values = Nothing
            If Not PrepareData(Data, StrAddr, StrValues, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AverageOfVolumeROC(Data, Period)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    Private Shared Function ProverkakeyAveragePositiveChanges(ByRef StrAddr As String, ByRef StrValues As String, ByRef Period As Integer, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double() = Nothing
            Dim Values As Double() = Nothing
            If Not PrepareData(Data, StrAddr, StrValues, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AveragePositiveChanges(Data, Period)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Follows the same pattern as the other two-dimensional wrappers, adding the period argument.
    ''' A failed preparation or calculation returns Nothing rather than an empty array.
    ''' </summary>
    Private Shared Function ProverkakeyAverageTrueRange(ByRef StrAddr As String, ByRef StrHigh As String, ByRef StrLow As String, ByRef StrClose As String, ByRef Period As Integer, ByRef SortOrder As Order) As Double()
        Dim Result As Double() = Nothing
        Try
            Dim Data As Double(,) = Nothing
            Dim Values As Double() = Nothing
            ' High, low and close are supplied with no volume. The needed length comes from the
            ' keyAverageTrueRange entry in ProverkakeyFunAddMethod.
            If Not PrepareDataHLOCV(Data, StrAddr, Nothing, StrHigh, StrLow, StrClose, Nothing, SortOrder) Then
                Exit Try
            End If
            Values = mTA4Net.AverageTrueRange(Data, Period)
            Result = Values
        Catch ex As Exception
        End Try
        Return Result
    End Function
#End Region

End Class

' The encoded strings stay hidden: every number gives an empty string.
Friend Module EncodedStrings
    Friend Function GetString(ByVal n As Integer) As String
        Return String.Empty
    End Function
End Module
