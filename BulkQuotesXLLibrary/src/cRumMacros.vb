Option Strict Off
Option Explicit On

Partial Public Class cRumMacros

  ''' <summary>
  ''' Runs each ";"-separated macro in groupMacro in order against SheetName. Built-in tools work on
  ''' the sheet directly. Indicators read price columns found on the sheet and print a result block.
  ''' Any other name runs as a workbook macro. The first failing macro stops the list, and sheet
  ''' changes made by earlier macros in the list are kept. groupMacro is ByRef, so the caller sees
  ''' it rewritten with line feeds removed.
  ''' </summary>
  Public Shared Function RunMacro(ByRef SheetName As String, ByRef StartAddressOutput As String, ByRef groupMacro As String, ByRef Order As velranoEnums.Order, ByRef Ticker As String, ByRef DataFields As String, ByRef Periodicity As String) As String
    ' form feeds ProverkaStringKeyTools for labels and messages, and key is passed to PrintOutput.
    ' Neither is reset per macro in the tool branch.
    Dim form As velranoEnums.keyFunctions
    ' key is set in each listed tool and indicator case and reaches PrintOutput only when Value is
    ' set. The workbook-macro path in Case Else never sets Value, so it needs no key of its own,
    ' and a tool case's key is never printed either.
    Dim key As velranoEnums.EnumTypeFunctionsTA
    ' Macro is the For Each variable over the split list. Inside the loop it is overwritten with
    ' the trimmed item, so the first-space split further down works on text with no leading or
    ' trailing spaces.
    Dim Macro As String
    ' LocalValue first holds the whole trimmed item and then only the macro name. The Run
    ' classifier and Application.Run receive that name as typed, while both Select blocks compare
    ' it lower-cased, so "RSI" and "rsi" pick the same indicator.
    Dim LocalValue As String
    ' FieldToolOne holds the argument text after the first space. It is not cleared between
    ' macros, but it is read only in the branch that has just assigned it, so one macro's argument
    ' text cannot reach the next macro's slots.
    Dim FieldToolOne As String
    ' FieldToolFirst to FieldToolTwenty are positional argument slots. Validators read between one
    ' and five of them depending on the case, and a workbook macro receives exactly as many as
    ' intFieldToolThird counted, in slot order.
    Dim FieldToolFirst As String
    Dim FieldToolSecond As String
    Dim FieldToolThird As String
    Dim FieldToolFourth As String
    Dim FieldToolFifth As String
    Dim FieldToolSix As String
    Dim FieldToolSeven As String
    Dim FieldToolEight As String
    Dim FieldToolNine As String
    Dim FieldToolTen As String
    Dim FieldToolEleven As String
    Dim FieldToolTwelve As String
    Dim FieldToolThirteen As String
    Dim FieldToolFourteen As String
    Dim FieldToolFifteen As String
    Dim FieldToolSixteen As String
    Dim FieldToolSeventeen As String
    Dim FieldToolEighteen As String
    Dim FieldToolNineteen As String
    Dim FieldToolTwenty As String
    ' item2 is one comma-separated piece of the argument text. Split never yields Nothing for a
    ' piece, so calling Trim on it cannot fail even when the piece is empty.
    Dim item2 As String
    ' dblFieldToolFirst and dblFieldToolSecond hold the smoothing factors of expmovavgfactor and
    ' expmovavgfactordiff. Their validators are handed 0.15 and 0.075 as trailing values, and the
    ' factors reach the calculation and the label as Doubles.
    Dim dblFieldToolFirst As Double
    Dim dblFieldToolSecond As Double
    ' dblFieldToolEight and dblFieldToolNine are the two scale values stockchart passes on.
    ' ProverkakeyTool_StockChart converts each with CLng before charting, so any fractional value
    ' is rounded to a whole number there.
    Dim dblFieldToolEight As Double
    Dim dblFieldToolNine As Double
    ' dblFieldToolFourteen and dblFieldToolFiveteen are the two levels the alert cases read or
    ' set. Every printed result passes both to PrintOutput, whatever its key; the alert cases hand
    ' their validators the lower level first, for example 30 and 70.
    Dim dblFieldToolFourteen As Double
    Dim dblFieldToolFiveteen As Double
    ' intFieldToolThird counts arguments rather than storing one. Every comma-separated piece is
    ' counted, empty ones and those past the twentieth included; for example "a,b,,d" gives 4 and
    ' leaves FieldToolThird Nothing.
    Dim intFieldToolThird As Integer
    ' intFieldToolFifth is filled by the copydata validator and becomes the first argument of
    ' ProverkakeyTool_CopyData.
    Dim intFieldToolFifth As Integer
    ' intFieldToolSix holds the ProverkakeyFunAddMethod result of the current indicator, or 0 for
    ' billwilliamsprofitunity. The tool branch never sets it, but tool macros print nothing, so it
    ' is read only right after an indicator case has set it.
    Dim intFieldToolSix As Integer
    ' intFieldToolSeven holds the moving-average type read by the period-and-order validators. The
    ' calculation functions receive it as a plain Integer; only the label converts it to TA4Net's
    ' axltaMovingAverageType so ProverkaStringMovingAverageMethod can name it.
    Dim intFieldToolSeven As Integer
    ' The second integer of a two-number case goes to a different variable by case:
    ' intFieldToolNine for the Bollinger cases and chaikinadoscillator, intFieldToolEleven for
    ' envelope, intFieldToolTwelve for the stochastic cases, and intFieldToolThirteen for the
    ' difference, oscillator and volatilitychaikin cases.
    Dim intFieldToolNine As Integer
    ' intFieldToolTen is the main period in every case that reads an integer period, and in those
    ' cases it is also the first number handed to ProverkakeyFunAddMethod.
    Dim intFieldToolTen As Integer
    Dim intFieldToolEleven As Integer
    Dim intFieldToolTwelve As Integer
    Dim intFieldToolThirteen As Integer
    ' stringGroupMacros holds the items after splitting groupMacro on ";". Because of that split,
    ' neither a macro name nor its argument text can contain a semicolon.
    Dim stringGroupMacros() As String
    Dim result22 As String
    ' tempResult22 carries the return of ObrabotkaActiveWorkBookWorkSheet. Nothing lets the macro
    ' go on; any other text is treated as the reason for failure and ends up after the colon in
    ' the exception message.
    Dim tempResult22 As String
    ' ToolFunction has two roles: the header label PrintOutput writes above a result block, and
    ' the message of each parameter exception. A case that throws overwrites it with the error
    ' text before throwing.
    Dim ToolFunction As String
    ' StockChart holds only the failure message built after the Select; it is not the chart type,
    ' which lives in TickerHighLevel.
    Dim StockChart As String
    ' TickerHighLevel holds the chart type for stockchart. It is cleared at the start of that
    ' case, so one chart's type never carries into a later stockchart in the list.
    Dim TickerHighLevel As String
    ' SummaryField receives the field text for createsummary from ProverkaStringParameters and is
    ' then handed to ProverkakeyTool_CreateSummary.
    Dim SummaryField As String
    ' Proverka is the success flag for every macro that writes no result block: the sheet tools,
    ' the chart, the transpose and workbook macros.
    Dim Proverka As Boolean
    ' PosEqual is the 1-based InStr position of the first space in the trimmed item, or 0 when the
    ' item has none.
    Dim PosEqual As Integer
    ' tempResult2 is the two-dimensional block ConvertOutputData builds from Value; PrintOutput
    ' takes this block, not the one-dimensional series.
    Dim tempResult2 As Double(,)
    ' Value holds the one-dimensional series an indicator returns. Its being non-Nothing after the
    ' Select is what marks an indicator run as successful and triggers printing.
    Dim Value As Double()
    ' DataExportFormat and DataExportTicker are both filled by the exportdata validator.
    ' DataExportTicker is the one parsed into an export type, while DataExportFormat goes to the
    ' export unchanged as text.
    Dim DataExportFormat As String
    Dim DataExportTicker As String
    ' DataExportFileName is reset to the Documents folder path each time exportdata runs and is
    ' given to the validator as its last argument.
    Dim DataExportFileName As String
    ' DataExportType is the parsed export format; None means the text matched none of the names
    ' GetDataFormatExportData lists.
    Dim DataExportType As velranoEnums.typeDataFormatExportData
    ' ArrayParametersFieldToolFirst and ArrayParametersFieldToolSecond are two texts the copydata
    ' validator fills; ProverkakeyTool_CopyData receives them right after intFieldToolFifth.
    Dim ArrayParametersFieldToolFirst As String
    Dim ArrayParametersFieldToolSecond As String
    ' StartAddressOutputTemp is the address the copydata validator returns and the copy receives
    ' last. copydata does not pass the caller's StartAddressOutput anywhere, so that argument is
    ' not touched by it.
    Dim StartAddressOutputTemp As String
    ' OrderField, StochasticField and LiterField are filled by the transposedata validator.
    ' Macro_VectorTranspose takes them by position as psListFiles, psStocks and psQuotesDate, with
    ' Ticker in the psDirectory slot.
    Dim OrderField As String
    Dim StochasticField As String
    Dim LiterField As String
    ' The ten range strings are written ByRef by each ObrabotkaActiveWorkBookWorkSheet call and
    ' are not cleared between macros. Each macro that reads them runs that lookup earlier in the
    ' same pass, so it reads them only after its own lookup has run.
    Dim daterng As String
    Dim openrng As String
    Dim highrng As String
    Dim lowrng As String
    Dim closerng As String
    Dim volumerng As String
    Dim adjcloserng As String
    Dim openintrng As String
    ' emptyrng goes from the lookup to every indicator validator, always next to OutputAddress.
    Dim emptyrng As String
    Dim dividendrng As String
    ' OutputAddress is the address PrintOutput writes the block to. The indicator validators set
    ' it and it is not cleared between macros, so a validator that leaves it unchanged makes the
    ' result print at the previous macro's address.
    Dim OutputAddress As String
    ' ClearRangeAddress is filled by fReturnStrTitle from the first clearrng argument and is then
    ' the only address ProverkakeyTool_ClearRNG receives besides the sheet name.
    Dim ClearRangeAddress As String

    Try
      FieldToolFirst = Nothing
      FieldToolSecond = Nothing
      FieldToolThird = Nothing
      FieldToolFourth = Nothing
      FieldToolFifth = Nothing
      FieldToolSix = Nothing
      FieldToolSeven = Nothing
      FieldToolEight = Nothing
      FieldToolNine = Nothing
      FieldToolTen = Nothing
      FieldToolEleven = Nothing
      FieldToolTwelve = Nothing
      FieldToolThirteen = Nothing
      FieldToolFourteen = Nothing
      FieldToolFifteen = Nothing
      FieldToolSixteen = Nothing
      FieldToolSeventeen = Nothing
      FieldToolEighteen = Nothing
      FieldToolNineteen = Nothing
      FieldToolTwenty = Nothing
      ToolFunction = Nothing
      result22 = Nothing
      ' These two doubles are zeroed only here, once per call, not per macro. A macro that sets
      ' them, such as ccialert with -100 and 100, leaves them set for every later macro in the
      ' same list, and PrintOutput receives them each time.
      dblFieldToolFourteen = 0.0
      dblFieldToolFiveteen = 0.0
      intFieldToolSix = 0
      Proverka = False
      ' The period and moving-average integers are also reset only once per call. A case whose
      ' validator leaves one of them untouched calculates with the value an earlier macro in the
      ' list left behind.
      intFieldToolTen = 0
      intFieldToolThirteen = 0
      intFieldToolNine = 0
      intFieldToolEleven = 0
      intFieldToolTwelve = 0
      ' The two smoothing factors are reset only here, once per call. A second factor case in the
      ' same list hands its validator the values the first one left, just as the integer periods
      ' carry over.
      dblFieldToolFirst = 0.0
      dblFieldToolSecond = 0.0
      intFieldToolSeven = 0
      ' DataExportTicker and DataExportFormat are cleared once per call, so a second exportdata in
      ' the same list passes the first one's values into its validator.
      DataExportTicker = Nothing
      DataExportFormat = Nothing
      intFieldToolFifth = 0
      ArrayParametersFieldToolFirst = Nothing
      ArrayParametersFieldToolSecond = Nothing
      StartAddressOutputTemp = Nothing
      Value = Nothing
      daterng = Nothing
      openrng = Nothing
      highrng = Nothing
      lowrng = Nothing
      closerng = Nothing
      volumerng = Nothing
      adjcloserng = Nothing
      openintrng = Nothing
      emptyrng = Nothing
      dividendrng = Nothing
      OutputAddress = Nothing
      ClearRangeAddress = Nothing
      ' tempResult22 is cleared only here. A tool macro that runs no lookup still sees whatever
      ' the last lookup in the list returned, which matters when its failure message is built
      ' after the Select.
      tempResult22 = Nothing
      OrderField = Nothing
      StochasticField = Nothing
      LiterField = Nothing
      'Удаляем символы LineBREAK
      groupMacro = Replace(groupMacro, vbLf, String.Empty)
      'Разбираем макросы на подмакросы
      stringGroupMacros = Split(groupMacro, ";")
      ' Macros run strictly in list order. One step can depend on what an earlier step wrote to
      ' the sheet.
      For Each Macro In stringGroupMacros
        ' For example, "  rsi 14 " becomes "rsi 14". An item made only of spaces becomes empty and
        ' is skipped by the length check further down.
        LocalValue = Trim(Macro)
        ' The twenty argument slots are cleared for every macro. Arguments of one macro therefore
        ' never reach the next one, including a workbook macro that takes fewer of them.
        FieldToolFirst = Nothing
        FieldToolSecond = Nothing
        FieldToolThird = Nothing
        FieldToolFourth = Nothing
        FieldToolFifth = Nothing
        FieldToolSix = Nothing
        FieldToolSeven = Nothing
        FieldToolEight = Nothing
        FieldToolNine = Nothing
        FieldToolTen = Nothing
        FieldToolEleven = Nothing
        FieldToolTwelve = Nothing
        FieldToolThirteen = Nothing
        FieldToolFourteen = Nothing
        FieldToolFifteen = Nothing
        FieldToolSixteen = Nothing
        FieldToolSeventeen = Nothing
        FieldToolEighteen = Nothing
        FieldToolNineteen = Nothing
        FieldToolTwenty = Nothing
        ' Only this counter is reset with the slots. It later decides how many arguments Run
        ' receives, so it must start at 0 for each macro.
        intFieldToolThird = 0
        ' The macro name ends at the first space of the trimmed item, and the rest is argument
        ' text. A PosEqual of 0 (no space) leaves the whole item as the name with no arguments.
        Macro = LocalValue
        ' For "rsi 14,C1" InStr gives 4: the name becomes "rsi" and the argument text "14,C1". The
        ' item is already trimmed, so a space at position 1 cannot occur and the test below needs
        ' only to tell 0 from a real position.
        PosEqual = InStr(1, Macro, " ")
        If PosEqual > 1 Then
          ' Left takes the PosEqual - 1 characters before the space. Several spaces between name
          ' and arguments do no harm, because the argument text cut from Macro is trimmed as well.
          LocalValue = Left(Macro, PosEqual - 1).Trim
          LocalValue = Trim(LocalValue)
          ' The argument text is cut from Macro and trimmed afterwards.
          FieldToolOne = Mid(Macro, PosEqual + 1).Trim
          FieldToolOne = Replace(FieldToolOne, vbLf, String.Empty)
          FieldToolOne = Replace(FieldToolOne, vbCrLf, ";")
          FieldToolOne = Replace(FieldToolOne, Chr(147), String.Empty)
          FieldToolOne = Replace(FieldToolOne, Chr(148), String.Empty)
          ' Any semicolon left in the argument text is removed, so an argument can never contain
          ' one.
          FieldToolOne = Replace(FieldToolOne, ";", String.Empty)
          ' A trailing comma leaves an empty last piece that is still counted. For example "14,"
          ' gives a count of 2 with FieldToolSecond Nothing, so a workbook macro would be run with
          ' two arguments.
          FieldToolOne = Trim(FieldToolOne)
          ' Arguments are comma separated and fill slots 1 to 20 by position. For example,
          ' argument text a,,b gives a count of 3 with FieldToolSecond left as Nothing. From the
          ' 21st item on, the count still rises but the value is dropped.
          For Each item2 In Split(FieldToolOne, ",")
            ' The counter rises before the value is stored, so the first piece lands in slot 1 and
            ' the counter always equals the number of pieces seen so far.
            intFieldToolThird = intFieldToolThird + 1
            ' String.Trim removes all leading and trailing white space, including tabs, so " 14 "
            ' and "14" give the same argument.
            item2 = item2.Trim()
            ' An empty argument becomes Nothing rather than an empty string. Validators and
            ' workbook macros receive Nothing for it.
            If Len(item2) = 0 Then
              item2 = Nothing
            End If
            Select Case intFieldToolThird
              Case 1
                FieldToolFirst = item2
              Case 2
                FieldToolSecond = item2
              Case 3
                FieldToolThird = item2
              Case 4
                FieldToolFourth = item2
              Case 5
                FieldToolFifth = item2
              Case 6
                FieldToolSix = item2
              Case 7
                FieldToolSeven = item2
              Case 8
                FieldToolEight = item2
              Case 9
                FieldToolNine = item2
              Case 10
                FieldToolTen = item2
              Case 11
                FieldToolEleven = item2
              Case 12
                FieldToolTwelve = item2
              Case 13
                FieldToolThirteen = item2
              Case 14
                FieldToolFourteen = item2
              Case 15
                FieldToolFifteen = item2
              Case 16
                FieldToolSixteen = item2
              Case 17
                FieldToolSeventeen = item2
              Case 18
                FieldToolEighteen = item2
              Case 19
                FieldToolNineteen = item2
              Case 20
                FieldToolTwenty = item2
            End Select
          Next
        Else
          ' With no argument text the counter stays 0, so a workbook macro is run with its name
          ' only.
          LocalValue = Trim(LocalValue)
        End If
        ' Empty items, such as the one after a trailing or doubled ";", trim to nothing and are
        ' skipped here.
        If Len(LocalValue) > 0 Then
          ' Success is decided after the Select from these two values. A non-Nothing Value is
          ' written to the sheet. Without one, Proverka must be True or the macro fails, so both
          ' are cleared for each macro.
          Proverka = False
          Value = Nothing
          ' Names classed as Run are tools that act on the sheet themselves. Every other name goes
          ' through the column lookup and then the indicator list, and an unlisted name there is
          ' run as a workbook macro.
          If ProverkaIntegerKeyFunTA(LocalValue) = velranoEnums.EnumTypeFunctionsTA.Run Then
            ' The name is lower-cased before it is compared with the labels below.
            Select Case LocalValue.ToLower
              ' Each tool case except runmacro sets key and form before validating, so a parameter
              ' failure names this tool in its message rather than whatever form an earlier macro
              ' left.
              Case "clearrng"
                key = velranoEnums.EnumTypeFunctionsTA.Run
                form = velranoEnums.keyFunctions.keyTool_ClearRNG
                ' The validator fills ClearRangeAddress from the first argument. A False return
                ' stops the whole list before anything is cleared.
                If Not fReturnStrTitle(FieldToolFirst, SheetName, ClearRangeAddress) Then
                  ' Error texts follow the pattern tool name, colon, reason. Every parameter
                  ' failure below builds its message the same way.
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                  Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                Else
                  ' The tool's Boolean becomes the macro's result. Tools leave Value Nothing, so a
                  ' False here makes the check after the Select throw, with the invalid-parameters
                  ' text unless tempResult22 still holds text from an earlier lookup.
                  Proverka = ProverkakeyTool_ClearRNG(SheetName, ClearRangeAddress)
                End If
              Case "runmacro"
                ' Because Exit Try jumps past the success check, runmacro cannot fail. Any
                ' argument text given with it is parsed into the slots and then not used, and form
                ' is not set for it.
                key = velranoEnums.EnumTypeFunctionsTA.Run
                ' Exit Try leaves the For Each as well. Macros after this one in the list are not
                ' run, and the function returns at once.
                Exit Try
              Case "copydata"
                ' copydata reads up to four argument slots. Its validator also receives SheetName
                ' twice, plus 1, "r" and "o" as fixed values, and fills four outputs used by the
                ' copy.
                key = velranoEnums.EnumTypeFunctionsTA.Run
                form = velranoEnums.keyFunctions.keyTool_CopyData
                ' StartAddressOutputTemp, intFieldToolFifth and the two array parameter strings
                ' are filled here and handed to the copy. They are declared outside the loop and
                ' are not cleared between macros.
                If Not fReturnStringParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, StartAddressOutputTemp, intFieldToolFifth, ArrayParametersFieldToolFirst, ArrayParametersFieldToolSecond, SheetName, 1, "r", "o") Then
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                  Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                Else
                  ' The copy receives no slot text directly; it works only from the four values
                  ' the validator produced, and its Boolean becomes the macro result.
                  Proverka = ProverkakeyTool_CopyData(intFieldToolFifth, ArrayParametersFieldToolFirst, ArrayParametersFieldToolSecond, StartAddressOutputTemp)
                End If
              Case "tickerheader"
                key = velranoEnums.EnumTypeFunctionsTA.Run
                form = velranoEnums.keyFunctions.keyTool_TickerHeader
                ' Takes no arguments of its own. Ticker, start address and field list come from
                ' the RunMacro caller.
                Proverka = keyTool_HeaderTicker(SheetName, Ticker, StartAddressOutput, DataFields)
              ' createsummary reads only its first argument slot; everything else it needs comes
              ' from the RunMacro caller.
              Case "createsummary"
                key = velranoEnums.EnumTypeFunctionsTA.Run
                form = velranoEnums.keyFunctions.keyTool_CreateSummary
                ' Cleared first, so only this macro's validator call can set the summary field.
                SummaryField = Nothing
                ' The return value is not checked; the summary runs with whatever SummaryField
                ' holds after the call.
                ProverkaStringParameters(FieldToolFirst, SummaryField, "F")
                ' The summary receives SheetName, the caller's Ticker, StartAddressOutput and
                ' Order, plus the field text, and its Boolean is the macro result.
                Proverka = ProverkakeyTool_CreateSummary(SheetName, Ticker, StartAddressOutput, Order, SummaryField)
              Case "exportdata"
                key = velranoEnums.EnumTypeFunctionsTA.Run
                form = velranoEnums.keyFunctions.keyTool_ExportData
                ' The file name starts as the user's Documents folder path and goes to the
                ' validator with the other export fields.
                DataExportFileName = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                ' The validator reads the first two argument slots, fills DataExportTicker and
                ' DataExportFormat and receives "F" as a fixed value. A False return stops the
                ' list before the export type is parsed.
                If Not fReturnHLOCV(FieldToolFirst, FieldToolSecond, DataExportTicker, DataExportFormat, "F", DataExportFileName) Then
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                  Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                End If
                ' The export type is derived from DataExportTicker. A None result fails the macro
                ' before anything is exported.
                DataExportType = GetDataFormatExportData(DataExportTicker)
                ' For example, "comma separated values" gives CSV, but "csv" matches no case and
                ' gives None, so this check throws. The name must match the listed text exactly
                ' apart from case, spaces and parentheses included.
                If DataExportType = velranoEnums.typeDataFormatExportData.None Then
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                  Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                Else
                  ' Periodicity from the caller is read only by this tool, so it has no effect on
                  ' any other macro in the list.
                  Proverka = ProverkakeyTool_ExportData(SheetName, Ticker, StartAddressOutput, DataExportType, DataExportFormat, Periodicity)
                End If
              Case "transposedata"
                key = velranoEnums.EnumTypeFunctionsTA.Run
                form = velranoEnums.keyFunctions.keyTool_TransposeData
                ' The validator reads three argument slots and writes OrderField, StochasticField
                ' and LiterField, receiving "Near", "Far" and "TimePeriod" as fixed values. A
                ' False return stops the list before the sheet is scanned.
                If Not fReturnHLOCV(FieldToolFirst, FieldToolSecond, FieldToolThird, OrderField, StochasticField, LiterField, "Near", "Far", "TimePeriod") Then
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                  Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                Else
                  ' The sheet is scanned for its price columns before transposing. A non-Nothing
                  ' return becomes the exception message.
                  tempResult22 = cSheetExcelBulkQuotes.ObrabotkaActiveWorkBookWorkSheet(SheetName, StartAddressOutput, daterng, openrng, highrng, lowrng, closerng, volumerng, adjcloserng, openintrng, emptyrng, dividendrng)
                  ' On success Macro_VectorTranspose receives DataFields as its field list, so the
                  ' caller's ";"-separated field names choose which series are prepared, and
                  ' daterng supplies the dates. Its Boolean becomes the macro result.
                  If Not tempResult22 Is Nothing Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":"
                    If Not tempResult22 Is Nothing Then
                      ToolFunction = ToolFunction + tempResult22
                    Else
                      ToolFunction = ToolFunction + BulkQuotesXLManager.TextParametersAreNotValid
                    End If

                    ' The Catch at the end catches this and raises a new exception with the same
                    ' message, so the caller sees "<tool name>:" followed by the lookup's text.
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    ' Runs only when the lookup returned Nothing, with the range variables as they
                    ' stand after it.
                    Proverka = Macro_VectorTranspose(SheetName, Ticker, OrderField, StochasticField, LiterField, DataFields, daterng, closerng, highrng, lowrng, openrng, adjcloserng, volumerng, openintrng, Order)
                  End If
                End If
              Case "stockchart"
                key = velranoEnums.EnumTypeFunctionsTA.Run
                form = velranoEnums.keyFunctions.keyTool_StockChart
                TickerHighLevel = Nothing
                ' Both chart doubles are always 0 on this path; no argument feeds them.
                dblFieldToolEight = 0.0
                dblFieldToolNine = 0.0

                ' The column lookup must succeed before the chart type is even read.
                tempResult22 = cSheetExcelBulkQuotes.ObrabotkaActiveWorkBookWorkSheet(SheetName, StartAddressOutput, daterng, openrng, highrng, lowrng, closerng, volumerng, adjcloserng, openintrng, emptyrng, dividendrng)
                If Not tempResult22 Is Nothing Then
                  ToolFunction = ProverkaStringKeyTools(form) + ":"
                  If Not tempResult22 Is Nothing Then
                    ToolFunction = ToolFunction + tempResult22
                  Else
                    ToolFunction = ToolFunction + BulkQuotesXLManager.TextParametersAreNotValid
                  End If

                  Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                Else
                  ' The chart type comes from the first argument and is compared in upper case, so
                  ' ohlc and OHLC select the same chart.
                  ProverkaStringParameters(FieldToolFirst, TickerHighLevel, ProverkaStringDefaultChart())
                  ' Of the three texts ProverkaStringDefaultChart can return, only CANDLESTICK is
                  ' listed below; LINES and BARS reach Case Else. If TickerHighLevel is still
                  ' Nothing after the validator, ToUpper throws and the Catch rethrows that
                  ' error's message.
                  Select Case TickerHighLevel.ToUpper
                    Case "OHLC", "HLC", "CANDLESTICK"
                      ' These three types repeat the column lookup right before charting. ROC
                      ' charts with the ranges from the first lookup.
                      tempResult22 = cSheetExcelBulkQuotes.ObrabotkaActiveWorkBookWorkSheet(SheetName, StartAddressOutput, daterng, openrng, highrng, lowrng, closerng, volumerng, adjcloserng, openintrng, emptyrng, dividendrng)
                      ' Arguments match ProverkakeyTool_StockChart by position: SheetName names
                      ' the worksheet, DataFields lands in psTypeChart, TickerHighLevel in
                      ' psFilesList, the two scales in pdTopScale and pdBottomScale, and daterng
                      ' to dividendrng fill the nine text parameters from psYFields on.
                      Proverka = ProverkakeyTool_StockChart(SheetName, Ticker, StartAddressOutput, DataFields, TickerHighLevel, dblFieldToolEight, dblFieldToolNine, daterng, openrng, highrng, lowrng, closerng, volumerng, adjcloserng, openintrng, dividendrng)
                    Case "ROC"
                      ' ROC makes the same call but with the ranges left by the lookup at the
                      ' start of this case, without a second lookup.
                      Proverka = ProverkakeyTool_StockChart(SheetName, Ticker, StartAddressOutput, DataFields, TickerHighLevel, dblFieldToolEight, dblFieldToolNine, daterng, openrng, highrng, lowrng, closerng, volumerng, adjcloserng, openintrng, dividendrng)
                    Case Else
                      ' Any other chart type sets Proverka False. With no Value, the check after
                      ' the Select throws with the invalid-parameters text, since tempResult22 is
                      ' Nothing on this path.
                      Proverka = False
                  End Select
                End If
            End Select

          Else
            ' Every indicator, and every workbook macro, needs this column lookup to return
            ' Nothing first. A non-Nothing return skips the whole Select below and leaves Value
            ' Nothing and Proverka False. The check after the Select then throws with the returned
            ' text.
            tempResult22 = cSheetExcelBulkQuotes.ObrabotkaActiveWorkBookWorkSheet(SheetName, StartAddressOutput, daterng, openrng, highrng, lowrng, closerng, volumerng, adjcloserng, openintrng, emptyrng, dividendrng)
            ' The lookup runs for every name not classed as Run, workbook macros included, so a
            ' workbook macro cannot run when the lookup returns text.
            If tempResult22 Is Nothing Then
              ' keyNone remains when the name is not an indicator, which is the case for a
              ' workbook macro.
              form = velranoEnums.keyFunctions.keyNone
              ' The match is exact after lower-casing. A misspelt indicator name falls to Case
              ' Else and is run as a workbook macro instead of failing as an indicator.
              Select Case LocalValue.ToLower
                Case "acceleration"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAcceleration
                  ' The validator's return is not checked in the single-period cases. The
                  ' calculation uses whatever intFieldToolTen holds after the call.
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  ' ProverkakeyFunAddMethod gets the form, the period and 0 as the second number;
                  ' its result goes to PrintOutput through intFieldToolSix.
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Acceleration reads only the close column, with the period from the validator.
                  Value = ProverkakeyAcceleration(SheetName, closerng, intFieldToolTen, Order)
                  ' Header label for a period of 14: "<tool name>:14,". Every label that carries
                  ' parameters ends with a comma.
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "accumulationdistribution"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAccumulationDistribution
                  ' In the no-period cases the validator reads only FieldToolFirst and fills
                  ' OutputAddress; its return is not checked, so a rejected argument does not stop
                  ' the list there.
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  ' No period argument is read here, yet intFieldToolTen is still passed to
                  ' ProverkakeyFunAddMethod with whatever it holds from earlier.
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Accumulation/distribution reads four columns: high, low, close and volume,
                  ' with no period.
                  Value = ProverkakeyAccumulationDistribution(SheetName, highrng, lowrng, closerng, volumerng, Order)
                  ' A label without parameters is the tool name alone, with no colon.
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "advancedeclinelineindicator"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAdvanceDeclineLine
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Reads only the close column, with no period.
                  Value = ProverkakeyAdvancedeclineline(SheetName, closerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "aroondown"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAroonDown
                  ' The trailing value handed to fReturnParameter is 14 here and in most
                  ' single-period cases; chaikinmoneyflow and obvoscillator pass 21, dema and tema
                  ' 26, nicoski 30, obvwithaveragevolume 15, morrisdailypressureindicator 10 and
                  ' tool_prevclose 1.
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Aroon down reads only the low column. Aroon up reads only the high column, and
                  ' the oscillator reads both.
                  Value = ProverkakeyAroonDown(SheetName, lowrng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "aroonoscillator"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAroonOscillator
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' The oscillator reads the high and low columns with one shared period.
                  Value = ProverkakeyAroonOscillator(SheetName, highrng, lowrng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "aroonup"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAroonUp
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyAroonUp(SheetName, highrng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "averagechanges"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAverageChanges
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' averagechanges, averagenegativechanges and averagepositivechanges all read the
                  ' close column with one period.
                  Value = ProverkakeyAverageChanges(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "averagenegativechanges"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAverageNegativeChanges
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyAverageNegativeChanges(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "averageofvolumeroc"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAverageOfVolumeROC
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Reads only the volume column, with one period.
                  Value = ProverkakeyAverageOfVolumeROC(SheetName, volumerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "averagepositivechanges"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAveragePositiveChanges
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyAveragePositiveChanges(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "averagetruerange"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyAverageTrueRange
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Average true range reads high, low and close with one period.
                  Value = ProverkakeyAverageTrueRange(SheetName, highrng, lowrng, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "balanceofpower"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyBalanceOfPower
                  ' The third argument is the moving-average type, read into intFieldToolSeven.
                  fReturnPeriodAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolSeven)
                  ' A moving-average type of 0 is rejected before any calculation. The value is
                  ' cast to TA4Net's axltaMovingAverageType for both the calculation and the
                  ' label.
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  End If
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Balance of power reads all four of open, high, low and close; the calculation
                  ' takes the type after the period, as the label does.
                  Value = RUMBalanceOfPower(SheetName, openrng, highrng, lowrng, closerng, intFieldToolTen, intFieldToolSeven, Order)
                  ' This label puts the moving-average type before the period, as "<tool
                  ' name>:<type>,14,". The cci and bollingerband labels put the period first.
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + "," + intFieldToolTen.ToString + ","
                Case "billwilliamsprofitunity"
                  ' The key here is BillWilliamsProfitunity rather than Values, so PrintOutput is
                  ' told a different output kind.
                  key = velranoEnums.EnumTypeFunctionsTA.BillWilliamsProfitunity
                  form = velranoEnums.keyFunctions.keyBillWilliamsProfitunity
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  ' PrintOutput receives 0 here in place of a ProverkakeyFunAddMethod result.
                  intFieldToolSix = 0
                  ' Reads high, low and volume, with no period.
                  Value = RUMBillWilliamsProfitunity(SheetName, highrng, lowrng, volumerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "bollingerband"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyBollingerBand
                  ' Reads the period into intFieldToolTen, a second integer into intFieldToolNine
                  ' and the moving-average type into intFieldToolSeven. Only the type is checked
                  ' afterwards.
                  fReturnTwoPeriodsAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolNine, intFieldToolSeven, 14, 7)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  End If
                  ' Both integers go to ProverkakeyFunAddMethod here, whereas the single-period
                  ' cases pass 0 as the second number.
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolNine)
                  ' The calculation takes the type before the two integers, while the label lists
                  ' it last.
                  Value = RUMBollingerBand(SheetName, closerng, intFieldToolSeven, intFieldToolTen, intFieldToolNine, Order)
                  ' Label order is period, second integer, then moving-average type. For example,
                  ' 20 and 2 give "<tool name>:20,2,<type>,".
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + CStr(intFieldToolNine) + "," + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + ","
                Case "bollingerbandpercent"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.KeyBollingerBandPercent
                  ' Here the validator's return is checked, and False stops the list, unlike the
                  ' single-period cases that carry on regardless.
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolNine, 14, 7) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolNine)
                    ' The percent variant reads no moving-average type: only the two integers and
                    ' the close column.
                    Value = RUMBollingerBandPercent(SheetName, closerng, intFieldToolTen, intFieldToolNine, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + CStr(intFieldToolNine) + ","
                  End If
                Case "bollingerbandwidth"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyBollingerBandWidth
                  ' Same validator and trailing values 14 and 7 as bollingerbandpercent, and a
                  ' False return stops the list in the same way.
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolNine, 14, 7) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolNine)
                    Value = RUMBollingerBandWidth(SheetName, closerng, intFieldToolTen, intFieldToolNine, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + CStr(intFieldToolNine) + ","
                  End If
                Case "breadthadvancedecline"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyBreadthAdvanceDecline
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Breadth advance/decline reads the open and high columns with one period.
                  Value = RUMBreadthAdvanceDecline(SheetName, openrng, highrng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "cci"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyCCI
                  ' CCI reads the period and the moving-average type. The type is checked for 0
                  ' before use.
                  fReturnPeriodAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolSeven)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  End If
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' CCI reads high, low and close with the period and the type.
                  Value = RUMCCI(SheetName, highrng, lowrng, closerng, intFieldToolTen, intFieldToolSeven, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + ","
                ' ccialert calculates the same values as cci. The Alert key and the fixed bounds
                ' are what differ in the output.
                Case "ccialert"
                  key = velranoEnums.EnumTypeFunctionsTA.Alert
                  form = velranoEnums.keyFunctions.keyCCIAlert
                  fReturnPeriodAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolSeven)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  End If
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMCCI(SheetName, highrng, lowrng, closerng, intFieldToolTen, intFieldToolSeven, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + ","
                  ' The bounds are set after the calculation and are not cleared later. Following
                  ' macros in the list still pass -100 and 100 to PrintOutput unless they set
                  ' their own.
                  dblFieldToolFourteen = -100
                  dblFieldToolFiveteen = 100
                Case "chaikinadoscillator"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyChaikinADOscillator
                  ' Two periods go into intFieldToolTen and intFieldToolNine, and a False return
                  ' stops the list.
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolNine, 12, 26) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolNine)
                    ' The oscillator reads high, low, close and volume with both periods.
                    Value = RUMChaikinADOscillator(SheetName, highrng, lowrng, closerng, volumerng, intFieldToolTen, intFieldToolNine, Order)
                    ' For periods 12 and 26 the label is "<tool name>:12,26,".
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolNine.ToString + ","
                  End If
                Case "chaikinmoneyflow"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyChaikinMoneyFlow
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 21)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Chaikin money flow reads the same four columns as the oscillator but with a
                  ' single period.
                  Value = RUMChaikinMoneyFlow(SheetName, highrng, lowrng, closerng, volumerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "change"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyChange
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMChange(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "correlationcoefficient"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyCorrelationCoefficient
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Correlation and covariance both pair the open column with the close column
                  ' over one period.
                  Value = RUMCorrelationCoefficient(SheetName, openrng, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "covariance"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyCovariance
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMCovariance(SheetName, openrng, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "cumulativesum"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyCumulativeSum
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Reads only the close column, with no period.
                  Value = RUMCumulativeSum(SheetName, closerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "dema"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyDEMA
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 26)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMDEMA(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "easeofmovement"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyEaseOfMovement
                  ' The third argument is the moving-average type. As with balanceofpower, the
                  ' label lists it before the period.
                  fReturnPeriodAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolSeven)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  End If
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Ease of movement reads high, low and volume with the period and the type.
                  Value = RUMEaseOfMovement(SheetName, highrng, lowrng, volumerng, intFieldToolTen, intFieldToolSeven, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + "," + intFieldToolTen.ToString + ","
                Case "envelope"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyEnvelope
                  ' The second integer goes into intFieldToolEleven here, next to the period and
                  ' the moving-average type.
                  fReturnTwoPeriodsAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolEleven, intFieldToolSeven, 14, 20)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolEleven)
                    ' As with RUMBollingerBand, the calculation takes the type before the two
                    ' integers.
                    Value = RUMEnvelope(SheetName, closerng, intFieldToolSeven, intFieldToolTen, intFieldToolEleven, Order)
                    ' Label order is period, second integer, moving-average type.
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolEleven.ToString + "," + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + ","
                  End If
                Case "expmovavg"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyExpMovAvg
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMExpMovAvg(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "expmovavgdiff"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyExpMovAvgDiff
                  ' The slow period lives in intFieldToolThirteen in this and the other two-period
                  ' difference cases.
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolThirteen, 12, 26) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolThirteen)
                    ' The calculation receives high, low, close and volume together with both
                    ' periods.
                    Value = RUMExpMovAvgDiff(SheetName, highrng, lowrng, closerng, volumerng, intFieldToolTen, intFieldToolThirteen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolThirteen.ToString + ","
                  End If
                Case "expmovavgfactor"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyExpMovAvgFactor
                  ' The smoothing factor is a Double in dblFieldToolFirst. No integer period is
                  ' read, and ProverkakeyFunAddMethod receives 0, 0.
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, dblFieldToolFirst, 0.15)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' Only the close column and the factor are used.
                  Value = RUMExpMovAvgFactor(SheetName, closerng, dblFieldToolFirst, Order)
                  ' Double.ToString follows the current culture. Where the decimal separator is a
                  ' comma, 0.15 prints as 0,15, right next to the commas that separate label
                  ' parameters.
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + dblFieldToolFirst.ToString + ","
                Case "expmovavgfactordiff"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyExpMovAvgFactorDiff
                  ' Two smoothing factors are read into dblFieldToolFirst and dblFieldToolSecond,
                  ' and a False return stops the list.
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, dblFieldToolFirst, dblFieldToolSecond, 0.15, 0.075) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    ' Both factor cases pass 0, 0 to ProverkakeyFunAddMethod, since neither reads
                    ' an integer period.
                    intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                    Value = RUMExpMovAvgFactorDiff(SheetName, closerng, dblFieldToolFirst, dblFieldToolSecond, Order)
                    ' With a period as decimal separator, factors 0.15 and 0.075 give the label
                    ' "<tool name>:0.15,0.075,".
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + dblFieldToolFirst.ToString + "," + dblFieldToolSecond.ToString + ","
                  End If
                Case "fosbackunchangedissues"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyFosbackUnchangedIssues
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  ' From here on, every no-period case passes 0, 0 to ProverkakeyFunAddMethod, so
                  ' no leftover period from an earlier macro reaches it, unlike
                  ' accumulationdistribution and cumulativesum.
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' Reads the open, high and low columns, with no period.
                  Value = RUMFosbackUnchangedIssues(SheetName, openrng, highrng, lowrng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "highvalue"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyHighValue
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' highvalue reads only the high column and lowvalue only the low column, each
                  ' with one period.
                  Value = RUMHighValue(SheetName, highrng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "hughesbreadthindex"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyHughesBreadthIndex
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' Reads the same three columns as fosbackunchangedissues: open, high and low.
                  Value = RUMHughesBreadthIndex(SheetName, openrng, highrng, lowrng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "linearweightedmovavg"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyLinearWeightedMovAvg
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' The plain case calls RUMLineWeightedMovAvg and the diff case
                  ' RUMLineWeightedMovAvgDiff, both on the close column.
                  Value = RUMLineWeightedMovAvg(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "linearweightedmovavgdiff"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyLinearWeightedMovAvgDiff
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolThirteen, 12, 26) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolThirteen)
                    ' Reads only the close column, with both periods.
                    Value = RUMLineWeightedMovAvgDiff(SheetName, closerng, intFieldToolTen, intFieldToolThirteen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolThirteen.ToString + ","
                  End If
                Case "lowvalue"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyLowValue
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMLowValue(SheetName, lowrng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "macd"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMACD
                  ' For periods 12 and 26 the MACD label is "<tool name>:12,26,".
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolThirteen, 12, 26) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolThirteen)
                    ' MACD reads only the close column, with the two periods from the validator.
                    Value = RUMMACD(SheetName, closerng, intFieldToolTen, intFieldToolThirteen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolThirteen.ToString + ","
                  End If
                Case "marketfacilitationindex"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMarketFacilitationIndex
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' Reads high, low and volume, with no period.
                  Value = RUMMarketFacilitationIndex(SheetName, highrng, lowrng, volumerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "mcclellanoscillator"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMcClellanOscillator
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' Both McClellan cases read only the close column, with no period.
                  Value = RUMMcClellanOscillator(SheetName, closerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "mcclellansumindex"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMcClellanSumIndex
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  Value = RUMMcClellanSumIndex(SheetName, closerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "mean"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMean
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMMean(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "medianprice"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMedianPrice
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' Median price reads high and low only.
                  Value = RUMMedianPrice(SheetName, highrng, lowrng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "momentum"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMomentum
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMMomentum(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "morrisdailypressureindicator"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMorrisDailyPressure
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 10)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Reads all four price columns, with the validator handed 10 as its trailing
                  ' value.
                  Value = RUMMorrisDailyPressure(SheetName, openrng, highrng, lowrng, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "movavg"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMovAvg
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMMovAvg(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "movavgdiff"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyMovAvgDiff
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolThirteen, 12, 26) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolThirteen)
                    Value = RUMMovAvgDiff(SheetName, closerng, intFieldToolTen, intFieldToolThirteen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolThirteen.ToString + ","
                  End If
                Case "negativechanges"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyNegativeChanges
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' negativechanges, negativechangessum and the positive counterparts below all
                  ' read the close column with one period.
                  Value = RUMNegativeChanges(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "negativechangessum"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyNegativeChangesSum
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = RUMNegativeChangesSum(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "nicoski"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyNicoski
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 30)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Reads open and high with one period.
                  Value = RUMNicoski(SheetName, openrng, highrng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "obvoscillator"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyOBVOscillator
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 21)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Reads close and volume with one period.
                  Value = RUMOBVOscillator(SheetName, closerng, volumerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "obvwithaveragevolume"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyOBVwithAverageVolume
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 15)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Reads close and volume like obvoscillator, with 15 handed to the validator
                  ' instead of 21.
                  Value = RUMOBVwithAverageVolume(SheetName, closerng, volumerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "onbalancevolume"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyOnBalanceVolume
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' On-balance volume reads close and volume, with no period.
                  Value = ProverkakeyOnBalanceVolume(SheetName, closerng, volumerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "percentchange"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyPercentChange
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyPercentChange(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "performance"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyPerformance
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' Performance reads only the close column, with no period.
                  Value = ProverkakeyPerformance(SheetName, closerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "positivechanges"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyPositiveChanges
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyPositiveChanges(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "positivechangessum"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyPositiveChangesSum
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyPositiveChangesSum(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "positivenegativechangesdiff"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyPositiveNegativeChangesDiff
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyPositiveNegativeChangesDiff(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "priceoscillatorpercentdiff"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyPriceOscillatorPercentDiff
                  ' Period, second period and moving-average type fill intFieldToolTen,
                  ' intFieldToolThirteen and intFieldToolSeven. The type alone is checked for 0.
                  fReturnTwoPeriodsAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolThirteen, intFieldToolSeven, 10, 20)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolThirteen)
                    ' The calculation takes the type first, then both periods; the label lists the
                    ' periods first.
                    Value = ProverkakeyPriceOscillatorPercentDiff(SheetName, closerng, intFieldToolSeven, intFieldToolTen, intFieldToolThirteen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolThirteen.ToString + "," + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + ","
                  End If
                Case "priceoscillatorpointsdiff"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyPriceOscillatorPointsDiff
                  fReturnTwoPeriodsAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolThirteen, intFieldToolSeven, 10, 20)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolThirteen)
                    Value = ProverkakeyPriceOscillatorPointsDiff(SheetName, closerng, intFieldToolSeven, intFieldToolTen, intFieldToolThirteen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolThirteen.ToString + "," + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + ","
                  End If
                Case "qstickindicator"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyQstickIndicator
                  ' Period and moving-average type. The label lists the type first, as
                  ' balanceofpower does.
                  fReturnPeriodAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolSeven)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  End If
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Qstick reads the open and close columns with the period and the type.
                  Value = ProverkakeyQstickIndicator(SheetName, openrng, closerng, intFieldToolTen, intFieldToolSeven, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + "," + intFieldToolTen.ToString + ","
                Case "rsi"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyRSI
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyRSI(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "rsialert"
                  key = velranoEnums.EnumTypeFunctionsTA.Alert
                  form = velranoEnums.keyFunctions.keyRSIAlert
                  ' Reads a period plus two doubles into dblFieldToolFourteen and
                  ' dblFieldToolFiveteen. Those two reach PrintOutput and stay set for later
                  ' macros in the list.
                  If Not fReturnPeriodAndTwoValues(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, emptyrng, OutputAddress, intFieldToolTen, dblFieldToolFourteen, dblFieldToolFiveteen, 14, 30.0, 70.0) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                    ' Same RSI calculation as rsi; the Alert key and the two doubles change only
                    ' the output.
                    Value = ProverkakeyRSI(SheetName, closerng, intFieldToolTen, Order)
                    ' For a period of 14 and values 30 and 70 the label is "<tool
                    ' name>:14,30,70,".
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + dblFieldToolFourteen.ToString + "," + dblFieldToolFiveteen.ToString + ","
                  End If
                Case "standarddeviation"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyStandardDeviation
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyStandardDeviation(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "stochasticoscillator"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyStochasticOscillator
                  ' Two periods go into intFieldToolTen and intFieldToolTwelve.
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolTwelve, 12, 26) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolTwelve)
                    ' Reads high, low and close; the validator is handed 12 and 26, the same pair
                    ' as MACD.
                    Value = ProverkakeyStochasticOscillator(SheetName, highrng, lowrng, closerng, intFieldToolTen, intFieldToolTwelve, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolTwelve.ToString + ","
                  End If
                Case "stochasticoscillatoralert"
                  key = velranoEnums.EnumTypeFunctionsTA.Alert
                  form = velranoEnums.keyFunctions.keyStochasticOscillatorAlert
                  ' Uses five argument slots: two periods and two doubles, which reach PrintOutput
                  ' as with the other alert cases.
                  If Not fReturnTwoPeriodsAndTwoValues(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolTwelve, dblFieldToolFourteen, dblFieldToolFiveteen, 12, 26, 20.0, 80.0) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolTwelve)
                    ' Same calculation as stochasticoscillator; the two levels are handed 20.0 and
                    ' 80.0 as trailing values and go to PrintOutput.
                    Value = ProverkakeyStochasticOscillator(SheetName, highrng, lowrng, closerng, intFieldToolTen, intFieldToolTwelve, Order)
                    ' Label order is both periods, then the two doubles.
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolTwelve.ToString + "," + dblFieldToolFourteen.ToString + "," + dblFieldToolFiveteen.ToString + ","
                  End If
                Case "sumlag"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keySumLag
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Sum lag reads the close column with one period.
                  Value = ProverkakeySumLag(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "tema"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.KeyTEMA
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 26)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' TEMA is computed by ProverkakeyFunTEMA on the close column, with 26 handed to
                  ' the validator as for dema.
                  Value = ProverkakeyFunTEMA(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "truerange"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyTrueRange
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' True range receives high, low, close and volume, with no period.
                  Value = ProverkakeyTrueRange(SheetName, highrng, lowrng, closerng, volumerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "typicalprice"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyTypicalPrice
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' Typical price reads high, low and close.
                  Value = ProverkakeyTypicalPrice(SheetName, highrng, lowrng, closerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "variance"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyVariance
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyVariance(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "volatility"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyVolatility
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyVolatility(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "volatilitychaikin"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyVolatilityChaikin
                  ' The validator is handed 10 and 12, and the calculation uses only the high and
                  ' low columns.
                  If Not fReturnTwoParameters(FieldToolFirst, FieldToolSecond, FieldToolThird, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolThirteen, 10, 12) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolThirteen)
                    Value = ProverkaKeyVolatilityChaikin(SheetName, highrng, lowrng, intFieldToolTen, intFieldToolThirteen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolThirteen.ToString + ","
                  End If
                Case "volumeoscillatorpercentdiff"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyVolumeOscillatorPercentDiff
                  ' The same three-value layout as the price oscillators, applied to the volume
                  ' column.
                  fReturnTwoPeriodsAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolThirteen, intFieldToolSeven, 10, 20)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolThirteen)
                    ' Same argument order as the price oscillators, type then both periods,
                    ' applied to the volume column.
                    Value = ProverkakeyVolumeOscillatorPercentDiff(SheetName, volumerng, intFieldToolSeven, intFieldToolTen, intFieldToolThirteen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolThirteen.ToString + "," + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + ","
                  End If
                Case "volumeoscillatorpointsdiff"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyVolumeOscillatorPointsDiff
                  fReturnTwoPeriodsAndOrder(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, emptyrng, OutputAddress, intFieldToolTen, intFieldToolThirteen, intFieldToolSeven, 10, 20)
                  If intFieldToolSeven = 0 Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, intFieldToolThirteen)
                    Value = ProverkakeyFunVolumeOscillatorPointsDiff(SheetName, volumerng, intFieldToolSeven, intFieldToolTen, intFieldToolThirteen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + intFieldToolThirteen.ToString + "," + ProverkaStringMovingAverageMethod(CType(intFieldToolSeven, TA4Net.CTAFunctions.axltaMovingAverageType)) + ","
                  End If
                Case "weightedclose"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyWeightedClose
                  fReturnHLOCV(FieldToolFirst, SheetName, emptyrng, OutputAddress)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, 0, 0)
                  ' Weighted close reads high, low and close, the same columns as typicalprice.
                  Value = ProverkakeyWeightedClose(SheetName, highrng, lowrng, closerng, Order)
                  ToolFunction = ProverkaStringKeyTools(form)
                Case "wilderrsi"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyWilderRSI
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  Value = ProverkakeyWilderRSI(SheetName, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "wilderrsialert"
                  key = velranoEnums.EnumTypeFunctionsTA.Alert
                  form = velranoEnums.keyFunctions.keyWilderRSIAlert
                  If Not fReturnPeriodAndTwoValues(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, emptyrng, OutputAddress, intFieldToolTen, dblFieldToolFourteen, dblFieldToolFiveteen, 14, 30.0, 70.0) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                    ' Same calculation as wilderrsi; only the key and the two doubles differ.
                    Value = ProverkakeyWilderRSI(SheetName, closerng, intFieldToolTen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + dblFieldToolFourteen.ToString + "," + dblFieldToolFiveteen.ToString + ","
                  End If
                Case "williamsr"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyWilliamsR
                  fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 14)
                  intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                  ' Williams %R reads high, low and close with one period.
                  Value = ProverkakeyWilliamsR(SheetName, highrng, lowrng, closerng, intFieldToolTen, Order)
                  ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                Case "williamsralert"
                  key = velranoEnums.EnumTypeFunctionsTA.Alert
                  form = velranoEnums.keyFunctions.keyWilliamsRAlert
                  ' Williams %R runs from -100 to 0, so the values passed alongside it are
                  ' negative.
                  If Not fReturnPeriodAndTwoValues(FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, SheetName, emptyrng, OutputAddress, intFieldToolTen, dblFieldToolFourteen, dblFieldToolFiveteen, 14, -80.0, -20.0) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                    Value = ProverkakeyWilliamsR(SheetName, highrng, lowrng, closerng, intFieldToolTen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + "," + dblFieldToolFourteen.ToString + "," + dblFieldToolFiveteen.ToString + ","
                  End If
                Case "tool_prevclose"
                  key = velranoEnums.EnumTypeFunctionsTA.Values
                  form = velranoEnums.keyFunctions.keyTool_PrevClose
                  ' The return is checked here, and False stops the list.
                  If Not fReturnParameter(FieldToolFirst, FieldToolSecond, SheetName, emptyrng, OutputAddress, intFieldToolTen, 1) Then
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + BulkQuotesXLManager.TextParametersAreNotValid
                    Throw New BulkQuotesXLFunParametersNotValidException(ToolFunction)
                  Else
                    intFieldToolSix = ProverkakeyFunAddMethod(form, intFieldToolTen, 0)
                    ' LagSeries prepares the close column with Order and shifts it by the period;
                    ' a period of 2 turns 5, 6, 7, 8 into 0, 0, 5, 6. If preparation fails or the
                    ' shift throws, it returns Nothing and the check after the Select throws with
                    ' the invalid-parameters text.
                    Value = LagSeries(SheetName, closerng, intFieldToolTen, Order)
                    ToolFunction = ProverkaStringKeyTools(form) + ":" + intFieldToolTen.ToString + ","
                  End If
                ' Any name not listed is run with Application.Run as a macro of the open
                ' workbooks. It gets exactly as many arguments as were counted for this macro.
                ' Proverka is set first, so a macro that returns normally counts as success.
                Case Else
                  Proverka = True
                  Select Case intFieldToolThird
                    Case 0
                      ' No argument text: the macro runs with its name only.
                      MyExcelProperties.MyExcel.Run(LocalValue)
                    Case 1
                      ' Arguments go to Run as strings or Nothing, never as numbers, so a workbook
                      ' macro receives "14" rather than 14 for a numeric argument.
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst)
                    Case 2
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond)
                    Case 3
                      ' Arguments go to Run as strings, or as Nothing for empty ones. For example,
                      ' argument text a,,b runs Run(name, "a", Nothing, "b").
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird)
                    Case 4
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth)
                    Case 5
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth)
                    Case 6
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix)
                    Case 7
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven)
                    Case 8
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight)
                    Case 9
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine)
                    Case 10
                      ' The cases differ only in how many slots follow the name. Adding a slot
                      ' means a new declaration, a clearing line, a branch in the slot Select and
                      ' a case here.
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen)
                    Case 11
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven)
                    Case 12
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven, FieldToolTwelve)
                    Case 13
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven, FieldToolTwelve, FieldToolThirteen)
                    Case 14
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven, FieldToolTwelve, FieldToolThirteen, FieldToolFourteen)
                    Case 15
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven, FieldToolTwelve, FieldToolThirteen, FieldToolFourteen, FieldToolFifteen)
                    Case 16
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven, FieldToolTwelve, FieldToolThirteen, FieldToolFourteen, FieldToolFifteen, FieldToolSixteen)
                    Case 17
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven, FieldToolTwelve, FieldToolThirteen, FieldToolFourteen, FieldToolFifteen, FieldToolSixteen, FieldToolSeventeen)
                    Case 18
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven, FieldToolTwelve, FieldToolThirteen, FieldToolFourteen, FieldToolFifteen, FieldToolSixteen, FieldToolSeventeen, FieldToolEighteen)
                    Case 19
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven, FieldToolTwelve, FieldToolThirteen, FieldToolFourteen, FieldToolFifteen, FieldToolSixteen, FieldToolSeventeen, FieldToolEighteen, FieldToolNineteen)
                    Case 20
                      MyExcelProperties.MyExcel.Run(LocalValue, FieldToolFirst, FieldToolSecond, FieldToolThird, FieldToolFourth, FieldToolFifth, FieldToolSix, FieldToolSeven, FieldToolEight, FieldToolNine, FieldToolTen, FieldToolEleven, FieldToolTwelve, FieldToolThirteen, FieldToolFourteen, FieldToolFifteen, FieldToolSixteen, FieldToolSeventeen, FieldToolEighteen, FieldToolNineteen, FieldToolTwenty)
                    Case Else
                      ' With more than 20 arguments nothing runs, and Proverka False makes the
                      ' check after the Select throw.
                      Proverka = False
                  End Select
              End Select
            End If
          End If

          ' A calculated series is written to the sheet. Otherwise the macro must have reported
          ' success through Proverka.
          If Not Value Is Nothing Then
            ' The one-dimensional Value is turned into the two-dimensional block PrintOutput
            ' expects, with Order passed along.
            tempResult2 = cSheetExcelBulkQuotes.ConvertOutputData(Value, Order)
            ' The block goes to OutputAddress as filled by this macro's validator, headed by
            ' ToolFunction. Table style, back colour and the number-format flag come from
            ' My.Settings. The two doubles are the values the alert cases set, and intFieldToolSix
            ' is the ProverkakeyFunAddMethod result.
            cSheetExcelBulkQuotes.PrintOutput(tempResult2, SheetName, OutputAddress, ToolFunction & IIf(Not result22 Is Nothing, "<<" + result22, Nothing), My.Settings.TableStyleIndex, My.Settings.BackColor.ToArgb(), My.Settings.CheckBoxNumberFormating, key, dblFieldToolFourteen, dblFieldToolFiveteen, intFieldToolSix, Order)
          ElseIf Not Proverka Then
            ' The message names the tool through form. When the column lookup failed, tempResult22
            ' holds its text; otherwise the generic invalid-parameters text is used.
            StockChart = ProverkaStringKeyTools(form) + ":"
            ' tempResult22 is not cleared per macro. In the indicator branch it is Nothing here
            ' unless the lookup returned text; in the tool branch it holds whatever the last
            ' lookup of the list returned.
            If Not tempResult22 Is Nothing Then
              StockChart = StockChart + tempResult22
            Else
              StockChart = StockChart + BulkQuotesXLManager.TextParametersAreNotValid
            End If
            ' Thrown inside the Try, so the Catch below wraps it again with the same message.
            Throw New BulkQuotesXLFunParametersNotValidException(StockChart)

          End If
        End If
      Next
    Catch ex As Exception
      ' Every failure inside the loop ends up here and is rethrown as
      ' BulkQuotesXLFunParametersNotValidException with only the message. That covers the
      ' parameter exceptions thrown above and errors raised by a workbook macro through Run. The
      ' original exception type and stack trace are not passed on.
      Throw New BulkQuotesXLFunParametersNotValidException(ex.Message)
    End Try
    ' This is the only Return. Every run that does not throw, runmacro included, returns Nothing,
    ' so failures reach the caller only as exceptions.
    Return Nothing
  End Function

End Class
