Option Strict Off
Option Explicit On
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Globalization.CultureInfo
Imports System.Windows.Forms
''' <summary>
''' Entry points for the Excel add-in commands, plus shared localized texts and function lists used
''' by the forms. Most state is Shared, so a language load or value change made through one instance
''' is seen by all of them.
''' </summary>
Public Class BulkQuotesXLManager

    ''' <summary>
    ''' Per-instance copy of RegistrationKey. It is passed to every cReg and registration form
    ''' created by this instance.
    ''' </summary>
    Dim secredID As String
    ''' <summary>
    ''' Backing store for GlobalLanguage. Because it is Shared, the last value set through the
    ''' property or through the New overload that takes a culture applies to every instance. Within
    ''' this class it is read only through the property getter.
    ''' </summary>
    Private Shared myGlobalLanguage As CultureInfo
    ''' <summary>
    ''' Backing store for GroupNameProduct. It is Nothing until something sets it. Every licence
    ''' check passes it to cReg, both registration forms receive it, and RunAutoupdate builds its
    ''' version path, product name and settings key from it.
    ''' </summary>
    Private Shared myGroupNameProduct As String
    ''' <summary>
    ''' Backing store for GroupProduct, a Long that stays 0 until set. RunRegistration copies it
    ''' onto cReg before asking IsRegistered, then hands it to whichever registration form opens.
    ''' </summary>
    Private Shared myGroupProduct As Long

    ''' <summary>
    ''' Created once when the type is first used and shared by all instances.
    ''' </summary>
    Public Shared mTA4Net As New TA4Net.CTAFunctions("E-mail: info@selvivan.com", "TA4Net Beta v.1.0")

    ''' <summary>
    ''' Name of the sheet range created in SetupBulkQuotesProject and checked by ErrorRange before
    ''' any download.
    ''' </summary>
    Public Shared BulkQuotes_RangeTicker As String = BulkQuotes_RangeTickerConst
    ''' <summary>
    ''' Starts as Comma and becomes Excel's list separator after LoadAllConstantLanguage runs.
    ''' </summary>
    Public Shared myExcelListSeparator As String = Comma
    ''' <summary>
    ''' Caption of every message box the sheet commands show, and the TextTitleProject given to both
    ''' registration forms. The licence messages in the commands pass String.Empty as their caption
    ''' instead.
    ''' </summary>
    Public Const TitleProject As String = "BulkQuotesXL"


    ''' <summary>
    ''' These lists are rewritten in place to Excel's list separator by LoadAllConstantLanguage;
    ''' code reading them earlier sees the comma form.
    ''' </summary>
    Public Shared PeriodicityValues As String = PeriodicityValuesConst
    ''' <summary>
    ''' Compared with the sheet's data-direction column in CheckCorrectTickersParameters. It is also
    ''' written to column 4 of the periodicity block when the settings sheet is built.
    ''' </summary>
    Public Shared DataDirectionValues As String = DataDirectionValuesConst
    ''' <summary>
    ''' Compared with the data-source column during validation and written to column 7 of the
    ''' periodicity block. Both uses see the separator-converted form once LoadAllConstantLanguage
    ''' has run.
    ''' </summary>
    Public Shared DataSourceValues As String = DataSourceValuesConst
    ''' <summary>
    ''' Copied into ArrayDataSource(9) by each LoadAllConstantLanguage call, before that same call
    ''' converts this field in place to Excel's separator.
    ''' </summary>
    Public Shared DataSourceListValues As String = DataSourceListValuesConst
    ''' <summary>
    ''' Converted to Excel's list separator together with the other value lists at the end of
    ''' LoadAllConstantLanguage.
    ''' </summary>
    Public Shared DataFields As String = DataFieldsConst

    ''' <summary>
    ''' Three fixed identifiers. Language loading never touches them, so their text is the same in
    ''' every culture.
    ''' </summary>
    Public Shared ArrayTypeMethod() As String = {FunctionID, SubID, ArrayFormulaID}
    ''' <summary>
    ''' Seven entries, the same count as ArrayLinkForWebRequest, with one text shared by the first
    ''' two. The array is built once at type initialisation and is not rebuilt by
    ''' LoadAllConstantLanguage.
    ''' </summary>
    Public Shared ArrayCommentForTypeWebRequest() As String = {Text_Not_Select, _
                                                       Text_Not_Select, _
                                                       TextPostRequeest, _
                                                       TextHeadRequeest, _
                                                       TextOptionRequeest, _
                                                       TextPut_Require, _
                                                       TextTrace_Require}


    ''' <summary>
    ''' Seven entries fixed at type initialisation. The first four point to the same lookup page and
    ''' the last three to separate regional pages.
    ''' </summary>
    Public Shared ArrayLinkForWebRequest() As String = {ADDRESS_FX, _
                                                        ADDRESS_FX, _
                                                        ADDRESS_FX, _
                                                        ADDRESS_FX, _
                                                        Yahoo_Site, _
                                                        YahooUK_Site, _
                                                        YahooCanada_Site}


    ''' <summary>
    ''' Public copy of the "%1" placeholder, so forms can Replace it with a sheet or field name.
    ''' Inside this class, CheckCorrectTickersParameters uses the private constant for the same
    ''' purpose.
    ''' </summary>
    Public Shared TEXTREPLICATE As String = TEXTREPLICATEConst
    ''' <summary>
    ''' This message and the public ones below stay Nothing until LoadAllConstantLanguage runs. Each
    ''' command in this class calls that method first, so forms opened by a command see loaded
    ''' texts. Code that reads the fields before any command runs gets Nothing.
    ''' </summary>
    Public Shared TextErrorField As String = Nothing
    Public Shared TextRegistrationsuccessfull As String = Nothing
    Public Shared TextRegistrationError As String = Nothing
    Public Shared TextRegisteredTo As String = Nothing
    Public Shared TextRegisteredEMail As String = Nothing
    Public Shared TextTrialExpired As String = Nothing
    Public Shared TextTrialPeriod As String = Nothing
    Public Shared TextErrorAddres As String = Nothing
    Public Shared TextEmptyAddres As String = Nothing
    Public Shared TextParametersAreNotValid As String = Nothing
    Public Shared TextErrorSheet As String = Nothing
    Public Shared TextNotFieldView As String = Nothing
    Public Shared TextErrorSymbolInName As String = Nothing
    Public Shared TextErrorEndStartDate As String = Nothing
    Public Shared TextErrorTickerIsEmpty As String = Nothing
    Public Shared textDownloadError As String = Nothing
    Public Shared textDataDownloaded As String = Nothing
    Public Shared TextMacroExecuted As String = Nothing
    Public Shared TextErrorNoAutoMacro As String = Nothing
    Public Shared TextErrorNotFieldsForRunMacros As String = Nothing
    Public Shared TextErrorRunGroupFunctions As String = Nothing

    Public Shared ErrorNotNumerickAddress As String = Nothing
    ''' <summary>
    ''' Fetched with key 122 and its constant fallback on every language load; the new text replaces
    ''' the previous one.
    ''' </summary>
    Public Shared TextErrorDataValue As String = Nothing
    Public Shared TextErrorSelectiveDownload As String = Nothing

    ''' <summary>
    ''' Holds ten entries after LoadAllConstantLanguage. Until then it is Nothing, so indexing it
    ''' earlier throws.
    ''' </summary>
    Public Shared ArrayDataSource() As String = Nothing

    ''' <summary>
    ''' Private texts used only by the sheet commands of this class. TextErrorNotDefaultSheetName
    ''' also serves as the Yes/No question asked before an existing settings sheet is rebuilt.
    ''' </summary>
    Private Shared TextErrorNotDefaultSheetName As String = Nothing
    Private Shared TextErrorSheetName As String = Nothing
    ''' <summary>
    ''' Shown by SetupQuotesData, SetupQuotesDataSelective and BulkQuotesManager whenever ErrorRange
    ''' reports a problem with the ticker range; each of them then stops.
    ''' </summary>
    Private Shared TextErrorRange As String = Nothing
    ''' <summary>
    ''' Carries the placeholder that CheckCorrectTickersParameters replaces with the settings sheet
    ''' name when the sheet array has fewer than three rows.
    ''' </summary>
    Private Shared TextErrorRangeClear As String = Nothing
    ''' <summary>
    ''' Shown by CheckCorrectTickersParameters when CheckTickers rejects the sheet array.
    ''' </summary>
    Private Shared TextErrorAddress As String = Nothing

    ''' <summary>
    ''' Three chart type names, in the order lines, candlestick, bars. It is Nothing until
    ''' LoadAllConstantLanguage ReDims it, and each later call replaces it with a new array.
    ''' </summary>
    Public Shared ArrayChartStillEOD() As String

    ''' <summary>
    ''' Two entries addressed by IndexChartStill values. Both texts are reset on every language load
    ''' before being stored here.
    ''' </summary>
    Public Shared ArrayChartStyle() As String = Nothing
    ''' <summary>
    ''' Two entries addressed by typeChartSize values, holding the size names from the size
    ''' constants.
    ''' </summary>
    Public Shared ArrayChartSize() As String = Nothing

    Public Shared textStyleChartDark As String = Nothing
    Public Shared textStyleChartLight As String = Nothing


    ''' <summary>
    ''' The group titles come straight from constants, not from GetLanguageText, so they keep the
    ''' same text whatever language is loaded.
    ''' </summary>
    Public Shared textGroupTA_AllFunctions As String = Nothing
    Public Shared textGroupTA_TrendIndicators As String = Nothing
    Public Shared textGroupTA_VolatilityIndicators As String = Nothing
    Public Shared textGroupTA_MomentumIndicators As String = Nothing
    Public Shared textGroupTA_MarketStrengthIndicators As String = Nothing
    Public Shared textGroupTA_SupportandResistanceIndicators As String = Nothing
    Public Shared textGroupTA_BasicFunctions As String = Nothing
    Public Shared textGroupTA_StatisticalFunctions As String = Nothing
    Public Shared textGroupTA_AlertFunctions As String = Nothing
    Public Shared TextGroupTA_ToolDeveloper As String = Nothing

    ''' <summary>
    ''' Ten group titles indexed by TypeFunctions values. ReturnAllGroips hands out this very array.
    ''' Each LoadAllConstantLanguage call replaces it with a new array through ReDim, so a caller
    ''' still holding the earlier reference keeps the earlier titles.
    ''' </summary>
    Public Shared ArrayGroupFunctions() As String


    ''' <summary>
    ''' Display names of the 89 functions. This is the only array LoadListFunction iterates and
    ''' FindNameFunctions reads. A slot's index identifies the function everywhere in this class,
    ''' including in the check-mark strings.
    ''' </summary>
    Public Shared ArrayFunctions() As String
    ''' <summary>
    ''' Code names parallel to ArrayFunctions: the same index refers to the same function in both.
    ''' </summary>
    Public Shared ArrayFunctionsCodeName() As String
    Public Shared ArrayComments() As String
    ''' <summary>
    ''' Three alert names, rebuilt as a new array by every LoadAllConstantLanguage call.
    ''' </summary>
    Public Shared ArrayAlertFunctions() As String = Nothing

    ''' <summary>
    ''' Staging fields for the comment texts. Each is assigned in LoadAllConstantCommentLanguage and
    ''' then copied into one fixed slot of ArrayComments; nothing else in this class reads them.
    ''' </summary>
    Private Shared textAccDistr As String = Nothing
    Private Shared textAccumulationDistributionLine As String = Nothing
    Private Shared textAccumulator As String = Nothing
    Private Shared textAroon As String = Nothing
    Private Shared textATR As String = Nothing
    Private Shared textBarsEx As String = Nothing
    Private Shared textBarsSince As String = Nothing
    Private Shared textBarsSinceN As String = Nothing
    Private Shared textBetween As String = Nothing
    Private Shared textBollingerBandwidth As String = Nothing
    Private Shared textBollingerBands As String = Nothing
    Private Shared textBoundIndicator As String = Nothing
    Private Shared textBullishColor As String = Nothing
    Private Shared textBarOffset As String = Nothing
    Private Shared textCCI As String = Nothing
    Private Shared textChaikinMoneyFlow As String = Nothing
    Private Shared textChaikinOscillator As String = Nothing
    Private Shared textChaikinVolatility As String = Nothing
    Private Shared textChandeForecast As String = Nothing
    Private Shared textChandeMO As String = Nothing
    Private Shared textCirclePattern As String = Nothing
    Private Shared textCommodityChannelIndex As String = Nothing
    Private Shared textCorrelation As String = Nothing
    Private Shared textCrossann As String = Nothing
    Private Shared textCrossover As String = Nothing
    Private Shared textCrossUnder As String = Nothing
    Private Shared textCrosses As String = Nothing
    Private Shared textClosesAboveBand As String = Nothing
    Private Shared textClosesBelowBand As String = Nothing
    Private Shared textClustered As String = Nothing
    Private Shared textClosesBelowBand2 As String = Nothing
    Private Shared textCompareClose As String = Nothing
    Private Shared textDateChart As String = Nothing
    Private Shared textDateTime As String = Nothing
    Private Shared textDayOfWeek As String = Nothing
    Private Shared textDerivative As String = Nothing
    Private Shared textDifference As String = Nothing
    Private Shared textDMI As String = Nothing
    Private Shared textDmiNeg As String = Nothing
    Private Shared textDmiPos As String = Nothing
    Private Shared textDoji As String = Nothing
    Private Shared textDoubleEMA As String = Nothing
    Private Shared textDoubleTopOrBottom As String = Nothing
    Private Shared textEaseOfMovement As String = Nothing
    Private Shared textExponentialMovingAverage As String = Nothing
    Private Shared textExponentialSmoothing As String = Nothing
    Private Shared textExtreme As String = Nothing
    Private Shared textFibonacciTimeZones As String = Nothing
    Private Shared textFlip As String = Nothing
    Private Shared textFlipFlopped As String = Nothing
    Private Shared textForceIndex As String = Nothing
    Private Shared textGrv As String = Nothing
    Private Shared textHigh As String = Nothing
    Private Shared textHighestDay As String = Nothing
    Private Shared textHorzFibChartPattern As String = Nothing
    Private Shared textHourlyPricingAction As String = Nothing
    Private Shared textHistoricalVolatility As String = Nothing
    Private Shared textIf As String = Nothing
    Private Shared textIchimokuKinkoHyo As String = Nothing
    Private Shared textIime As String = Nothing
    Private Shared textIime2 As String = Nothing
    Private Shared textIsAboveMA As String = Nothing
    Private Shared textIsMAsAligned As String = Nothing
    Private Shared textKeltnerChannel As String = Nothing
    Private Shared textKSTIndicator As String = Nothing
    Private Shared textKyleOscillator As String = Nothing
    Private Shared textLastValue As String = Nothing
    Private Shared textLatestbarValue As String = Nothing
    Private Shared textLags As String = Nothing
    Private Shared textLagLSMA As String = Nothing
    Private Shared textLastVisibleValue As String = Nothing
    Private Shared textLaterValue As String = Nothing
    Private Shared textLengthOfFalseTrend As String = Nothing
    Private Shared textLengthOfTrend As String = Nothing
    Private Shared textLessLag As String = Nothing
    Private Shared textLessLag2 As String = Nothing
    Private Shared textLevels As String = Nothing
    Private Shared textLinearReg As String = Nothing
    Private Shared textLinearRegressionZ As String = Nothing
    Private Shared textLinRegAngle As String = Nothing
    Private Shared textLinRegSlope As String = Nothing
    Private Shared textLowestDay As String = Nothing
    Private Shared textLow As String = Nothing
    Private Shared textMACD As String = Nothing
    Private Shared textMACDHistogram As String = Nothing
    Private Shared textMarketFacilitationIndex As String = Nothing
    Private Shared textMassIndex As String = Nothing
    Private Shared textMaxOf As String = Nothing
    Private Shared textMedianPrice As String = Nothing

    ''' <summary>
    ''' Staging fields for the display names. They are cleared and copied into ArrayFunctions in the
    ''' same method, and each goes to the slot its comment twin occupies in ArrayComments.
    ''' </summary>
    Private Shared nameAccDistr As String = Nothing
    Private Shared nameAccumulationDistributionLine As String = Nothing
    Private Shared nameAccumulator As String = Nothing
    Private Shared nameAroon As String = Nothing
    Private Shared nameATR As String = Nothing
    Private Shared nameBarsEx As String = Nothing
    Private Shared nameBarsSince As String = Nothing
    Private Shared nameBarsSinceN As String = Nothing
    Private Shared nameBetween As String = Nothing
    Private Shared nameBollingerBandwidth As String = Nothing
    Private Shared nameBollingerBands As String = Nothing
    Private Shared nameBoundIndicator As String = Nothing
    Private Shared nameBullishColor As String = Nothing
    Private Shared nameBarOffset As String = Nothing
    Private Shared nameCCI As String = Nothing
    Private Shared nameChaikinMoneyFlow As String = Nothing
    Private Shared nameChaikinOscillator As String = Nothing
    Private Shared nameChaikinVolatility As String = Nothing
    Private Shared nameChandeForecast As String = Nothing
    Private Shared nameChandeMO As String = Nothing
    Private Shared nameCirclePattern As String = Nothing
    Private Shared nameCommodityChannelIndex As String = Nothing
    Private Shared nameCorrelation As String = Nothing
    Private Shared nameCrossann As String = Nothing
    Private Shared nameCrossover As String = Nothing
    Private Shared nameCrossUnder As String = Nothing
    Private Shared nameCrosses As String = Nothing
    Private Shared nameClosesAboveBand As String = Nothing
    Private Shared nameClosesBelowBand As String = Nothing
    Private Shared nameClustered As String = Nothing
    Private Shared nameClosesBelowBand2 As String = Nothing
    Private Shared nameCompareClose As String = Nothing
    Private Shared nameDateChart As String = Nothing
    Private Shared nameDateTime As String = Nothing
    Private Shared nameDayOfWeek As String = Nothing
    Private Shared nameDerivative As String = Nothing
    Private Shared nameDifference As String = Nothing
    Private Shared nameDMI As String = Nothing
    Private Shared nameDmiNeg As String = Nothing
    Private Shared nameDmiPos As String = Nothing
    Private Shared nameDoji As String = Nothing
    Private Shared nameDoubleEMA As String = Nothing
    Private Shared nameDoubleTopOrBottom As String = Nothing
    Private Shared nameEaseOfMovement As String = Nothing
    Private Shared nameExponentialMovingAverage As String = Nothing
    Private Shared nameExponentialSmoothing As String = Nothing
    Private Shared nameExtreme As String = Nothing
    Private Shared nameFibonacciTimeZones As String = Nothing
    Private Shared nameFlip As String = Nothing
    Private Shared nameFlipFlopped As String = Nothing
    Private Shared nameForceIndex As String = Nothing
    Private Shared nameGrv As String = Nothing
    Private Shared nameHigh As String = Nothing
    Private Shared nameHighestDay As String = Nothing
    Private Shared nameHorzFibChartPattern As String = Nothing
    Private Shared nameHourlyPricingAction As String = Nothing
    Private Shared nameHistoricalVolatility As String = Nothing
    Private Shared nameIf As String = Nothing
    Private Shared nameIchimokuKinkoHyo As String = Nothing
    Private Shared nameIime As String = Nothing
    Private Shared nameIime2 As String = Nothing
    Private Shared nameIsAboveMA As String = Nothing
    Private Shared nameIsMAsAligned As String = Nothing
    Private Shared nameKeltnerChannel As String = Nothing
    Private Shared nameKSTIndicator As String = Nothing
    Private Shared nameKyleOscillator As String = Nothing
    Private Shared nameLastValue As String = Nothing
    Private Shared nameLatestbarValue As String = Nothing
    Private Shared nameLags As String = Nothing
    Private Shared nameLagLSMA As String = Nothing
    Private Shared nameLastVisibleValue As String = Nothing
    Private Shared nameLaterValue As String = Nothing
    Private Shared nameLengthOfFalseTrend As String = Nothing
    Private Shared nameLengthOfTrend As String = Nothing
    Private Shared nameLessLag As String = Nothing
    Private Shared nameLessLag2 As String = Nothing
    Private Shared nameLevels As String = Nothing
    Private Shared nameLinearReg As String = Nothing
    Private Shared nameLinearRegressionZ As String = Nothing
    Private Shared nameLinRegAngle As String = Nothing
    Private Shared nameLinRegSlope As String = Nothing
    Private Shared nameLowestDay As String = Nothing
    Private Shared nameLow As String = Nothing
    Private Shared nameMACD As String = Nothing
    Private Shared nameMACDHistogram As String = Nothing
    Private Shared nameMarketFacilitationIndex As String = Nothing
    Private Shared nameMassIndex As String = Nothing
    Private Shared nameMaxOf As String = Nothing
    Private Shared nameMedianPrice As String = Nothing

    ''' <summary>
    ''' Staging fields for the code names. They are handled like the display names and copied into
    ''' ArrayFunctionsCodeName at matching slots.
    ''' </summary>
    Private Shared codeNameAccDistr As String = Nothing
    Private Shared codeNameAccumulationDistributionLine As String = Nothing
    Private Shared codeNameAccumulator As String = Nothing
    Private Shared codeNameAroon As String = Nothing
    Private Shared codeNameATR As String = Nothing
    Private Shared codeNameBarsEx As String = Nothing
    Private Shared codeNameBarsSince As String = Nothing
    Private Shared codeNameBarsSinceN As String = Nothing
    Private Shared codeNameBetween As String = Nothing
    Private Shared codeNameBollingerBandwidth As String = Nothing
    Private Shared codeNameBollingerBands As String = Nothing
    Private Shared codeNameBoundIndicator As String = Nothing
    Private Shared codeNameBullishColor As String = Nothing
    Private Shared codeNameBarOffset As String = Nothing
    Private Shared codeNameCCI As String = Nothing
    Private Shared codeNameChaikinMoneyFlow As String = Nothing
    Private Shared codeNameChaikinOscillator As String = Nothing
    Private Shared codeNameChaikinVolatility As String = Nothing
    Private Shared codeNameChandeForecast As String = Nothing
    Private Shared codeNameChandeMO As String = Nothing
    Private Shared codeNameCirclePattern As String = Nothing
    Private Shared codeNameCommodityChannelIndex As String = Nothing
    Private Shared codeNameCorrelation As String = Nothing
    Private Shared codeNameCrossann As String = Nothing
    Private Shared codeNameCrossover As String = Nothing
    Private Shared codeNameCrossUnder As String = Nothing
    Private Shared codeNameCrosses As String = Nothing
    Private Shared codeNameClosesAboveBand As String = Nothing
    Private Shared codeNameClosesBelowBand As String = Nothing
    Private Shared codeNameClustered As String = Nothing
    Private Shared codeNameClosesBelowBand2 As String = Nothing
    Private Shared codeNameCompareClose As String = Nothing
    Private Shared codeNameDateChart As String = Nothing
    Private Shared codeNameDateTime As String = Nothing
    Private Shared codeNameDayOfWeek As String = Nothing
    Private Shared codeNameDerivative As String = Nothing
    Private Shared codeNameDifference As String = Nothing
    Private Shared codeNameDMI As String = Nothing
    Private Shared codeNameDmiNeg As String = Nothing
    Private Shared codeNameDmiPos As String = Nothing
    Private Shared codeNameDoji As String = Nothing
    Private Shared codeNameDoubleEMA As String = Nothing
    Private Shared codeNameDoubleTopOrBottom As String = Nothing
    Private Shared codeNameEaseOfMovement As String = Nothing
    Private Shared codeNameExponentialMovingAverage As String = Nothing
    Private Shared codeNameExponentialSmoothing As String = Nothing
    Private Shared codeNameExtreme As String = Nothing
    Private Shared codeNameFibonacciTimeZones As String = Nothing
    Private Shared codeNameFlip As String = Nothing
    Private Shared codeNameFlipFlopped As String = Nothing
    Private Shared codeNameForceIndex As String = Nothing
    Private Shared codeNameGrv As String = Nothing
    Private Shared codeNameHigh As String = Nothing
    Private Shared codeNameHighestDay As String = Nothing
    Private Shared codeNameHorzFibChartPattern As String = Nothing
    Private Shared codeNameHourlyPricingAction As String = Nothing
    Private Shared codeNameHistoricalVolatility As String = Nothing
    Private Shared codeNameIf As String = Nothing
    Private Shared codeNameIchimokuKinkoHyo As String = Nothing
    Private Shared codeNameIime As String = Nothing
    Private Shared codeNameIime2 As String = Nothing
    Private Shared codeNameIsAboveMA As String = Nothing
    Private Shared codeNameIsMAsAligned As String = Nothing
    Private Shared codeNameKeltnerChannel As String = Nothing
    Private Shared codeNameKSTIndicator As String = Nothing
    Private Shared codeNameKyleOscillator As String = Nothing
    Private Shared codeNameLastValue As String = Nothing
    Private Shared codeNameLatestbarValue As String = Nothing
    Private Shared codeNameLags As String = Nothing
    Private Shared codeNameLagLSMA As String = Nothing
    Private Shared codeNameLastVisibleValue As String = Nothing
    Private Shared codeNameLaterValue As String = Nothing
    Private Shared codeNameLengthOfFalseTrend As String = Nothing
    Private Shared codeNameLengthOfTrend As String = Nothing
    Private Shared codeNameLessLag As String = Nothing
    Private Shared codeNameLessLag2 As String = Nothing
    Private Shared codeNameLevels As String = Nothing
    Private Shared codeNameLinearReg As String = Nothing
    Private Shared codeNameLinearRegressionZ As String = Nothing
    Private Shared codeNameLinRegAngle As String = Nothing
    Private Shared codeNameLinRegSlope As String = Nothing
    Private Shared codeNameLowestDay As String = Nothing
    Private Shared codeNameLow As String = Nothing
    Private Shared codeNameMACD As String = Nothing
    Private Shared codeNameMACDHistogram As String = Nothing
    Private Shared codeNameMarketFacilitationIndex As String = Nothing
    Private Shared codeNameMassIndex As String = Nothing
    Private Shared codeNameMaxOf As String = Nothing
    Private Shared codeNameMedianPrice As String = Nothing

    ''' <summary>
    ''' Output-array messages loaded in LoadAllConstantLanguage, each with its own key: LessLag
    ''' takes 133, LagLag2 134, Min 135 and TEMA 136.
    ''' </summary>
    Public Shared textErrorOutputArrayLessLag As String = Nothing
    Public Shared textErrorOutputArrayMin As String = Nothing
    Public Shared textErrorOutputArrayLagLag2 As String = Nothing
    Public Shared textErrorOutputArrayTEMA As String = Nothing

    ''' <summary>
    ''' Four names addressed by IndexTableStil values. The four TableStill fields below hold the
    ''' same texts as Objects.
    ''' </summary>
    Public Shared ArrayTableStill() As String
    ''' <summary>
    ''' Declared as Object, but only ever assigned the strings that GetLanguageText returns for keys
    ''' 129 to 132.
    ''' </summary>
    Public Shared TableStillBlue As Object = Nothing
    Public Shared TableStillGreen As Object = Nothing
    Public Shared TableStillYellow As Object = Nothing
    Public Shared TableStillNone As Object = Nothing

    ''' <summary>
    ''' Filled from constants rather than GetLanguageText on every language load, so these texts do
    ''' not vary with the language.
    ''' </summary>
    Public Shared textBillWilliamsProfitunity_Green As String = Nothing
    Public Shared textBillWilliamsProfitunity_Fade As String = Nothing
    Public Shared textBillWilliamsProfitunity_Fake As String = Nothing
    Public Shared textBillWilliamsProfitunity_Squat As String = Nothing

    ''' <summary>
    ''' A plain pass-through to a shared field. Setting it from any instance or form changes it for
    ''' all of them.
    ''' </summary>
    Public Shared Property GlobalLanguage() As CultureInfo
        Get
            Return myGlobalLanguage
        End Get
        Set(ByVal Value As CultureInfo)
            myGlobalLanguage = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by every licence check, by both registration forms and by RunAutoupdate. If it is left
    ''' as Nothing, all of them receive Nothing.
    ''' </summary>
    Public Shared Property GroupNameProduct() As String
        Get
            Return myGroupNameProduct
        End Get
        Set(ByVal Value As String)
            myGroupNameProduct = Value
        End Set
    End Property

    ''' <summary>
    ''' A pass-through to the shared Long. RunRegistration copies it onto cReg and onto both
    ''' registration forms.
    ''' </summary>
    Public Shared Property GroupProduct() As Long
        Get
            Return myGroupProduct
        End Get
        Set(ByVal Value As Long)
            myGroupProduct = Value
        End Set
    End Property


    ''' <summary>
    ''' Only the instance key is set; the shared language keeps whatever value it already had.
    ''' </summary>
    Public Sub New()
        ' Each instance captures the constant at construction. This copy, not the constant, is
        ' what every cReg and registration form created here receives.
        secredID = RegistrationKey
    End Sub
    ''' <summary>
    ''' Setting the language here changes it for every instance, since myGlobalLanguage is shared.
    ''' </summary>
    Public Sub New(ByRef globalLanguage As CultureInfo)
        secredID = RegistrationKey
        ' Only the object reference is stored. If the caller later assigns a different culture to
        ' its own variable, this field keeps the earlier one.
        myGlobalLanguage = globalLanguage
    End Sub

    ''' <summary>
    ''' Builds three arrays of 89 entries (indexes 0 to 88): comments, display names and code names.
    ''' The same index refers to the same function in all three, and LoadListFunction's group lists
    ''' depend on this order. Each call ReDims the arrays, discarding earlier contents.
    ''' </summary>
    Public Shared Sub LoadAllConstantCommentLanguage()

        ' The comment texts come from constants, not from GetLanguageText, so ArrayComments reads
        ' the same in every language. Each field assigned here feeds exactly one ArrayComments
        ' slot below.
        textAccDistr = TextAccDistr_Comment
        textAccumulationDistributionLine = TextAccumulation_Distribution_Line_Comment
        textAccumulator = TextAccumulator_Comment
        textAroon = TextAroon_Comment
        textATR = TextATR_Comment
        textBarsEx = TextBarsEx_Comment
        textBarsSince = TextBarsSince_Comment
        textBarsSinceN = TextBarsSinceN_Comment
        textBetween = TextBetween_Comment
        textBollingerBandwidth = TextBollingerBandwidth_Comment
        textBollingerBands = TextBollingerBands_Comment
        textBoundIndicator = TextBoundIndicator_Comment
        textBullishColor = TextBullishColor_Comment
        textBarOffset = TextBarOffset_Comment
        textCCI = TextCCI_Comment
        textChaikinMoneyFlow = TextChaikinMoneyFlow_Comment
        textChaikinOscillator = TextChaikinOscillator_Comment
        textChaikinVolatility = TextChaikinVolatility_Comment
        textChandeForecast = TextChandeForecast_Comment
        textChandeMO = TextChandeMO_Comment
        textCirclePattern = TextCirclePattern_Comment
        textCommodityChannelIndex = TextCommodityChannelIndex_Comment
        textCorrelation = TextCorrelation_Comment
        ' This comment ends up in slot 23, which LoadListFunction lists under the Statistical
        ' group.
        textCrossann = TextCrossAnn_Comment
        textCrossover = TextCrossOver_Comment
        textCrossUnder = TextcrossUnder_Comment
        textCrosses = TextCrosses_Comment
        textClosesAboveBand = TextCloseAboveBand_Comment
        textClosesBelowBand = TextCloseBelowBand_Comment
        textClustered = TextClustered_Comment
        ' Both band entries take the same comment constant, and so do textIime2 and textLessLag2
        ' below; their positions in ArrayComments still differ.
        textClosesBelowBand2 = TextCloseBelowBand_Comment
        textCompareClose = TextCompareClose_Comment
        textDateChart = TextDateChart_Comment
        textDateTime = TextDateTime_Comment
        textDayOfWeek = TextDayOfWeek_Comment
        textDerivative = TextDerivative_Comment
        textDifference = TextDifference_Comment
        textDMI = TextDMI_Comment
        textDmiNeg = TextDmiNeg_Comment
        textDmiPos = TextDmiPos_Comment
        textDoji = TextDoji_Comment
        textDoubleEMA = TextDoubleEMA_Comment
        textDoubleTopOrBottom = TextDoubleTopOrBottom_Comment
        textEaseOfMovement = TextEaseOfMovement_Comment
        textExponentialMovingAverage = TextExponentialMovingAverage_Comment
        textExponentialSmoothing = TextExponentialSmoothing_Comment
        textExtreme = TextExtreme_Comment
        textFibonacciTimeZones = TextFibonacciTimeZones_Comment
        textFlip = TextFlip_Comment
        textFlipFlopped = TextFlipFlopped_Comment
        textForceIndex = TextForceIndex_Comment
        textGrv = TextGrv_Comment
        textHigh = TextHigh_Comment
        textHighestDay = TextHighestDay_Comment
        textHorzFibChartPattern = TextHorzFibChartPattern_Comment
        textHourlyPricingAction = TextHourlyPricingAction_Comment
        textHistoricalVolatility = TextHistoricalVolatility_Comment
        textIf = TextIf_Comment
        textIchimokuKinkoHyo = TextIchimokuKinkoHyo_Comment
        textIime = TextIime_Comment
        textIime2 = TextIime_Comment
        textIsAboveMA = TextIsAboveMA_Comment
        textIsMAsAligned = TextIsMAsAligned_Comment
        textKeltnerChannel = TextKeltnerChannel_Comment
        textKSTIndicator = TextKSTIndicator_Comment
        textKyleOscillator = TextKyleOscillator_Comment
        textLastValue = TextLastValue_Comment
        textLatestbarValue = TextLatestbarValue_Comment
        textLags = TextLags_Comment
        textLagLSMA = TextLagLSMA_Comment
        textLastVisibleValue = TextLastVisibleValue_Comment
        textLaterValue = TextLaterValue_Comment
        textLengthOfFalseTrend = TextLengthOfFalseTrend_Comment
        textLengthOfTrend = TextLengthOfTrend_Comment
        textLessLag = TextLessLag_Comment
        textLessLag2 = TextLessLag_Comment
        textLevels = TextLevels_Comment
        textLinearReg = TextLinearReg_Comment
        textLinearRegressionZ = TextLinearRegressionZ_Comment
        textLinRegAngle = TextLinRegAngle_Comment
        textLinRegSlope = TextLinRegSlope_Comment
        textLowestDay = TextLowestDay_Comment
        textLow = TextLow_Comment
        textMACD = TextMACD_Comment
        textMACDHistogram = TextMACDHistogram_Comment
        textMarketFacilitationIndex = TextMarketFacilitationIndex_Comment
        textMassIndex = TextMassIndex_Comment
        textMaxOf = TextMaxOf_Comment
        textMedianPrice = TextMedianPrice_Comment

        ' ReDim (88) gives 89 slots, one per assignment below.
        ReDim ArrayComments(88)
        ' Slot numbers here are the function indexes used by LoadListFunction's group lists and by
        ' the check-mark strings. For example, slot 27 (textClosesAboveBand) is the only Support
        ' and Resistance entry, and character 28 of a check-mark string marks it.
        ArrayComments(0) = textAccDistr
        ArrayComments(1) = textAccumulationDistributionLine
        ArrayComments(2) = textAccumulator
        ArrayComments(3) = textAroon
        ArrayComments(4) = textATR
        ArrayComments(5) = textBarsEx
        ArrayComments(6) = textBarsSince
        ArrayComments(7) = textBarsSinceN
        ArrayComments(8) = textBetween
        ArrayComments(9) = textBollingerBandwidth
        ArrayComments(10) = textBollingerBands
        ArrayComments(11) = textBoundIndicator
        ArrayComments(12) = textBullishColor
        ArrayComments(13) = textBarOffset
        ArrayComments(14) = textCCI
        ArrayComments(15) = textChaikinMoneyFlow
        ArrayComments(16) = textChaikinOscillator
        ArrayComments(17) = textChaikinVolatility
        ArrayComments(18) = textChandeForecast
        ArrayComments(19) = textChandeMO
        ArrayComments(20) = textCirclePattern
        ArrayComments(21) = textCommodityChannelIndex
        ArrayComments(22) = textCorrelation
        ArrayComments(23) = textCrossann
        ArrayComments(24) = textCrossover
        ArrayComments(25) = textCrossUnder
        ArrayComments(26) = textCrosses
        ArrayComments(27) = textClosesAboveBand
        ArrayComments(28) = textClosesBelowBand
        ArrayComments(29) = textClustered
        ' Slot 30 repeats the comment of slot 28. Both fall in the Trend group, so ListComments
        ' holds the same text for two of that group's rows.
        ArrayComments(30) = textClosesBelowBand2
        ArrayComments(31) = textCompareClose
        ArrayComments(32) = textDateChart
        ArrayComments(33) = textDateTime
        ArrayComments(34) = textDayOfWeek
        ArrayComments(35) = textDerivative
        ArrayComments(36) = textDifference
        ArrayComments(37) = textDMI
        ArrayComments(38) = textDmiNeg
        ArrayComments(39) = textDmiPos
        ArrayComments(40) = textDoji
        ArrayComments(41) = textDoubleEMA
        ArrayComments(42) = textDoubleTopOrBottom
        ArrayComments(43) = textEaseOfMovement
        ArrayComments(44) = textExponentialMovingAverage
        ArrayComments(45) = textExponentialSmoothing
        ArrayComments(46) = textExtreme
        ArrayComments(47) = textFibonacciTimeZones
        ArrayComments(48) = textFlip
        ArrayComments(49) = textFlipFlopped
        ArrayComments(50) = textForceIndex
        ArrayComments(51) = textGrv
        ArrayComments(52) = textHigh
        ArrayComments(53) = textHighestDay
        ArrayComments(54) = textHorzFibChartPattern
        ArrayComments(55) = textHourlyPricingAction
        ArrayComments(56) = textHistoricalVolatility
        ArrayComments(57) = textIf
        ArrayComments(58) = textIchimokuKinkoHyo
        ArrayComments(59) = textIime
        ' Slots 59 and 60 share one comment text, and both belong to the Momentum group.
        ArrayComments(60) = textIime2
        ArrayComments(61) = textIsAboveMA
        ArrayComments(62) = textIsMAsAligned
        ArrayComments(63) = textKeltnerChannel
        ArrayComments(64) = textKSTIndicator
        ArrayComments(65) = textKyleOscillator
        ArrayComments(66) = textLastValue
        ArrayComments(67) = textLatestbarValue
        ArrayComments(68) = textLags
        ArrayComments(69) = textLagLSMA
        ArrayComments(70) = textLastVisibleValue
        ArrayComments(71) = textLaterValue
        ArrayComments(72) = textLengthOfFalseTrend
        ArrayComments(73) = textLengthOfTrend
        ArrayComments(74) = textLessLag
        ' Slots 74 and 75 share one comment text, and both belong to the Market Strength group.
        ArrayComments(75) = textLessLag2
        ArrayComments(76) = textLevels
        ArrayComments(77) = textLinearReg
        ArrayComments(78) = textLinearRegressionZ
        ArrayComments(79) = textLinRegAngle
        ArrayComments(80) = textLinRegSlope
        ArrayComments(81) = textLowestDay
        ArrayComments(82) = textLow
        ArrayComments(83) = textMACD
        ArrayComments(84) = textMACDHistogram
        ArrayComments(85) = textMarketFacilitationIndex
        ArrayComments(86) = textMassIndex
        ArrayComments(87) = textMaxOf
        ' Slot 88 is the upper bound used by all three ReDims. A new function needs a larger bound
        ' in each ReDim, a slot in every array, and a place in one of LoadListFunction's group
        ' lists.
        ArrayComments(88) = textMedianPrice

        ' Every display name is reset on each call, so anything written to these fields between
        ' calls is lost.
        nameAccDistr = ""
        nameAccumulationDistributionLine = ""
        nameAccumulator = ""
        nameAroon = ""
        nameATR = ""
        nameBarsEx = ""
        nameBarsSince = ""
        nameBarsSinceN = ""
        nameBetween = ""
        nameBollingerBandwidth = ""
        nameBollingerBands = ""
        nameBoundIndicator = ""
        nameBullishColor = ""
        nameBarOffset = ""
        nameCCI = ""
        nameChaikinMoneyFlow = ""
        nameChaikinOscillator = ""
        nameChaikinVolatility = ""
        nameChandeForecast = ""
        nameChandeMO = ""
        nameCirclePattern = ""
        nameCommodityChannelIndex = ""
        nameCorrelation = ""
        nameCrossann = ""
        nameCrossover = ""
        nameCrossUnder = ""
        nameCrosses = ""
        nameClosesAboveBand = ""
        nameClosesBelowBand = ""
        nameClustered = ""
        nameClosesBelowBand2 = ""
        nameCompareClose = ""
        nameDateChart = ""
        nameDateTime = ""
        nameDayOfWeek = ""
        nameDerivative = ""
        nameDifference = ""
        nameDMI = ""
        nameDmiNeg = ""
        nameDmiPos = ""
        nameDoji = ""
        nameDoubleEMA = ""
        nameDoubleTopOrBottom = ""
        nameEaseOfMovement = ""
        nameExponentialMovingAverage = ""
        nameExponentialSmoothing = ""
        nameExtreme = ""
        nameFibonacciTimeZones = ""
        nameFlip = ""
        nameFlipFlopped = ""
        nameForceIndex = ""
        nameGrv = ""
        nameHigh = ""
        nameHighestDay = ""
        nameHorzFibChartPattern = ""
        nameHourlyPricingAction = ""
        nameHistoricalVolatility = ""
        nameIf = ""
        nameIchimokuKinkoHyo = ""
        nameIime = ""
        nameIime2 = ""
        nameIsAboveMA = ""
        nameIsMAsAligned = ""
        nameKeltnerChannel = ""
        nameKSTIndicator = ""
        nameKyleOscillator = ""
        nameLastValue = ""
        nameLatestbarValue = ""
        nameLags = ""
        nameLagLSMA = ""
        nameLastVisibleValue = ""
        nameLaterValue = ""
        nameLengthOfFalseTrend = ""
        nameLengthOfTrend = ""
        nameLessLag = ""
        nameLessLag2 = ""
        nameLevels = ""
        nameLinearReg = ""
        nameLinearRegressionZ = ""
        nameLinRegAngle = ""
        nameLinRegSlope = ""
        nameLowestDay = ""
        nameLow = ""
        nameMACD = ""
        nameMACDHistogram = ""
        nameMarketFacilitationIndex = ""
        nameMassIndex = ""
        nameMaxOf = ""
        nameMedianPrice = ""

        ' All names are set to empty just above, so these entries are empty strings. LoadComboBox
        ' and LoadListBox would skip them, but LoadListFunction adds them as they are.
        ReDim ArrayFunctions(88)
        ' Slot k of this array and slot k of ArrayComments describe the same function.
        ' LoadListFunction relies on this when it pairs a row's name with ArrayComments(I).
        ArrayFunctions(0) = nameAccDistr
        ArrayFunctions(1) = nameAccumulationDistributionLine
        ArrayFunctions(2) = nameAccumulator
        ArrayFunctions(3) = nameAroon
        ArrayFunctions(4) = nameATR
        ArrayFunctions(5) = nameBarsEx
        ArrayFunctions(6) = nameBarsSince
        ArrayFunctions(7) = nameBarsSinceN
        ArrayFunctions(8) = nameBetween
        ArrayFunctions(9) = nameBollingerBandwidth
        ArrayFunctions(10) = nameBollingerBands
        ArrayFunctions(11) = nameBoundIndicator
        ArrayFunctions(12) = nameBullishColor
        ArrayFunctions(13) = nameBarOffset
        ArrayFunctions(14) = nameCCI
        ArrayFunctions(15) = nameChaikinMoneyFlow
        ArrayFunctions(16) = nameChaikinOscillator
        ArrayFunctions(17) = nameChaikinVolatility
        ArrayFunctions(18) = nameChandeForecast
        ArrayFunctions(19) = nameChandeMO
        ArrayFunctions(20) = nameCirclePattern
        ArrayFunctions(21) = nameCommodityChannelIndex
        ArrayFunctions(22) = nameCorrelation
        ArrayFunctions(23) = nameCrossann
        ArrayFunctions(24) = nameCrossover
        ArrayFunctions(25) = nameCrossUnder
        ArrayFunctions(26) = nameCrosses
        ArrayFunctions(27) = nameClosesAboveBand
        ArrayFunctions(28) = nameClosesBelowBand
        ArrayFunctions(29) = nameClustered
        ArrayFunctions(30) = nameClosesBelowBand2
        ArrayFunctions(31) = nameCompareClose
        ArrayFunctions(32) = nameDateChart
        ArrayFunctions(33) = nameDateTime
        ArrayFunctions(34) = nameDayOfWeek
        ArrayFunctions(35) = nameDerivative
        ArrayFunctions(36) = nameDifference
        ArrayFunctions(37) = nameDMI
        ArrayFunctions(38) = nameDmiNeg
        ArrayFunctions(39) = nameDmiPos
        ArrayFunctions(40) = nameDoji
        ArrayFunctions(41) = nameDoubleEMA
        ArrayFunctions(42) = nameDoubleTopOrBottom
        ArrayFunctions(43) = nameEaseOfMovement
        ArrayFunctions(44) = nameExponentialMovingAverage
        ArrayFunctions(45) = nameExponentialSmoothing
        ArrayFunctions(46) = nameExtreme
        ArrayFunctions(47) = nameFibonacciTimeZones
        ArrayFunctions(48) = nameFlip
        ArrayFunctions(49) = nameFlipFlopped
        ArrayFunctions(50) = nameForceIndex
        ArrayFunctions(51) = nameGrv
        ArrayFunctions(52) = nameHigh
        ArrayFunctions(53) = nameHighestDay
        ArrayFunctions(54) = nameHorzFibChartPattern
        ArrayFunctions(55) = nameHourlyPricingAction
        ArrayFunctions(56) = nameHistoricalVolatility
        ArrayFunctions(57) = nameIf
        ArrayFunctions(58) = nameIchimokuKinkoHyo
        ArrayFunctions(59) = nameIime
        ArrayFunctions(60) = nameIime2
        ArrayFunctions(61) = nameIsAboveMA
        ArrayFunctions(62) = nameIsMAsAligned
        ArrayFunctions(63) = nameKeltnerChannel
        ArrayFunctions(64) = nameKSTIndicator
        ArrayFunctions(65) = nameKyleOscillator
        ArrayFunctions(66) = nameLastValue
        ArrayFunctions(67) = nameLatestbarValue
        ArrayFunctions(68) = nameLags
        ArrayFunctions(69) = nameLagLSMA
        ArrayFunctions(70) = nameLastVisibleValue
        ArrayFunctions(71) = nameLaterValue
        ArrayFunctions(72) = nameLengthOfFalseTrend
        ArrayFunctions(73) = nameLengthOfTrend
        ArrayFunctions(74) = nameLessLag
        ArrayFunctions(75) = nameLessLag2
        ArrayFunctions(76) = nameLevels
        ArrayFunctions(77) = nameLinearReg
        ArrayFunctions(78) = nameLinearRegressionZ
        ArrayFunctions(79) = nameLinRegAngle
        ArrayFunctions(80) = nameLinRegSlope
        ArrayFunctions(81) = nameLowestDay
        ArrayFunctions(82) = nameLow
        ArrayFunctions(83) = nameMACD
        ArrayFunctions(84) = nameMACDHistogram
        ArrayFunctions(85) = nameMarketFacilitationIndex
        ArrayFunctions(86) = nameMassIndex
        ArrayFunctions(87) = nameMaxOf
        ArrayFunctions(88) = nameMedianPrice

        ' Code names are reset on each call, the same way as the display names above.
        codeNameAccDistr = ""
        codeNameAccumulationDistributionLine = ""
        codeNameAccumulator = ""
        codeNameAroon = ""
        codeNameATR = ""
        codeNameBarsEx = ""
        codeNameBarsSince = ""
        codeNameBarsSinceN = ""
        codeNameBetween = ""
        codeNameBollingerBandwidth = ""
        codeNameBollingerBands = ""
        codeNameBoundIndicator = ""
        codeNameBullishColor = ""
        codeNameBarOffset = ""
        codeNameCCI = ""
        codeNameChaikinMoneyFlow = ""
        codeNameChaikinOscillator = ""
        codeNameChaikinVolatility = ""
        codeNameChandeForecast = ""
        codeNameChandeMO = ""
        codeNameCirclePattern = ""
        codeNameCommodityChannelIndex = ""
        codeNameCorrelation = ""
        codeNameCrossann = ""
        codeNameCrossover = ""
        codeNameCrossUnder = ""
        codeNameCrosses = ""
        codeNameClosesAboveBand = ""
        codeNameClosesBelowBand = ""
        codeNameClustered = ""
        codeNameClosesBelowBand2 = ""
        codeNameCompareClose = ""
        codeNameDateChart = ""
        codeNameDateTime = ""
        codeNameDayOfWeek = ""
        codeNameDerivative = ""
        codeNameDifference = ""
        codeNameDMI = ""
        codeNameDmiNeg = ""
        codeNameDmiPos = ""
        codeNameDoji = ""
        codeNameDoubleEMA = ""
        codeNameDoubleTopOrBottom = ""
        codeNameEaseOfMovement = ""
        codeNameExponentialMovingAverage = ""
        codeNameExponentialSmoothing = ""
        codeNameExtreme = ""
        codeNameFibonacciTimeZones = ""
        codeNameFlip = ""
        codeNameFlipFlopped = ""
        codeNameForceIndex = ""
        codeNameGrv = ""
        codeNameHigh = ""
        codeNameHighestDay = ""
        codeNameHorzFibChartPattern = ""
        codeNameHourlyPricingAction = ""
        codeNameHistoricalVolatility = ""
        codeNameIf = ""
        codeNameIchimokuKinkoHyo = ""
        codeNameIime = ""
        codeNameIime2 = ""
        codeNameIsAboveMA = ""
        codeNameIsMAsAligned = ""
        codeNameKeltnerChannel = ""
        codeNameKSTIndicator = ""
        codeNameKyleOscillator = ""
        codeNameLastValue = ""
        codeNameLatestbarValue = ""
        codeNameLags = ""
        codeNameLagLSMA = ""
        codeNameLastVisibleValue = ""
        codeNameLaterValue = ""
        codeNameLengthOfFalseTrend = ""
        codeNameLengthOfTrend = ""
        codeNameLessLag = ""
        codeNameLessLag2 = ""
        codeNameLevels = ""
        codeNameLinearReg = ""
        codeNameLinearRegressionZ = ""
        codeNameLinRegAngle = ""
        codeNameLinRegSlope = ""
        codeNameLowestDay = ""
        codeNameLow = ""
        codeNameMACD = ""
        codeNameMACDHistogram = ""
        codeNameMarketFacilitationIndex = ""
        codeNameMassIndex = ""
        codeNameMaxOf = ""
        codeNameMedianPrice = ""

        ' Each call replaces this with a fresh 89-slot array. Code holding the previous array
        ' keeps its old contents.
        ReDim ArrayFunctionsCodeName(88)
        ArrayFunctionsCodeName(0) = codeNameAccDistr
        ArrayFunctionsCodeName(1) = codeNameAccumulationDistributionLine
        ArrayFunctionsCodeName(2) = codeNameAccumulator
        ArrayFunctionsCodeName(3) = codeNameAroon
        ArrayFunctionsCodeName(4) = codeNameATR
        ArrayFunctionsCodeName(5) = codeNameBarsEx
        ArrayFunctionsCodeName(6) = codeNameBarsSince
        ArrayFunctionsCodeName(7) = codeNameBarsSinceN
        ArrayFunctionsCodeName(8) = codeNameBetween
        ArrayFunctionsCodeName(9) = codeNameBollingerBandwidth
        ArrayFunctionsCodeName(10) = codeNameBollingerBands
        ArrayFunctionsCodeName(11) = codeNameBoundIndicator
        ArrayFunctionsCodeName(12) = codeNameBullishColor
        ArrayFunctionsCodeName(13) = codeNameBarOffset
        ArrayFunctionsCodeName(14) = codeNameCCI
        ArrayFunctionsCodeName(15) = codeNameChaikinMoneyFlow
        ArrayFunctionsCodeName(16) = codeNameChaikinOscillator
        ArrayFunctionsCodeName(17) = codeNameChaikinVolatility
        ArrayFunctionsCodeName(18) = codeNameChandeForecast
        ArrayFunctionsCodeName(19) = codeNameChandeMO
        ArrayFunctionsCodeName(20) = codeNameCirclePattern
        ArrayFunctionsCodeName(21) = codeNameCommodityChannelIndex
        ArrayFunctionsCodeName(22) = codeNameCorrelation
        ArrayFunctionsCodeName(23) = codeNameCrossann
        ArrayFunctionsCodeName(24) = codeNameCrossover
        ArrayFunctionsCodeName(25) = codeNameCrossUnder
        ArrayFunctionsCodeName(26) = codeNameCrosses
        ArrayFunctionsCodeName(27) = codeNameClosesAboveBand
        ArrayFunctionsCodeName(28) = codeNameClosesBelowBand
        ArrayFunctionsCodeName(29) = codeNameClustered
        ArrayFunctionsCodeName(30) = codeNameClosesBelowBand2
        ArrayFunctionsCodeName(31) = codeNameCompareClose
        ArrayFunctionsCodeName(32) = codeNameDateChart
        ArrayFunctionsCodeName(33) = codeNameDateTime
        ArrayFunctionsCodeName(34) = codeNameDayOfWeek
        ArrayFunctionsCodeName(35) = codeNameDerivative
        ArrayFunctionsCodeName(36) = codeNameDifference
        ArrayFunctionsCodeName(37) = codeNameDMI
        ArrayFunctionsCodeName(38) = codeNameDmiNeg
        ArrayFunctionsCodeName(39) = codeNameDmiPos
        ArrayFunctionsCodeName(40) = codeNameDoji
        ArrayFunctionsCodeName(41) = codeNameDoubleEMA
        ArrayFunctionsCodeName(42) = codeNameDoubleTopOrBottom
        ArrayFunctionsCodeName(43) = codeNameEaseOfMovement
        ArrayFunctionsCodeName(44) = codeNameExponentialMovingAverage
        ArrayFunctionsCodeName(45) = codeNameExponentialSmoothing
        ArrayFunctionsCodeName(46) = codeNameExtreme
        ArrayFunctionsCodeName(47) = codeNameFibonacciTimeZones
        ArrayFunctionsCodeName(48) = codeNameFlip
        ArrayFunctionsCodeName(49) = codeNameFlipFlopped
        ArrayFunctionsCodeName(50) = codeNameForceIndex
        ArrayFunctionsCodeName(51) = codeNameGrv
        ArrayFunctionsCodeName(52) = codeNameHigh
        ArrayFunctionsCodeName(53) = codeNameHighestDay
        ArrayFunctionsCodeName(54) = codeNameHorzFibChartPattern
        ArrayFunctionsCodeName(55) = codeNameHourlyPricingAction
        ArrayFunctionsCodeName(56) = codeNameHistoricalVolatility
        ArrayFunctionsCodeName(57) = codeNameIf
        ArrayFunctionsCodeName(58) = codeNameIchimokuKinkoHyo
        ArrayFunctionsCodeName(59) = codeNameIime
        ArrayFunctionsCodeName(60) = codeNameIime2
        ArrayFunctionsCodeName(61) = codeNameIsAboveMA
        ArrayFunctionsCodeName(62) = codeNameIsMAsAligned
        ArrayFunctionsCodeName(63) = codeNameKeltnerChannel
        ArrayFunctionsCodeName(64) = codeNameKSTIndicator
        ArrayFunctionsCodeName(65) = codeNameKyleOscillator
        ArrayFunctionsCodeName(66) = codeNameLastValue
        ArrayFunctionsCodeName(67) = codeNameLatestbarValue
        ArrayFunctionsCodeName(68) = codeNameLags
        ArrayFunctionsCodeName(69) = codeNameLagLSMA
        ArrayFunctionsCodeName(70) = codeNameLastVisibleValue
        ArrayFunctionsCodeName(71) = codeNameLaterValue
        ArrayFunctionsCodeName(72) = codeNameLengthOfFalseTrend
        ArrayFunctionsCodeName(73) = codeNameLengthOfTrend
        ArrayFunctionsCodeName(74) = codeNameLessLag
        ArrayFunctionsCodeName(75) = codeNameLessLag2
        ArrayFunctionsCodeName(76) = codeNameLevels
        ArrayFunctionsCodeName(77) = codeNameLinearReg
        ArrayFunctionsCodeName(78) = codeNameLinearRegressionZ
        ArrayFunctionsCodeName(79) = codeNameLinRegAngle
        ArrayFunctionsCodeName(80) = codeNameLinRegSlope
        ArrayFunctionsCodeName(81) = codeNameLowestDay
        ArrayFunctionsCodeName(82) = codeNameLow
        ArrayFunctionsCodeName(83) = codeNameMACD
        ArrayFunctionsCodeName(84) = codeNameMACDHistogram
        ArrayFunctionsCodeName(85) = codeNameMarketFacilitationIndex
        ArrayFunctionsCodeName(86) = codeNameMassIndex
        ArrayFunctionsCodeName(87) = codeNameMaxOf
        ' The last code name completes the third parallel array; all three now span indexes 0 to
        ' 88 with the same function at each index.
        ArrayFunctionsCodeName(88) = codeNameMedianPrice
    End Sub
    ''' <summary>
    ''' Loads every localized message and list into shared fields. Every public command calls this
    ''' first, so all instances share one language state. It ends by loading function comments and
    ''' converting value lists to Excel's list separator.
    ''' </summary>
    Public Shared Sub LoadAllConstantLanguage()

        ' Each message here is fetched with a numeric key and the constant text passed next to it.
        ' The result replaces whatever the field held from an earlier call, so reloading after a
        ' language change refreshes every looked-up message.
        TextErrorField = GetLanguageText(112, Text_An_Invalid_Value_Has_Been_Entered_In_One_Or_More_Fields_001)

        ' An empty default means an empty message whenever GetLanguageText has no text for that
        ' key.
        TextRegistrationsuccessfull = GetLanguageText(113, "")
        ' Passed to both registration forms as their registration error text.
        TextRegistrationError = GetLanguageText(114, TextRegistrationedError)
        TextRegisteredTo = GetLanguageText(115, "")
        ' Set directly rather than looked up, so this label does not change with the language.
        TextRegisteredEMail = ""
        ' The address messages, fetched with keys 117 and 118.
        TextErrorAddres = GetLanguageText(117, TextErrorDontAddress002)
        TextEmptyAddres = GetLanguageText(118, TextNonSelect001)

        ' The fallback text ends with the placeholder, so a caller that replaces TEXTREPLICATE
        ' with a sheet name completes the message.
        TextErrorSheet = GetLanguageText(119, TextErrorNotSheetExcel001)
        TextParametersAreNotValid = GetLanguageText(120, TextParametersAreNotValidMessage)
        TextErrorNotFieldsForRunMacros = GetLanguageText(121, TextErrorNotFieldsExecuteMacros)
        TextErrorDataValue = GetLanguageText(122, TextErrorDataValueMessage)

        ' Shown by each licensed command when RestDays is zero or less, just before the
        ' registration dialog opens.
        TextTrialExpired = GetLanguageText(123, TextTrialExpiredMessage)
        ' The commands append the day count directly with &, so the text carries its own
        ' separator. The fallback ends in a colon and a space, giving, for example, "Trial period,
        ' days left: 5".
        TextTrialPeriod = GetLanguageText(124, TextTrialPeriodMessage)

        TextNotFieldView = GetLanguageText(125, TextNotFieldsViewMessage)
        TextErrorSymbolInName = GetLanguageText(126, TextErrorSymbolInNameMessage)
        TextErrorEndStartDate = GetLanguageText(127, TextErrorEndStartDateMessage)

        ' Message for an empty ticker cell.
        TextErrorTickerIsEmpty = GetLanguageText(128, TextErrorTickerIsEmptyMessage)
        ' These are Object fields stored into a String array; under Option Strict Off the
        ' conversion happens implicitly at assignment.
        TableStillBlue = GetLanguageText(129, TextTableStillBlue)
        TableStillGreen = GetLanguageText(130, TextTableStillGreen)
        TableStillYellow = GetLanguageText(131, TextTableStillYellow)
        TableStillNone = GetLanguageText(132, TextTableStillNone)
        ' Four slots, indexes 0 to 3. The IndexTableStil values used below must fall in that
        ' range, or the assignment throws IndexOutOfRangeException.
        ReDim ArrayTableStill(3)
        ArrayTableStill(velranoEnums.IndexTableStil.IndexTableStillBlue) = TableStillBlue
        ArrayTableStill(velranoEnums.IndexTableStil.IndexTableStillGreen) = TableStillGreen
        ArrayTableStill(velranoEnums.IndexTableStil.IndexTableStillYellow) = TableStillYellow
        ArrayTableStill(velranoEnums.IndexTableStil.IndexTableStillNone) = TableStillNone


        ' Each field keeps its own key whatever order the statements appear in, so reordering
        ' these lines changes nothing.
        textErrorOutputArrayLessLag = GetLanguageText(133, textErrorOutputArrayLessLagMessage)
        textErrorOutputArrayMin = GetLanguageText(135, textErrorOutputArrayMinMessage)
        textErrorOutputArrayLagLag2 = GetLanguageText(134, textErrorOutputArrayLagLag2Message)
        textErrorOutputArrayTEMA = GetLanguageText(136, textErrorOutputArrayTEMAMessage)

        ' Message for a failed run of grouped functions, fetched with key 137.
        TextErrorRunGroupFunctions = GetLanguageText(137, Text_Run_Group_Functions)


        ' The alert names are constants, not lookups, and are rebuilt as a new three-slot array on
        ' every call.
        ReDim ArrayAlertFunctions(2)
        ArrayAlertFunctions(0) = Most_Bullish
        ArrayAlertFunctions(1) = Most_Bearish
        ArrayAlertFunctions(2) = Less_Lag_Lag2

        ' This message is also the prompt used in SetupBulkQuotesProject when the settings sheet
        ' already exists.
        TextErrorNotDefaultSheetName = GetLanguageText(138, TextMacro)
        ' Ten slots: nine source titles at indexes 0 to 8 and, at index 9, the list of data source
        ' names.
        ReDim ArrayDataSource(9)
        ArrayDataSource(0) = YahooJapanEnglish_Site
        ArrayDataSource(1) = YahooJapanRussian_Site
        ArrayDataSource(2) = YahooJapanGerman_Site
        ArrayDataSource(3) = YahooJapanFranze_Site
        ArrayDataSource(4) = Yahoo_Site
        ArrayDataSource(5) = YahooUK_Site
        ArrayDataSource(6) = YahooCanada_Site
        ArrayDataSource(7) = GoogleEngeenering_Site
        ArrayDataSource(8) = Yahoo_JAVA_Site
        ' This entry is captured before the list-separator replacement at the end of this method.
        ' On the first call it holds the comma form of DataSourceListValues; on later calls it
        ' holds the form already converted to Excel's separator.
        ArrayDataSource(9) = DataSourceListValues

        ' The two looked-up parts are joined with an empty string between them, so the result is
        ' the first text followed directly by the second. If the second lookup comes back empty,
        ' only the first text remains.
        TextErrorSheetName = GetLanguageText(139, TextAllExecuted) + "" + GetLanguageText(140, "")
        ' Built the same way from keys 141 and 142. It is shown whenever ErrorRange reports a bad
        ' ticker range.
        TextErrorRange = GetLanguageText(141, TextNonSelect) + "" + GetLanguageText(142, "")
        ' The fallback contains the placeholder that CheckCorrectTickersParameters replaces with
        ' the settings sheet name.
        TextErrorRangeClear = GetLanguageText(143, TextErrorDontAddress)
        ' Shown when CheckTickers rejects the sheet array read during validation.
        TextErrorAddress = GetLanguageText(144, TextErrorInCell)

        ' Status messages for download and macro runs, fetched with keys 145 to 147.
        textDownloadError = GetLanguageText(145, TextDownloadError_Message)

        textDataDownloaded = GetLanguageText(146, TextDownloadDataSucsessfullyCompleted)
        TextMacroExecuted = GetLanguageText(147, TextMacro_Executed)
        ' Shares its fallback constant with TextErrorNotFieldsForRunMacros but uses a different
        ' key (148 instead of 121), so the two texts can differ once localized.
        TextErrorNoAutoMacro = GetLanguageText(148, TextErrorNotFieldsExecuteMacros)
        ' Message for a failed selective download, fetched with key 149.
        TextErrorSelectiveDownload = GetLanguageText(149, TextErrorSelectiveDownloadMessage)

        ' This takes the constant default, not the localized TableStillGreen loaded above.
        textBillWilliamsProfitunity_Green = TextTableStillGreen
        ' Fade, Fake and Squat also come straight from constants rather than lookups.
        textBillWilliamsProfitunity_Fade = TextBillWilliamsProfitunity_FadeMessage
        textBillWilliamsProfitunity_Fake = TextBillWilliamsProfitunity_FakeMessage
        textBillWilliamsProfitunity_Squat = TextBillWilliamsProfitunity_SquatMessage

        ' The group titles are copied from constants on each call before being placed into
        ' ArrayGroupFunctions.
        textGroupTA_AllFunctions = Text_All_Functions
        textGroupTA_TrendIndicators = Text_Trend_Indicators
        textGroupTA_VolatilityIndicators = Text_Volatility_Indicators
        textGroupTA_MomentumIndicators = Text_Momentum_Indicators
        textGroupTA_MarketStrengthIndicators = Text_Market_Strength_Indicators
        textGroupTA_SupportandResistanceIndicators = Text_Support_and_Resistance_Indicators
        textGroupTA_BasicFunctions = Text_Basic_Functions
        textGroupTA_StatisticalFunctions = Text_Statistical_Functions
        textGroupTA_AlertFunctions = Text_Alerts_Functions
        TextGroupTA_ToolDeveloper = Text_Tool_Developer
        ' Ten groups, indexes 0 to 9, with All Functions first.
        ReDim ArrayGroupFunctions(9)
        ' The TypeFunctions values must cover 0 to 9 to match the ten slots. LoadListFunction
        ' selects rows by the same values.
        ArrayGroupFunctions(velranoEnums.TypeFunctions.AllFunctions) = textGroupTA_AllFunctions
        ArrayGroupFunctions(velranoEnums.TypeFunctions.TrendIndicators) = textGroupTA_TrendIndicators
        ArrayGroupFunctions(velranoEnums.TypeFunctions.VolatilityIndicators) = textGroupTA_VolatilityIndicators
        ArrayGroupFunctions(velranoEnums.TypeFunctions.MomentumIndicators) = textGroupTA_MomentumIndicators
        ArrayGroupFunctions(velranoEnums.TypeFunctions.MarketStrengthIndicators) = textGroupTA_MarketStrengthIndicators
        ArrayGroupFunctions(velranoEnums.TypeFunctions.SupportandResistanceIndicators) = textGroupTA_SupportandResistanceIndicators
        ArrayGroupFunctions(velranoEnums.TypeFunctions.BasicFunctions) = textGroupTA_BasicFunctions
        ArrayGroupFunctions(velranoEnums.TypeFunctions.StatisticalFunctions) = textGroupTA_StatisticalFunctions
        ArrayGroupFunctions(velranoEnums.TypeFunctions.AlertFunctions) = textGroupTA_AlertFunctions
        ArrayGroupFunctions(velranoEnums.TypeFunctions.ToolDeveloper) = TextGroupTA_ToolDeveloper

        ' Each call replaces this with a new three-slot array in the order lines, candlestick,
        ' bars.
        ReDim ArrayChartStillEOD(2)
        ArrayChartStillEOD(0) = ChartTypeLines
        ArrayChartStillEOD(1) = ChartTypeCandlestick
        ArrayChartStillEOD(2) = ChartTypeBars

        ' Both style names are reset on every call before being placed into ArrayChartStyle.
        textStyleChartDark = ""
        textStyleChartLight = ""

        ' Two slots, so the IndexChartStill values used below must be 0 and 1.
        ReDim ArrayChartStyle(1)
        ArrayChartStyle(velranoEnums.IndexChartStill.IndexStyleChartDark) = textStyleChartDark
        ArrayChartStyle(velranoEnums.IndexChartStill.IndexStyleChartLight) = textStyleChartLight
        ' Two slots, so the typeChartSize values must be 0 and 1. The typeSmall slot gets the
        ' small size name and typeNormal the normal one.
        ReDim ArrayChartSize(1)
        ArrayChartSize(velranoEnums.typeChartSize.typeSmall) = ValueChartSize
        ArrayChartSize(velranoEnums.typeChartSize.typeNormal) = ValueChartWidthHeight

        ' Must run before the separator replacement only in the sense that it does not use those
        ' lists. It is placed here so one call loads both texts and function data.
        LoadAllConstantCommentLanguage()

        ' The value lists are kept in Excel's own list separator so they compare equal to what
        ' CheckCorrectnesTableFields reads from the sheet. For example, "a,b" becomes "a;b" when
        ' Excel's separator is ";". The fields are shared and rewritten in place, and repeated
        ' calls change nothing further once no Comma is left. This line needs
        ' MyExcelProperties.MyExcel.Application to be available.
        myExcelListSeparator = CStr(MyExcelProperties.MyExcel.Application.International(Excel.XlApplicationInternational.xlListSeparator))
        ' If Excel's list separator is itself a comma, each Replace leaves its list unchanged.
        PeriodicityValues = Replace(PeriodicityValues, Comma, myExcelListSeparator)
        DataDirectionValues = Replace(DataDirectionValues, Comma, myExcelListSeparator)
        DataSourceValues = Replace(DataSourceValues, Comma, myExcelListSeparator)
        DataSourceListValues = Replace(DataSourceListValues, Comma, myExcelListSeparator)
        ' DataFields is converted like the other lists. For example, "Date,Open" becomes
        ' "Date;Open" under a semicolon separator.
        DataFields = Replace(DataFields, Comma, myExcelListSeparator)

    End Sub
    ''' <summary>
    ''' A command entry point. It loads the texts, applies the licence gate, builds or rebuilds the
    ''' settings sheet, then runs the update check. An expired licence skips both of the last two
    ''' steps.
    ''' </summary>
    Public Sub NewBulkQuotesProject()

        ' Texts are loaded first because the trial messages below use them, and they stay Nothing
        ' until this runs.
        LoadAllConstantLanguage()
        ' A new cReg is built on every command, so the licence state is read afresh each time
        ' rather than kept between commands.
        Dim myCReg As New EncryptData.cReg(GroupNameProduct, secredID)
        If myCReg.IsTrial = True Then
            ' RestDays of zero or below counts as expired: the message is shown, the registration
            ' dialog opens, and the command stops before any sheet work or update check. For
            ' example, RestDays = 5 shows TextTrialPeriod followed by "5" and then continues.
            If myCReg.RestDays <= 0 Then
                ' The caption is String.Empty, unlike the sheet messages, which use TitleProject.
                MsgBox(TextTrialExpired, vbInformation, String.Empty)
                ' RunRegistration reloads the texts and builds its own cReg. After it returns,
                ' this command stops whatever the user entered, so a new registration takes effect
                ' only on the next command.
                RunRegistration()
                Exit Sub
            Else
                ' & turns RestDays into text and appends it. With RestDays = 12, the box shows the
                ' trial text followed by "12", and the command then continues to the sheet setup.
                MsgBox(TextTrialPeriod & myCReg.RestDays, vbInformation, String.Empty)
            End If
        Else
            ' AllowedOptions values 8 and 72 pass without any day check or message. Every other
            ' non-trial value follows the same RestDays rule as a trial.
            If myCReg.AllowedOptions = 8 Or myCReg.AllowedOptions = 72 Then
            ElseIf myCReg.RestDays <= 0 Then
                ' The same expired path as a trial: message, registration dialog, then stop.
                MsgBox(TextTrialExpired, vbInformation, String.Empty)
                RunRegistration()
                Exit Sub
            Else
                ' A non-trial licence outside the two exempt AllowedOptions values also shows the
                ' remaining days before continuing.
                MsgBox(TextTrialPeriod & myCReg.RestDays, vbInformation, String.Empty)
            End If
        End If


        ' Sheet setup and the update check are reached only when the licence check above did not
        ' exit.
        SetupBulkQuotesProject()

        ' The update check runs after the main work, so a slow or failing check does not hold up
        ' the sheet setup.
        RunAutoupdate(False)
    End Sub
    ''' <summary>
    ''' Uses the same licence gate as NewBulkQuotesProject. Only the work step differs: it validates
    ''' the sheet and runs the full download instead of building the sheet.
    ''' </summary>
    Public Sub BulkQuotesDownloadData()

        LoadAllConstantLanguage()
        ' A fresh cReg per command, built from the shared product name and this instance's key.
        Dim myCReg As New EncryptData.cReg(GroupNameProduct, secredID)
        If myCReg.IsTrial = True Then
            If myCReg.RestDays <= 0 Then
                MsgBox(TextTrialExpired, vbInformation, String.Empty)
                RunRegistration()
                Exit Sub
            Else
                MsgBox(TextTrialPeriod & myCReg.RestDays, vbInformation, String.Empty)
            End If
        Else
            ' Or evaluates both comparisons, so AllowedOptions is read twice; the outcome is the
            ' same as with OrElse.
            If myCReg.AllowedOptions = 8 Or myCReg.AllowedOptions = 72 Then
            ElseIf myCReg.RestDays <= 0 Then
                MsgBox(TextTrialExpired, vbInformation, String.Empty)
                RunRegistration()
                Exit Sub
            Else
                MsgBox(TextTrialPeriod & myCReg.RestDays, vbInformation, String.Empty)
            End If
        End If

        ' Validation and download happen inside this call. A validation message ends that work,
        ' but control returns here and the update check below still runs.
        SetupQuotesData()

        ' Runs only after the download form has closed, since the form is shown modally.
        RunAutoupdate(False)
    End Sub
    ''' <summary>
    ''' Uses the same licence gate as the full download, but opens the selective download form
    ''' instead.
    ''' </summary>
    Public Sub BulkQuotesSelectiveDownloadData()

        LoadAllConstantLanguage()
        Dim myCReg As New EncryptData.cReg(GroupNameProduct, secredID)
        If myCReg.IsTrial = True Then
            If myCReg.RestDays <= 0 Then
                MsgBox(TextTrialExpired, vbInformation, String.Empty)
                RunRegistration()
                Exit Sub
            Else
                MsgBox(TextTrialPeriod & myCReg.RestDays, vbInformation, String.Empty)
            End If
        Else
            If myCReg.AllowedOptions = 8 Or myCReg.AllowedOptions = 72 Then
            ElseIf myCReg.RestDays <= 0 Then
                MsgBox(TextTrialExpired, vbInformation, String.Empty)
                RunRegistration()
                Exit Sub
            Else
                MsgBox(TextTrialPeriod & myCReg.RestDays, vbInformation, String.Empty)
            End If
        End If


        ' Runs the same sheet, range and field checks as SetupQuotesData before the selective form
        ' opens.
        SetupQuotesDataSelective()

        ' The update check runs after the selective form closes, or after a validation message.
        RunAutoupdate(False)
    End Sub
    ''' <summary>
    ''' Reached directly as a command or from an expired licence check. Either way, it shows exactly
    ''' one of two modal forms, chosen by IsRegistered.
    ''' </summary>
    Public Sub RunRegistration()

        LoadAllConstantLanguage()
        ' Stays False until IsRegistered answers.
        Dim Check As Boolean
        Dim myCReg As New EncryptData.cReg(GroupNameProduct, secredID)
        ' GroupProduct is assigned before IsRegistered is queried; keep this order.
        myCReg.GroupProduct = GroupProduct

        ' This answer alone chooses the form; trial days play no part here.
        Check = myCReg.IsRegistered()

        ' An unregistered product opens the entry form. A registered one shows who it is
        ' registered to and which modules are included.
        If Check = False Then
            ' Every text the entry form shows comes from the shared fields loaded just above,
            ' along with the product group values and this instance's key.
            Dim myRegistrationForm As New RegistrationForm.RegistrationForm
            With myRegistrationForm
                .GroupNameProduct = GroupNameProduct
                .GroupProduct = GroupProduct
                .secredIDstring = secredID
                .TextErrorField = TextErrorField
                .TextRegistrationError = TextRegistrationError
                .TextRegistrationSuccessfull = TextRegistrationsuccessfull
                .TextTitleProject = TitleProject
            End With
            ' Modal, so this method waits here until the user closes the form.
            myRegistrationForm.ShowDialog()
            myRegistrationForm = Nothing
        Else
            ' The info form receives the same base values plus the registered name, e-mail and
            ' module list from cReg.
            Dim myRegistrationInfoForm As New RegistrationForm.RegistrationInfoForm
            With myRegistrationInfoForm
                .GroupNameProduct = GroupNameProduct
                .GroupProduct = GroupProduct
                .secredIDstring = secredID
                .TextErrorField = TextErrorField
                .TextRegistrationError = TextRegistrationError
                .TextRegistrationSuccessfull = TextRegistrationsuccessfull
                .TextTitleProject = TitleProject
                ' The label and the registered name are separated by a line break, so the name
                ' appears on the line below the label.
                .TextRegisteredTo = TextRegisteredTo + vbCrLf + myCReg.RegisteredName
                ' TextRegisteredEMail is always empty, so the e-mail text starts with a line
                ' break.
                .TextEmail = TextRegisteredEMail + vbCrLf + myCReg.RegisteredEmail
                ' The module list comes from cReg and reflects the GroupProduct copied onto it
                ' before IsRegistered was asked.
                .TextIncludedModules = myCReg.ShowRegistrationInformationGroupProduct()
                .ShowDialog()
            End With
            myRegistrationInfoForm = Nothing
        End If
        ' Releases this method's reference to cReg once the chosen form has closed.
        myCReg = Nothing
    End Sub
    Public Sub RunSettings()
        ' Texts are reloaded so the settings form sees the current shared lists and messages.
        LoadAllConstantLanguage()
        ' A modal form, released after it closes. It works with the shared lists and messages
        ' reloaded just above.
        Dim formSettings As New SettingsForm
        formSettings.ShowDialog()
        formSettings = Nothing
    End Sub
    ''' <summary>
    ''' For a Boolean, Optional = Nothing means False. Every command in this class passes False.
    ''' </summary>
    Public Sub RunAutoupdate(Optional ByRef Shown As Boolean = Nothing)
        ' Any exception from the update run or the settings save is caught and ignored. A failed
        ' check therefore never reaches the calling command, which has already finished its own
        ' work.
        Try
            ' The setting is read before the update run and written back afterwards with whatever
            ' value Check holds then.
            Dim Check As Boolean = My.Settings.CheckBoxAutomatically
            ' A new updater is created on every call; each run starts from the saved setting read
            ' above.
            Dim myAutoUpdate As New AboutLibrary.AutoUpdate
            With myAutoUpdate
                ' GroupNameProduct must be set before this call, because it forms part of the
                ' version path and the registry key.
                .URLHomeVersion = "http://www.selvivan.com/" + GroupNameProduct + "/version.txt"
                .URLHomeDownload = "http://www.selvivan.com/Files/Downloads.asp"
                .URLHomeNews = "http://www.selvivan.com/index.asp"
                ' The product name the updater uses, the same value that goes into the version
                ' path and the registry key.
                .NameProduct = GroupNameProduct
                ' A path under the current user's registry hive, built from the product name. Two
                ' products with different group names get separate keys.
                .HKEYCU = "Software\TW Analysis\" + GroupNameProduct + "\Settings"
                ' The value name under that key.
                .KeyReestr = "AutoUpdate"
                ' If this call throws, the Catch skips the save below, so the stored setting keeps
                ' its previous value.
                .RunAutoupdate(Check, Shown)
            End With
            myAutoUpdate = Nothing
            With My.Settings
                .CheckBoxAutomatically = Check
                ' Save persists the user settings, so the next command reads the value written
                ' here.
                .Save()
            End With

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Empty or Nothing entries are skipped, so myIndexPozition counts only non-empty items, not
    ''' positions in myArray. For example, with {"A", "", "B"}, index 1 selects "B". An index
    ''' outside the item range falls back to the first item, and an empty list leaves Text
    ''' unchanged.
    ''' </summary>
    Public Shared Sub LoadComboBox _
           (ByRef myComboBox As Windows.Forms.ComboBox, _
            ByRef myArray() As String, ByRef myIndexPozition As Integer)
        ' The control is a reference, so its items change for the caller whether or not the
        ' parameter is ByRef.
        With myComboBox
            Dim so As String
            ' Clearing first means a repeated call replaces the items rather than appending to
            ' them.
            .Items.Clear()
            If myArray IsNot Nothing Then
                For Each so In myArray
                    If Not String.IsNullOrEmpty(so) Then .Items.Add(so)
                Next
            End If

            ' And evaluates both tests every time. With 3 items, index 2 passes and index 3 fails,
            ' so the first item is shown instead.
            If myIndexPozition > -1 And myIndexPozition <= .Items.Count - 1 Then
                ' This sets the visible text to the chosen item rather than setting SelectedIndex.
                .Text = .Items.Item(myIndexPozition).ToString
            ElseIf .Items.Count > 0 Then
                .Text = .Items.Item(0).ToString
            End If
        End With
    End Sub 'ComboBox
    ''' <summary>
    ''' Same filtering and fallback rules as LoadComboBox. Setting SelectedIndex raises the list's
    ''' SelectedIndexChanged event. With no items, Items.Clear has already removed any selection.
    ''' </summary>
    Public Shared Sub LoadListBox _
           (ByRef myListBox As Windows.Forms.ListBox, _
            ByRef myArray() As String, ByRef myIndexPozition As Integer)

        ' The same two-stage fill as LoadComboBox, except that the result is a selection rather
        ' than a text.
        With myListBox
            Dim so As String
            ' Clearing also drops any previous selection, before the new items are added.
            .Items.Clear()
            If myArray IsNot Nothing Then
                For Each so In myArray
                    If Not String.IsNullOrEmpty(so) Then .Items.Add(so)
                Next
            End If

            If myIndexPozition > -1 And myIndexPozition <= .Items.Count - 1 Then
                ' With 3 items and index 5, the range test fails and index 0 is selected instead.
                .SelectedIndex = myIndexPozition
            ElseIf .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
        End With
    End Sub 'ListBox
    ''' <summary>
    ''' Returns Nothing for an index outside the array. ArrayFunctions must already be filled by
    ''' LoadAllConstantCommentLanguage, or LBound fails on a Nothing array.
    ''' </summary>
    Public Shared Function FindNameFunctions(ByRef indexKey As Integer) As String
        ' Stays Nothing when the index is out of range, for example 89 or -1 after a full load.
        Dim myResult As String = Nothing
        ' LBound is 0 here, so after a full load the test reads 0 <= indexKey <= 88.
        If LBound(ArrayFunctions) <= indexKey And indexKey <= UBound(ArrayFunctions) Then

            ' An in-range index returns whatever LoadAllConstantCommentLanguage last stored in
            ' that slot.
            myResult = ArrayFunctions(indexKey)

        End If
        Return myResult
    End Function
    ''' <summary>
    ''' Fills a list, checked list or similar control through late binding (Option Strict Off), so
    ''' ListObject only needs Items, SelectedIndex and, for check marks, SetItemChecked.
    ''' </summary>
    Public Shared Sub LoadListFunction _
           (ByRef ListComments As List(Of String), _
            ByRef ListIndexFunctions As List(Of Integer), _
            ByRef ListObject As Object, _
            ByRef RichTextBoxDescription As System.Windows.Forms.RichTextBox, _
            ByRef indexGroup As velranoEnums.TypeFunctions, Optional ByVal SelectedIndexFunction As Integer = -1, _
            Optional ByVal NameGroup As String = Nothing, _
            Optional ByVal strCkeckedAllFunction As String = Nothing)


        Dim I As Integer = 0
        ' Both output lists and the control are cleared first. An indexGroup value not handled
        ' below therefore leaves everything empty and clears the description.
        ListComments.Clear()
        ListIndexFunctions.Clear()
        ' Late-bound: Items is resolved at run time, so a control without that property throws
        ' MissingMemberException here.
        Dim listItems As Object = ListObject.items
        ' The control is emptied before refilling; a checked list also loses its check marks.
        listItems.Clear()
        ' Each group below picks fixed positions in ArrayFunctions, not names. Apart from
        ' AllFunctions, the eight groups together cover every index from 0 to 88 exactly once.
        ' Adding, removing or reordering an entry in LoadAllConstantCommentLanguage silently moves
        ' functions between groups unless these lists are updated too.
        Select Case indexGroup
            ' All 89 entries become rows in array order, so row k and function k coincide in this
            ' group.
            Case velranoEnums.TypeFunctions.AllFunctions
                ' ArrayFunctions must already be loaded; a For Each over a Nothing array throws.
                For Each item As String In ArrayFunctions
                    listItems.Add(item)
                    ' ListComments and ListIndexFunctions grow in step with the visible rows. Row
                    ' k of the control matches ListComments(k) and the original function index
                    ' ListIndexFunctions(k).
                    ListComments.Add(ArrayComments(I))
                    ListIndexFunctions.Add(I)
                    ' TypeName gives the exact runtime class name, so only a real CheckedListBox
                    ' gets check marks. A subclass would have a different name and would be
                    ' treated like a plain list.
                    If TypeName(ListObject) = "CheckedListBox" Then
                        If Not strCkeckedAllFunction Is Nothing Then
                            If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                ' listItems.Count - 1 is the row just added, not I, because
                                ' filtered groups skip indexes. For example, in TrendIndicators
                                ' function index 12 lands on row 4.
                                ListObject.SetItemChecked(listItems.Count - 1, True)
                            End If
                        End If
                    End If
                    ' The increment follows every element, so the next one is I + 1.
                    I += 1
                Next
            ' 19 functions. Rows follow ascending index, so indexes 2, 3, 4 and 5 become rows 0 to
            ' 3 and index 68 ends on row 18.
            Case velranoEnums.TypeFunctions.TrendIndicators
                For Each item As String In ArrayFunctions
                    Select Case I
                        ' The Case list only decides which indexes appear; the order in which it
                        ' lists them does not affect row order.
                        Case 2, 3, 4, 5, 12, 25, 28, 29, 30, 31, 35, 36, 38, 46, 47, 50, 58, 61, 68
                            listItems.Add(item)
                            ListComments.Add(ArrayComments(I))
                            ListIndexFunctions.Add(I)
                            If TypeName(ListObject) = "CheckedListBox" Then
                                If Not strCkeckedAllFunction Is Nothing Then
                                    If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                        ListObject.SetItemChecked(listItems.Count - 1, True)
                                    End If
                                End If
                            End If
                    End Select
                    ' The increment sits outside the Select, so skipped elements still advance I.
                    I += 1
                Next
            ' Eight functions.
            Case velranoEnums.TypeFunctions.VolatilityIndicators
                For Each item As String In ArrayFunctions
                    Select Case I
                        ' 16 is listed before 15, but rows follow array order: 10, 13, 14, 15, 16,
                        ' 69, 72, 73 become rows 0 to 7.
                        Case 10, 13, 14, 16, 15, 69, 72, 73
                            listItems.Add(item)
                            ListComments.Add(ArrayComments(I))
                            ListIndexFunctions.Add(I)
                            If TypeName(ListObject) = "CheckedListBox" Then
                                If Not strCkeckedAllFunction Is Nothing Then
                                    If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                        ListObject.SetItemChecked(listItems.Count - 1, True)
                                    End If
                                End If
                            End If
                    End Select
                    I += 1
                Next
            ' 21 functions, the largest group.
            Case velranoEnums.TypeFunctions.MomentumIndicators
                For Each item As String In ArrayFunctions
                    Select Case I
                        ' Indexes 0 and 1 are rows 0 and 1, and index 79 is the last row, row 20.
                        Case 0, 1, 11, 17, 32, 34, 40, 41, 44, 45, 51, 52, 53, 55, 59, 60, 62, 65, 76, 77, 79
                            listItems.Add(item)
                            ListComments.Add(ArrayComments(I))
                            ListIndexFunctions.Add(I)
                            If TypeName(ListObject) = "CheckedListBox" Then
                                If Not strCkeckedAllFunction Is Nothing Then
                                    If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                        ListObject.SetItemChecked(listItems.Count - 1, True)
                                    End If
                                End If
                            End If
                    End Select
                    I += 1
                Next
            ' Seven functions.
            Case velranoEnums.TypeFunctions.MarketStrengthIndicators
                For Each item As String In ArrayFunctions
                    Select Case I
                        ' Row order is 8, 19, 20, 26, 39, 74, 75, so row 6 is index 75.
                        Case 8, 19, 20, 26, 39, 74, 75
                            listItems.Add(item)
                            ListComments.Add(ArrayComments(I))
                            ListIndexFunctions.Add(I)
                            If TypeName(ListObject) = "CheckedListBox" Then
                                If Not strCkeckedAllFunction Is Nothing Then
                                    If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                        ListObject.SetItemChecked(listItems.Count - 1, True)
                                    End If
                                End If
                            End If
                    End Select
                    I += 1
                Next
            ' A single function, so this list always has exactly one row, index 27.
            Case velranoEnums.TypeFunctions.SupportandResistanceIndicators
                For Each item As String In ArrayFunctions
                    Select Case I
                        ' Its check mark depends on character 28 of the check-mark string.
                        Case 27
                            listItems.Add(item)
                            ListComments.Add(ArrayComments(I))
                            ListIndexFunctions.Add(I)
                            If TypeName(ListObject) = "CheckedListBox" Then
                                If Not strCkeckedAllFunction Is Nothing Then
                                    If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                        ListObject.SetItemChecked(listItems.Count - 1, True)
                                    End If
                                End If
                            End If
                    End Select

                    I += 1
                Next
            ' Sixteen functions.
            Case velranoEnums.TypeFunctions.BasicFunctions
                For Each item As String In ArrayFunctions
                    Select Case I
                        ' Rows follow this ascending list, so index 6 is row 0 and index 70 is row
                        ' 15.
                        Case 6, 7, 9, 21, 24, 33, 37, 42, 43, 48, 49, 54, 56, 57, 67, 70
                            listItems.Add(item)
                            ListComments.Add(ArrayComments(I))
                            ListIndexFunctions.Add(I)
                            If TypeName(ListObject) = "CheckedListBox" Then
                                If Not strCkeckedAllFunction Is Nothing Then
                                    If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                        ListObject.SetItemChecked(listItems.Count - 1, True)
                                    End If
                                End If
                            End If
                    End Select
                    I += 1
                Next
            ' Four functions.
            Case velranoEnums.TypeFunctions.StatisticalFunctions
                For Each item As String In ArrayFunctions

                    Select Case I
                        ' Rows 0 to 3 are indexes 22, 23, 64 and 71.
                        Case 22, 23, 64, 71
                            listItems.Add(item)
                            ListComments.Add(ArrayComments(I))
                            ListIndexFunctions.Add(I)
                            If TypeName(ListObject) = "CheckedListBox" Then
                                If Not strCkeckedAllFunction Is Nothing Then
                                    If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                        ListObject.SetItemChecked(listItems.Count - 1, True)
                                    End If
                                End If
                            End If
                    End Select

                    I += 1
                Next
            ' Five functions.
            Case velranoEnums.TypeFunctions.AlertFunctions
                For Each item As String In ArrayFunctions
                    Select Case I
                        ' For these rows, the check-mark string is read at characters 19, 64, 67,
                        ' 79 and 81.
                        Case 18, 63, 66, 78, 80
                            listItems.Add(item)
                            ListComments.Add(ArrayComments(I))
                            ListIndexFunctions.Add(I)
                            If TypeName(ListObject) = "CheckedListBox" Then
                                If Not strCkeckedAllFunction Is Nothing Then
                                    If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                        ListObject.SetItemChecked(listItems.Count - 1, True)
                                    End If
                                End If
                            End If
                    End Select
                    I += 1
                Next
            ' Eight functions, the final block of indexes.
            Case velranoEnums.TypeFunctions.ToolDeveloper
                For Each item As String In ArrayFunctions
                    Select Case I
                        ' Indexes 81 to 88 become rows 0 to 7, a fixed offset of 81.
                        Case 81, 82, 83, 84, 85, 86, 87, 88
                            listItems.Add(item)
                            ListComments.Add(ArrayComments(I))
                            ListIndexFunctions.Add(I)
                            If TypeName(ListObject) = "CheckedListBox" Then
                                If Not strCkeckedAllFunction Is Nothing Then
                                    If Mid(strCkeckedAllFunction, I + 1, 1) = numTrue Then
                                        ListObject.SetItemChecked(listItems.Count - 1, True)
                                    End If
                                End If
                            End If
                    End Select
                    I += 1
                Next
        End Select
        ' A checked list always starts on its first row. Other lists use SelectedIndexFunction
        ' when it is below the row count, and use row 0 for -1 or any index at or beyond the
        ' count.
        If listItems.Count > 0 Then
            ' The same exact class-name test used while filling.
            If TypeName(ListObject) = "CheckedListBox" Then
                ListObject.SelectedIndex = 0
            Else
                ' SelectedIndexFunction is a row number in the filtered list, not a function
                ' index. For TrendIndicators, 4 selects function 12.
                If SelectedIndexFunction = -1 Then
                    ListObject.SelectedIndex = 0
                ElseIf SelectedIndexFunction < listItems.Count Then
                    ListObject.SelectedIndex = SelectedIndexFunction
                Else
                    ListObject.SelectedIndex = 0
                End If
            End If


        Else
            ' With no rows, the description is cleared here. When rows exist, this method does not
            ' set it.
            RichTextBoxDescription.Text = Nothing
        End If
        ' Releases the late-bound reference to the item collection; the control keeps its items.
        listItems = Nothing

    End Sub
    ''' <summary>
    ''' Returns the shared array itself, not a copy, so changes made by a caller alter
    ''' ArrayGroupFunctions for everyone.
    ''' </summary>
    Public Shared Function ReturnAllGroips() As String()
        ' Nothing until LoadAllConstantLanguage has run at least once.
        Return ArrayGroupFunctions
    End Function

    ''' <summary>
    ''' Builds six header and parameter blocks for the settings sheet, writes them in one call
    ''' through cSheetExcelBulkQuotes, and then names the ticker range.
    ''' </summary>
    Private Sub SetupBulkQuotesProject()
        ' Declared Object(,), while the builders return Object; under Option Strict Off the value
        ' is converted at assignment.
        Dim myArrayToPrice As Object(,)
        Dim myArrayToBody As Object(,)
        Dim myArrayToParametersTickers As Object(,)
        Dim myArrayToParameters As Object(,)
        Dim myArrayToParametersPeriodicity As Object(,)
        Dim myArrayToHeader As Object(,)
        ' CheckSheetExists returning True means the settings sheet already exists. In that case the
        ' user must answer Yes before it is rebuilt; No leaves the sheet as it is.
        If cSheetExcelBulkQuotes.CheckSheetExists(My.Settings.SettingSheetName) Then
            ' The only other button is Yes, which lets the rebuild go ahead.
            If MsgBox(TextErrorNotDefaultSheetName, MsgBoxStyle.Information + MsgBoxStyle.YesNo, TitleProject) = MsgBoxResult.No Then Exit Sub
        End If

        ' Each builder returns Nothing if it throws, and that Nothing is passed on to
        ' ViewDataToSheetExcel.
        myArrayToHeader = GetMasTickerHeadersToSheet()

        ' The body block: looked-up texts for several columns and one description cell.
        myArrayToBody = GetMasTickerBodysToSheet()
        ' The ticker parameter block.
        myArrayToParametersTickers = GetMasParametersTickersToSheet()
        ' The price block, whose second row has only its first cell set.
        myArrayToPrice = GetMasPriceToSheet()

        ' The parameter block, whose first row is left as Nothing.
        myArrayToParameters = GetMasParametersToSheet()
        ' The periodicity block, carrying the value lists after their separator conversion.
        myArrayToParametersPeriodicity = GetMasParametersPeriodicityToSheet()

        ' All six blocks are written in one call, in the order header, body, ticker parameters,
        ' price, parameters, periodicity.
        cSheetExcelBulkQuotes.ViewDataToSheetExcel(My.Settings.SettingSheetName, myArrayToHeader, myArrayToBody, myArrayToParametersTickers, myArrayToPrice, myArrayToParameters, myArrayToParametersPeriodicity, DefaultName, True)
        ' The named range is created after the data is written. SetupQuotesData and
        ' BulkQuotesManager later check this name through ErrorRange.
        cSheetExcelBulkQuotes.AddNameRangeToSheetExcel(My.Settings.SettingSheetName, BulkQuotes_RangeTicker, DefaultName)
    End Sub
    ''' <summary>
    ''' Returns a 3 x 11 Object array: row 0 holds headers, row 1 holds descriptions and row 2 holds
    ''' column defaults. Cells for empty strings stay Nothing.
    ''' </summary>
    Private Function GetMasTickerHeadersToSheet() As Object
        ' Sets the default result, so the Catch path returns Nothing.
        GetMasTickerHeadersToSheet = Nothing

        Try
            ' Eleven headers. Their UBound, 10, sets the column bound of all three rows.
            Dim MasHeare() As String = {GetLanguageText(46, TextSettings), GetLanguageText(151, TextAddresses), GetLanguageText(150, TextFields), _
                                        GetLanguageText(49, TextDateStart), GetLanguageText(50, TextDateEnd), GetLanguageText(51, TextEnd), _
                                        GetLanguageText(52, TextHour), GetLanguageText(53, TextIs12hoursFormat), GetLanguageText(9, TextDateFormat), _
                                        GetLanguageText(54, TextSymbol), GetLanguageText(55, TextSuffix)}
            ' Eleven descriptions. Columns 1 and 2 take the default start and end dates, and
            ' column 6 takes the anchor cell name.
            Dim MasHeareDescription() As String = {GetLanguageText(152, TextCreated), _
                                   DefaultStartDateText, DefaultEndDateText, GetLanguageText(173, nonText), nonText, _
                                   nonText, DefaultName, nonText, nonText, _
                                   String.Empty, String.Empty}

            Dim MasColumnDefaults() As String = {""}

            ' There is no As clause, so under Option Strict Off this is an Object array of 3 rows
            ' by 11 columns, every cell starting as Nothing.
            Dim MasString(2, UBound(MasHeare))
            ' Both counters start at 0.
            Dim I, J As Integer
            ' Header cells are written without a length check, so an empty header becomes an empty
            ' string rather than Nothing.
            For Each so As String In MasHeare
                MasString(0, I) = so
                I += 1
            Next
            ' This cell is written again by the loop below with the same text, since the first
            ' description entry is non-empty.
            MasString(1, 0) = GetLanguageText(152, TextCreated)
            ' Reset so the descriptions start again at column 0.
            I = 0
            For Each so As String In MasHeareDescription
                ' Empty descriptions leave their cell as Nothing.
                If Len(so) > 0 Then MasString(1, I) = so
                I += 1
            Next
            ' J counts columns in the defaults row.
            J = 0
            ' MasColumnDefaults has a single empty entry, so row 2 stays all Nothing.
            For Each so As String In MasColumnDefaults
                If Len(so) > 0 Then MasString(2, J) = so
                J += 1
            Next
            ' The two-dimensional array is returned as Object.
            GetMasTickerHeadersToSheet = MasString
        Catch ex As Exception
        End Try

    End Function 'Excel Manager
    ''' <summary>
    ''' Returns a 2 x 11 Object array. Empty strings leave their cells as Nothing rather than
    ''' writing an empty value.
    ''' </summary>
    Private Function GetMasTickerBodysToSheet() As Object
        ' Sets the default result for the Catch path.
        GetMasTickerBodysToSheet = Nothing

        Try
            ' Columns 3 to 6, 8 and 9 are built by joining looked-up texts. The other columns are
            ' empty strings and stay Nothing.
            Dim MasHeare() As String = {String.Empty, String.Empty, String.Empty, _
                                        GetLanguageText(173, "") + "" + GetLanguageText(174, "") + "" + GetLanguageText(175, ""), _
                                        GetLanguageText(153, "") + "" + GetLanguageText(154, ""), _
                                        GetLanguageText(155, "") + "" + GetLanguageText(156, ""), _
                                        GetLanguageText(157, ""), _
                                        "", _
                                        GetLanguageText(158, "") + "", _
                                        GetLanguageText(159, "") + "" + GetLanguageText(160, "") + "" + GetLanguageText(161, ""), _
                                        String.Empty}

            ' Only column 0 of the second row can receive text, from key 162.
            Dim MasHeareDescription() As String = {GetLanguageText(162, ""), String.Empty, String.Empty, _
                                                   String.Empty, String.Empty, String.Empty, _
                                                   String.Empty, String.Empty, String.Empty, _
                                                   String.Empty, String.Empty}

            ' Two rows by 11 columns of Object.
            Dim MasString(1, UBound(MasHeare))
            Dim I As Integer
            For Each so As String In MasHeare
                ' A looked-up text that comes back empty leaves its cell as Nothing.
                If Len(so) > 0 Then MasString(0, I) = so
                I += 1
            Next
            I = 0
            ' The same length rule applies to the description row.
            For Each so As String In MasHeareDescription
                If Len(so) > 0 Then MasString(1, I) = so
                I += 1
            Next
            GetMasTickerBodysToSheet = MasString
        Catch ex As Exception
        End Try

    End Function 'Excel Manager
    ''' <summary>
    ''' Builds the 2 x 11 ticker parameter block. Row 0 can receive text only in columns 3 to 9, and
    ''' row 1 only in column 0.
    ''' </summary>
    Private Function GetMasParametersTickersToSheet() As Object
        GetMasParametersTickersToSheet = Nothing

        Try
            ' Columns 3 to 9 take nonText; the rest are empty strings.
            Dim MasHeare() As String = {String.Empty, String.Empty, String.Empty, _
                                        nonText, nonText, nonText, _
                                        nonText, nonText, nonText, _
                                        nonText, String.Empty}

            Dim MasHeareDescription() As String = {nonText, String.Empty, String.Empty, _
                                                   String.Empty, String.Empty, String.Empty, _
                                                   String.Empty, String.Empty, String.Empty, _
                                                   String.Empty, String.Empty}

            Dim MasString(1, UBound(MasHeare))
            Dim I As Integer
            For Each so As String In MasHeare
                ' Only texts with a length are copied, so the cells of empty entries remain
                ' Nothing.
                If Len(so) > 0 Then MasString(0, I) = so
                I += 1
            Next
            I = 0
            For Each so As String In MasHeareDescription
                If Len(so) > 0 Then MasString(1, I) = so
                I += 1
            Next
            GetMasParametersTickersToSheet = MasString
        Catch ex As Exception
        End Try

    End Function 'Excel Manager
    ''' <summary>
    ''' Row 1 gets only its first cell; the rest of that row stays Nothing.
    ''' </summary>
    Private Function GetMasPriceToSheet() As Object
        ' Sets the default result for the Catch path.
        GetMasPriceToSheet = Nothing

        Try
            ' Columns 4, 5, 7, 8 and 9 take nonText, so only those cells of row 0 can be written.
            Dim MasHeare() As String = {String.Empty, String.Empty, String.Empty, _
                                        String.Empty, nonText, nonText, _
                                        String.Empty, nonText, nonText, _
                                        nonText, String.Empty}

            Dim MasString(1, UBound(MasHeare))
            Dim I As Integer
            For Each so As String In MasHeare
                If Len(so) > 0 Then MasString(0, I) = so
                I += 1
            Next
            ' Written without a length check, unlike the cells of row 0.
            MasString(1, 0) = nonText
            GetMasPriceToSheet = MasString
        Catch ex As Exception
        End Try

    End Function 'Excel Manager
    ''' <summary>
    ''' Only row 1 is filled; row 0 stays all Nothing because MasHeare is not read.
    ''' </summary>
    Private Function GetMasParametersToSheet() As Object
        ' Sets the default result for the Catch path.
        GetMasParametersToSheet = Nothing

        Try
            Dim MasHeare() As String = {String.Empty, String.Empty, String.Empty, _
                                        String.Empty, String.Empty, String.Empty, _
                                        String.Empty, String.Empty, String.Empty, _
                                        String.Empty, String.Empty}

            ' Columns 1 and 2 are the only cells that can receive text.
            Dim MasHeareDescription() As String = {String.Empty, nonText, nonText, _
                                                   String.Empty, String.Empty, String.Empty, _
                                                   String.Empty, String.Empty, String.Empty, _
                                                   String.Empty, String.Empty}

            ' The column bound comes from MasHeare's eleven entries.
            Dim MasString(1, UBound(MasHeare))
            Dim I As Integer
            I = 0
            I = 0
            For Each so As String In MasHeareDescription
                If Len(so) > 0 Then MasString(1, I) = so
                I += 1
            Next
            GetMasParametersToSheet = MasString
        Catch ex As Exception
        End Try

    End Function 'Excel Manager
    ''' <summary>
    ''' Row 1 carries the value lists at indexes 3, 4 and 7, already converted to Excel's list
    ''' separator when LoadAllConstantLanguage ran first.
    ''' </summary>
    Private Function GetMasParametersPeriodicityToSheet() As Object
        ' Sets the default result for the Catch path.
        GetMasParametersPeriodicityToSheet = Nothing

        Try
            Dim MasHeare() As String = {String.Empty, String.Empty, String.Empty, _
                                        String.Empty, String.Empty, String.Empty, _
                                        String.Empty, String.Empty, String.Empty, _
                                        String.Empty, String.Empty}

            ' For example, with a semicolon list separator, column 3 holds "d;w;m" and column 4
            ' holds "FTB;FBT".
            Dim MasHeareDescription() As String = {String.Empty, String.Empty, String.Empty, _
                                                   PeriodicityValues, DataDirectionValues, String.Empty, _
                                                   String.Empty, DataSourceValues, String.Empty, _
                                                   String.Empty, String.Empty}

            ' Two rows by 11 columns; row 0 is never written.
            Dim MasString(1, UBound(MasHeare))
            Dim I As Integer
            I = 0
            I = 0
            For Each so As String In MasHeareDescription
                If Len(so) > 0 Then MasString(1, I) = so
                I += 1
            Next

            GetMasParametersPeriodicityToSheet = MasString
        Catch ex As Exception
        End Try

    End Function 'Excel Manager
    'Data

    Private Sub SetupQuotesData()
        ' Downloads need an existing settings sheet and a valid ticker range; either failure stops
        ' here with a message.
        If cSheetExcelBulkQuotes.CheckSheetExists(My.Settings.SettingSheetName) = False Then
            ' The message comes from keys 139 and 140, and the sheet name is not substituted into
            ' it.
            MsgBox(TextErrorSheetName, MsgBoxStyle.Critical, TitleProject)
            Exit Sub
        End If

        ' True means the named ticker range failed ErrorRange's test.
        If cSheetExcelBulkQuotes.ErrorRange(BulkQuotes_RangeTicker) = True Then
            MsgBox(TextErrorRange, MsgBoxStyle.Critical, TitleProject)
            Exit Sub
        End If

        ' The download starts only after every field check passes.
        If CheckCorrectTickersParameters() = True Then

            ' Reached only when every check in CheckCorrectTickersParameters has returned True.
            Run_Download_Macro()
        End If

    End Sub 'Excel Manager
    ''' <summary>
    ''' Reads the settings sheet and runs a fixed chain of checks. It returns True only when all of
    ''' them pass.
    ''' </summary>
    Private Function CheckCorrectTickersParameters() As Boolean
        ' Check becomes True only after the last check passes. Each Exit Function returns the
        ' function's own default, False, because nothing assigns the function name.
        Dim Check As Boolean = False
        Dim myArray As Object(,)
        Dim TextErrorCorrectly As String = Nothing
        Try
            ' Read fresh here; the download routines read the sheet again afterwards.
            myArray = cSheetExcelBulkQuotes.GetMasValuesSheet()
            TextErrorCorrectly = Nothing

            ' At least three rows are needed; the difference between the bounds is the row count
            ' minus one. For example, bounds 1 to 3 give 2 and pass, while bounds 1 to 2 give 1
            ' and fail. The message substitutes the sheet name for TEXTREPLICATEConst.
            If (UBound(myArray, 1) - LBound(myArray, 1)) < 2 Then
                ' For example, if the settings sheet is named Data, the "%1" in the message
                ' becomes Data.
                TextErrorCorrectly = Replace(TextErrorRangeClear, TEXTREPLICATEConst, My.Settings.SettingSheetName)
                MsgBox(TextErrorCorrectly, MsgBoxStyle.Critical, TitleProject)
                Exit Function
            End If
            ' This runs before the column checks, so a bad ticker stops validation before any
            ' value list is compared.
            If Not cSheetExcelBulkQuotes.CheckTickers(myArray) Then
                MsgBox(TextErrorAddress, MsgBoxStyle.Critical, TitleProject)
                Exit Function
            End If
            ' These checks run in order and stop at the first failure. Here they return False
            ' without a message, so any message must come from the check itself.
            If Not cSheetExcelBulkQuotes.CheckCorrectnesTableFields(myArray, velranoEnums.ColumnNameTable.ColumnPeriodicity, PeriodicityValues, 1) Then Exit Function 'check Periodicity in the data
            If Not cSheetExcelBulkQuotes.CheckCorrectnesTableFields(myArray, velranoEnums.ColumnNameTable.ColumnDataDirection, DataDirectionValues, 1) Then Exit Function 'check Data Direction in the data
            If Not cSheetExcelBulkQuotes.CheckCorrectnesTableFields(myArray, velranoEnums.ColumnNameTable.ColumnDataSource, DataSourceValues, 1) Then Exit Function 'check Data Source in the data
            ' The data fields, then the beginning values, then the date pair are checked, in that
            ' order.
            If Not cSheetExcelBulkQuotes.CheckDataFields(myArray) Then Exit Function
            If Not cSheetExcelBulkQuotes.CheckDataBeginning(myArray) Then Exit Function

            ' The start and end dates are checked last.
            If Not cSheetExcelBulkQuotes.CheckStartEndDate(myArray) Then Exit Function

            ' Reached only when every check has passed.
            Check = True
        Catch ex As Exception
            ' An exception, for example from UBound when GetMasValuesSheet returns Nothing, is
            ' shown with its own message, and the function returns False.
            MsgBox(ex.Message, MsgBoxStyle.Critical, TitleProject)
            Exit Function
        End Try
        Return Check
    End Function 'Excel Manager
    ''' <summary>
    ''' Re-reads the sheet and lets ModificationMas approve or adjust the array. It then strips the
    ''' title and default rows and passes the rest to a modal form set to download and then run
    ''' macros.
    ''' </summary>
    Private Sub Run_Download_Macro()
        Dim myArray As Object(,)
        Dim MasNewCreated As Object(,)

        Try
            ' The sheet is read again here; the array validated in CheckCorrectTickersParameters
            ' is not passed in.
            myArray = cSheetExcelBulkQuotes.GetMasValuesSheet()

            ' When ModificationMas returns False, no form opens and nothing is downloaded.
            If cSheetExcelBulkQuotes.ModificationMas(myArray) Then
                ' The full download receives the array with title and default rows removed. The
                ' selective download, by contrast, gets the raw sheet array.
                MasNewCreated = cSheetExcelBulkQuotes.DeleteTitleAndDefaultFromMas(myArray)

                ' The form's options come from the saved user settings: decimal places and view
                ' option.
                Dim myDownloadForm As New DownloadForm
                With myDownloadForm
                    .MasRun = MasNewCreated
                    ' Asks the form to download and then run the macros.
                    .MethodProcessExecute = velranoEnums.ProcessExecute.ExecuteDownloadAndRunMacro
                    .DecimalPlaceFormat = My.Settings.BulkQuotesDecimalPlaces
                    ' The stored number is cast straight to the enum, with no range check.
                    .typeViewOptions = CType(My.Settings.ComboBoxViewOptions, velranoEnums.TypeViewOptions)
                    ' Modal, so execution pauses here until the form closes.
                    .ShowDialog()
                    ' A form shown with ShowDialog is not disposed when it closes, so it is
                    ' disposed here explicitly.
                    .Dispose()
                End With

                myDownloadForm = Nothing
            End If

        Catch ex As Exception
            ' An exception from reading, modifying or running the form is shown with its own
            ' message.
            MsgBox(ex.Message, MsgBoxStyle.Critical, TitleProject)
        End Try
    End Sub 'Excel Manager
    ''' <summary>
    ''' Runs the same sheet and range checks as the full download, with the same messages.
    ''' </summary>
    Private Sub SetupQuotesDataSelective()
        If cSheetExcelBulkQuotes.CheckSheetExists(My.Settings.SettingSheetName) = False Then
            MsgBox(TextErrorSheetName, MsgBoxStyle.Critical, TitleProject)
            Exit Sub
        End If
        If cSheetExcelBulkQuotes.ErrorRange(BulkQuotes_RangeTicker) = True Then
            MsgBox(TextErrorRange, MsgBoxStyle.Critical, TitleProject)
            Exit Sub
        End If

        ' Uses the same validation as the full download before opening the selective form.
        If CheckCorrectTickersParameters() Then
            ' Opens the selective form only after the full validation has passed.
            Run_Selective_Download_Macro()
        End If

    End Sub
    ''' <summary>
    ''' Re-reads the sheet and opens the modal selective download form with that array.
    ''' </summary>
    Private Sub Run_Selective_Download_Macro()
        Dim myArray As Object(,)

        Try
            myArray = cSheetExcelBulkQuotes.GetMasValuesSheet()

            Dim myForm As New SelectiveDownloadForm
            With myForm
                ' Unlike Run_Download_Macro, the unmodified sheet array is passed, including title
                ' and default rows.
                .MasValues = myArray
                ' Modal; the form is disposed afterwards for the same reason as the download form.
                .ShowDialog()
                .Dispose()
            End With
            myForm = Nothing
        Catch ex As Exception
            ' An exception from reading the sheet or running the form is shown with its own
            ' message.
            MsgBox(ex.Message, MsgBoxStyle.Critical, TitleProject)
        End Try
    End Sub 'Excel Manager

    ''' <summary>
    ''' Loads the texts, makes sure the settings sheet exists, then opens the manager form. Unlike
    ''' the other commands, it has no licence gate and no update check.
    ''' </summary>
    Public Sub BulkQuotesManager()
        LoadAllConstantLanguage()
        ' A missing settings sheet is built without asking, because SetupBulkQuotesProject only
        ' prompts when the sheet already exists. An existing sheet with a bad ticker range stops
        ' the command before the manager form opens.
        If cSheetExcelBulkQuotes.CheckSheetExists(My.Settings.SettingSheetName) = False Then
            ' A freshly built sheet is not checked by ErrorRange before the manager form opens.
            SetupBulkQuotesProject()
        ElseIf cSheetExcelBulkQuotes.ErrorRange(BulkQuotes_RangeTicker) = True Then
            MsgBox(TextErrorRange, MsgBoxStyle.Critical, TitleProject)
            Exit Sub
        End If

        ' The manager form opens whenever the sheet existed with a valid range or was just
        ' created.
        logical_ShowBulkQuotesForm()
    End Sub
    ''' <summary>
    ''' Opens the manager form modally and disposes it once it closes.
    ''' </summary>
    Private Sub logical_ShowBulkQuotesForm()
        Dim myFormManager As New ManagerForm
        With myFormManager
            .ShowDialog()
            .Dispose()
        End With
        myFormManager = Nothing
    End Sub

#Region " Default texts and values "

    ''' <summary>
    ''' Title of the message boxes the manager's forms show for a refused entry.
    ''' </summary>
    Public Const TextErrorProgram As String = "Program error"

    Private Const RegistrationKey As String = ""
    ''' <summary>
    ''' Every comma in a list constant is replaced, so list items must not contain commas
    ''' themselves. The shown lists use commas only between items.
    ''' </summary>
    Private Const Comma As String = ","
    ''' <summary>
    ''' Anchor cell of the settings table, and the default start cell of a download.
    ''' </summary>
    Private Const DefaultName As String = "A1"
    ''' <summary>
    ''' Placeholder that the messages carry for a sheet or field name; callers Replace it.
    ''' </summary>
    Private Const TEXTREPLICATEConst As String = "%1"
    ''' <summary>
    ''' An empty text: the sheet builders below and ViewDataToSheetExcel leave a cell, comment size,
    ''' comment colour or number format given it unset.
    ''' </summary>
    Private Const nonText As String = ""
    ''' <summary>
    ''' The character that marks a ticked function in a string of ticks, one character per function.
    ''' </summary>
    Private Const numTrue As String = "1"

    ''' <summary>
    ''' The three method kinds collected into ArrayTypeMethod.
    ''' </summary>
    Private Const FunctionID As String = "Function"
    Private Const SubID As String = "Sub"
    Private Const ArrayFormulaID As String = "ArrayFormula"

    ''' <summary>
    ''' Initial value of BulkQuotes_RangeTicker, and the name AddNameRangeToSheetExcel gives the
    ''' ticker range.
    ''' </summary>
    Private Const BulkQuotes_RangeTickerConst As String = "BulkQuotes_RangeTicker"
    ''' <summary>
    ''' The codes cFieldsSheet.DecodePeriodicity reads.
    ''' </summary>
    Private Const PeriodicityValuesConst As String = "d,w,m"
    ''' <summary>
    ''' TypeDirectionOfData: from top to bottom, from bottom to top.
    ''' </summary>
    Private Const DataDirectionValuesConst As String = "FTB,FBT"
    ''' <summary>
    ''' Source names cFieldsSheet decodes, in TypeManagerRequest order (ManagerForm indexes this
    ''' list with the chosen source). DataSourceListValuesConst names the same sources for the
    ''' source combo box.
    ''' </summary>
    Private Const DataSourceValuesConst As String = "YAHOOADJUSTICLOSEM,YAHOO,YAHOODIVIDENDS,YAHOOOPTIONS,PIFIN,GOOGLE,CBOEOPTIONS"
    ''' <summary>
    ''' Seven entries, the same count and order as DataSourceValuesConst.
    ''' </summary>
    Private Const DataSourceListValuesConst As String = "Yahoo historical adjusted,Yahoo historical,Yahoo dividends,Yahoo options,PIFIN,Google historical,CBOE options"
    ''' <summary>
    ''' The field names DataFieldsForm writes.
    ''' </summary>
    Private Const DataFieldsConst As String = "Date,Open,High,Low,Close,Volume,AdjClose,OpenInt,Dividend"

    ''' <summary>
    ''' Texts for ArrayCommentForTypeWebRequest; Text_Not_Select fills both of its first two slots.
    ''' </summary>
    Private Const Text_Not_Select As String = "Not selected"
    Private Const TextPostRequeest As String = "POST request"
    Private Const TextHeadRequeest As String = "HEAD request"
    Private Const TextOptionRequeest As String = "OPTIONS request"
    Private Const TextPut_Require As String = "PUT request"
    Private Const TextTrace_Require As String = "TRACE request"

    ' Symbol lookup pages, opened by ManagerForm's link.
    Private Const ADDRESS_FX As String = "http://finance.yahoo.com/lookup"
    Private Const Yahoo_Site As String = "http://finance.yahoo.com"
    Private Const YahooUK_Site As String = "http://uk.finance.yahoo.com"
    Private Const YahooCanada_Site As String = "http://ca.finance.yahoo.com"
    ' Source names that ArrayDataSource adds to DownloadForm's section titles.
    Private Const YahooJapanEnglish_Site As String = "Yahoo Japan English site"
    Private Const YahooJapanRussian_Site As String = "Yahoo Japan Russian site"
    Private Const YahooJapanGerman_Site As String = "Yahoo Japan German site"
    Private Const YahooJapanFranze_Site As String = "Yahoo Japan French site"
    Private Const GoogleEngeenering_Site As String = "Google engineering site"
    Private Const Yahoo_JAVA_Site As String = "Yahoo Java site"

    ' The settings form's chart type list, in the order ProverkaStringDefaultChart reads the
    ' chosen index: lines, candlestick, bars.
    Private Const ChartTypeLines As String = "Lines"
    Private Const ChartTypeCandlestick As String = "Candlestick"
    Private Const ChartTypeBars As String = "Bars"
    ' The settings form's chart size list, in typeChartSize order.
    Private Const ValueChartSize As String = "Small"
    Private Const ValueChartWidthHeight As String = "Normal"

    ' The sheet's column headers (row 1) and its default row (row 2).
    Private Const TextSettings As String = "Settings"
    Private Const TextAddresses As String = "Addresses"
    Private Const TextFields As String = "Fields"
    Private Const TextDateStart As String = "Start date"
    Private Const TextDateEnd As String = "End date"
    Private Const TextEnd As String = "End"
    Private Const TextHour As String = "Hour"
    Private Const TextIs12hoursFormat As String = "12-hour format"
    Private Const TextDateFormat As String = "Date format"
    Private Const TextSymbol As String = "Symbol"
    Private Const TextSuffix As String = "Suffix"
    ''' <summary>
    ''' The fallback for key 152, which the header builder uses for the first description cell.
    ''' </summary>
    Private Const TextCreated As String = "Created"
    ' These two fill the default row's start and end dates, which CheckStartEndDate requires and
    ' reads as dates in the current culture: the same 60 days up to today that ManagerForm offers.
    Private Shared ReadOnly DefaultStartDateText As String = DateAdd(DateInterval.Day, -60, Date.Today).ToShortDateString()
    ''' <summary>
    ''' Formatted with the current culture's short date pattern, fixed at type initialisation like
    ''' the start date.
    ''' </summary>
    Private Shared ReadOnly DefaultEndDateText As String = Date.Today.ToShortDateString()

    ' Messages. TextErrorField's default marks the field name with a pair of double quotes, the
    ' placeholder SettingsForm replaces; messages with TEXTREPLICATEConst name a sheet or field.
    Private Const Text_An_Invalid_Value_Has_Been_Entered_In_One_Or_More_Fields_001 As String = "An invalid value has been entered in one or more fields: """""
    Private Const TextRegistrationedError As String = "Registration error"
    Private Const TextErrorDontAddress002 As String = "Error: not an address"
    Private Const TextNonSelect001 As String = "Nothing selected"
    ''' <summary>
    ''' The &amp; between constants is evaluated at compile time, so the message ends with the
    ''' placeholder.
    ''' </summary>
    Private Const TextErrorNotSheetExcel001 As String = "Error: there is no Excel sheet " & TEXTREPLICATEConst
    Private Const TextParametersAreNotValidMessage As String = "The parameters are not valid"
    Private Const TextErrorNotFieldsExecuteMacros As String = "Error: no fields to execute the macros"
    Private Const TextErrorDataValueMessage As String = "Error in a data value"
    Private Const TextTrialExpiredMessage As String = "The trial period has expired."
    ''' <summary>
    ''' Ends with a colon and a space, so the appended day count reads as its value.
    ''' </summary>
    Private Const TextTrialPeriodMessage As String = "Trial period, days left: "
    Private Const TextNotFieldsViewMessage As String = "There are no fields to view"
    Private Const TextErrorSymbolInNameMessage As String = "Error: wrong symbol in the name of " & TEXTREPLICATEConst
    Private Const TextErrorEndStartDateMessage As String = "Error: the start date is after the end date"
    Private Const TextErrorTickerIsEmptyMessage As String = "Error: the ticker is empty"
    ''' <summary>
    ''' Fallbacks for the four table style names. The Green one also fills
    ''' textBillWilliamsProfitunity_Green directly.
    ''' </summary>
    Private Const TextTableStillBlue As String = "Blue"
    Private Const TextTableStillGreen As String = "Green"
    Private Const TextTableStillYellow As String = "Yellow"
    Private Const TextTableStillNone As String = "None"
    ''' <summary>
    ''' Fallbacks for the four output-array messages.
    ''' </summary>
    Private Const textErrorOutputArrayLessLagMessage As String = "Error: the output array is shorter than the lag"
    Private Const textErrorOutputArrayMinMessage As String = "Error: the output array is shorter than the minimum"
    Private Const textErrorOutputArrayLagLag2Message As String = "Error: the output array is shorter than lag and lag 2"
    Private Const textErrorOutputArrayTEMAMessage As String = "Error: the output array is too short for TEMA"
    Private Const Text_Run_Group_Functions As String = "Run group functions"
    ''' <summary>
    ''' The alert names, placed in ArrayAlertFunctions in this order.
    ''' </summary>
    Private Const Most_Bullish As String = "Most bullish"
    Private Const Most_Bearish As String = "Most bearish"
    Private Const Less_Lag_Lag2 As String = "Less lag lag 2"
    ''' <summary>
    ''' Fallback for the question asked before an existing settings sheet is rebuilt.
    ''' </summary>
    Private Const TextMacro As String = "Macro"
    Private Const TextAllExecuted As String = "All executed"
    Private Const TextNonSelect As String = "Nothing selected"
    ''' <summary>
    ''' Ends with the placeholder, which is replaced with the settings sheet name.
    ''' </summary>
    Private Const TextErrorDontAddress As String = "Error: no address on sheet " & TEXTREPLICATEConst
    Private Const TextErrorInCell As String = "Error in a cell"
    ''' <summary>
    ''' Fallbacks for the download and macro status messages.
    ''' </summary>
    Private Const TextDownloadError_Message As String = "Download error"
    Private Const TextDownloadDataSucsessfullyCompleted As String = "Data download successfully completed"
    Private Const TextMacro_Executed As String = "Macro executed"
    Private Const TextErrorSelectiveDownloadMessage As String = "Error in the selective download"
    Private Const TextBillWilliamsProfitunity_FadeMessage As String = "Fade"
    Private Const TextBillWilliamsProfitunity_FakeMessage As String = "Fake"
    Private Const TextBillWilliamsProfitunity_SquatMessage As String = "Squat"

    ''' <summary>
    ''' Ten group titles, stored in ArrayGroupFunctions at their TypeFunctions indexes.
    ''' </summary>
    Private Const Text_All_Functions As String = "All functions"
    Private Const Text_Trend_Indicators As String = "Trend indicators"
    Private Const Text_Volatility_Indicators As String = "Volatility indicators"
    Private Const Text_Momentum_Indicators As String = "Momentum indicators"
    Private Const Text_Market_Strength_Indicators As String = "Market strength indicators"
    Private Const Text_Support_and_Resistance_Indicators As String = "Support and resistance indicators"
    Private Const Text_Basic_Functions As String = "Basic functions"
    Private Const Text_Statistical_Functions As String = "Statistical functions"
    Private Const Text_Alerts_Functions As String = "Alerts functions"
    Private Const Text_Tool_Developer As String = "Tool developer"

    ' Descriptions of the autorun functions, one per entry of ArrayComments.
    Private Const TextAccDistr_Comment As String = "Accumulation/distribution"
    Private Const TextAccumulation_Distribution_Line_Comment As String = "Accumulation distribution line"
    Private Const TextAccumulator_Comment As String = "Accumulator"
    Private Const TextAroon_Comment As String = "Aroon"
    Private Const TextATR_Comment As String = "Average true range (ATR)"
    Private Const TextBarOffset_Comment As String = "Bar offset"
    Private Const TextBarsEx_Comment As String = "Bars ex"
    Private Const TextBarsSince_Comment As String = "Bars since"
    Private Const TextBarsSinceN_Comment As String = "Bars since N"
    Private Const TextBetween_Comment As String = "Between"
    Private Const TextBollingerBands_Comment As String = "Bollinger bands"
    Private Const TextBollingerBandwidth_Comment As String = "Bollinger bandwidth"
    Private Const TextBoundIndicator_Comment As String = "Bound indicator"
    Private Const TextBullishColor_Comment As String = "Bullish color"
    Private Const TextCCI_Comment As String = "Commodity channel index (CCI)"
    Private Const TextChaikinMoneyFlow_Comment As String = "Chaikin money flow"
    Private Const TextChaikinOscillator_Comment As String = "Chaikin oscillator"
    Private Const TextChaikinVolatility_Comment As String = "Chaikin volatility"
    Private Const TextChandeForecast_Comment As String = "Chande forecast"
    Private Const TextChandeMO_Comment As String = "Chande momentum oscillator"
    Private Const TextCirclePattern_Comment As String = "Circle pattern"
    Private Const TextCloseAboveBand_Comment As String = "Close above band"
    ''' <summary>
    ''' Used for two ArrayComments slots, 28 and 30.
    ''' </summary>
    Private Const TextCloseBelowBand_Comment As String = "Close below band"
    Private Const TextClustered_Comment As String = "Clustered"
    Private Const TextCommodityChannelIndex_Comment As String = "Commodity channel index"
    Private Const TextCompareClose_Comment As String = "Compare close"
    Private Const TextCorrelation_Comment As String = "Correlation"
    Private Const TextCrossAnn_Comment As String = "Cross ann"
    Private Const TextCrosses_Comment As String = "Crosses"
    Private Const TextCrossOver_Comment As String = "Cross over"
    Private Const TextcrossUnder_Comment As String = "Cross under"
    Private Const TextDateChart_Comment As String = "Date chart"
    Private Const TextDateTime_Comment As String = "Date time"
    Private Const TextDayOfWeek_Comment As String = "Day of week"
    Private Const TextDerivative_Comment As String = "Derivative"
    Private Const TextDifference_Comment As String = "Difference"
    Private Const TextDMI_Comment As String = "Directional movement index (DMI)"
    Private Const TextDmiNeg_Comment As String = "Negative directional movement (DMI-)"
    Private Const TextDmiPos_Comment As String = "Positive directional movement (DMI+)"
    Private Const TextDoji_Comment As String = "Doji"
    Private Const TextDoubleEMA_Comment As String = "Double exponential moving average"
    Private Const TextDoubleTopOrBottom_Comment As String = "Double top or bottom"
    Private Const TextEaseOfMovement_Comment As String = "Ease of movement"
    Private Const TextExponentialMovingAverage_Comment As String = "Exponential moving average"
    Private Const TextExponentialSmoothing_Comment As String = "Exponential smoothing"
    Private Const TextExtreme_Comment As String = "Extreme"
    Private Const TextFibonacciTimeZones_Comment As String = "Fibonacci time zones"
    Private Const TextFlip_Comment As String = "Flip"
    Private Const TextFlipFlopped_Comment As String = "Flip flopped"
    Private Const TextForceIndex_Comment As String = "Force index"
    Private Const TextGrv_Comment As String = "Grv"
    Private Const TextHigh_Comment As String = "High"
    Private Const TextHighestDay_Comment As String = "Highest day"
    Private Const TextHistoricalVolatility_Comment As String = "Historical volatility"
    Private Const TextHorzFibChartPattern_Comment As String = "Horizontal Fibonacci chart pattern"
    Private Const TextHourlyPricingAction_Comment As String = "Hourly pricing action"
    Private Const TextIchimokuKinkoHyo_Comment As String = "Ichimoku kinko hyo"
    Private Const TextIf_Comment As String = "If"
    ''' <summary>
    ''' Used for two ArrayComments slots, 59 and 60.
    ''' </summary>
    Private Const TextIime_Comment As String = "Iime"
    Private Const TextIsAboveMA_Comment As String = "Is above MA"
    Private Const TextIsMAsAligned_Comment As String = "Is MAs aligned"
    Private Const TextKeltnerChannel_Comment As String = "Keltner channel"
    Private Const TextKSTIndicator_Comment As String = "KST indicator"
    Private Const TextKyleOscillator_Comment As String = "Kyle oscillator"
    Private Const TextLagLSMA_Comment As String = "Lag LSMA"
    Private Const TextLags_Comment As String = "Lags"
    Private Const TextLastValue_Comment As String = "Last value"
    Private Const TextLastVisibleValue_Comment As String = "Last visible value"
    Private Const TextLaterValue_Comment As String = "Later value"
    Private Const TextLatestbarValue_Comment As String = "Latest bar value"
    Private Const TextLengthOfFalseTrend_Comment As String = "Length of false trend"
    Private Const TextLengthOfTrend_Comment As String = "Length of trend"
    ''' <summary>
    ''' Used for two ArrayComments slots, 74 and 75.
    ''' </summary>
    Private Const TextLessLag_Comment As String = "Less lag"
    Private Const TextLevels_Comment As String = "Levels"
    Private Const TextLinearReg_Comment As String = "Linear regression"
    Private Const TextLinearRegressionZ_Comment As String = "Linear regression Z"
    Private Const TextLinRegAngle_Comment As String = "Linear regression angle"
    Private Const TextLinRegSlope_Comment As String = "Linear regression slope"
    Private Const TextLow_Comment As String = "Low"
    Private Const TextLowestDay_Comment As String = "Lowest day"
    Private Const TextMACD_Comment As String = "Moving average convergence/divergence (MACD)"
    Private Const TextMACDHistogram_Comment As String = "MACD histogram"
    Private Const TextMarketFacilitationIndex_Comment As String = "Market facilitation index"
    Private Const TextMassIndex_Comment As String = "Mass index"
    Private Const TextMaxOf_Comment As String = "Max of"
    Private Const TextMedianPrice_Comment As String = "Median price"

#End Region
End Class
