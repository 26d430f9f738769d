' Builds a stock-price chart as an embedded chart on a worksheet, and optionally a volume column
' chart beside it, using the row and column layout that default_spreadsheet returns. StockChart
' first checks that the address arguments its chart type needs are present. It then deletes any
' earlier chart with the same title, creates the new chart in the shared sheet_return_chartsheet
' field and binds the series through R1C1 range formulas. After that it styles the chart, pads the
' value axis, places the chart and adds a trendline when the settings allow, and it builds the
' volume chart only after the main chart is done. An exception deletes both charts by title and
' returns False, and True is returned only when the function runs to its end.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class cSheetExcelBulkQuotes

    ' The chart StockChart builds: AddEmbeddedChart sets it to the new embedded chart and every
    ' main-chart step reads it.
    Private Shared sheet_return_chartsheet As Excel.Chart

    ''' <summary>
    ''' Returns True when the chart, and the volume chart if one is needed, were built. myChartType
    ''' is matched case-insensitively against CANDLESTICK, OHLC, LINE/CP, HIGH, LOW, HILO, CLOSE/C
    ''' and VOLUME/DVD. The address arguments are passed ByRef to default_spreadsheet and then
    ''' tested for Nothing. DopLeft and DopTop shift the chart in points.
    ''' </summary>
    Public Shared Function StockChart(ByVal MyTicker As String, ByVal myDataBeginning As String, ByVal myDataFields As Integer, ByVal myChartType As String, _
        ByVal DopLeft As Long, ByVal DopTop As Long, Optional ByRef myWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing, _
        Optional ByRef AddressDate As String = Nothing, _
        Optional ByRef AddressOpen As String = Nothing, _
        Optional ByRef AddressHigh As String = Nothing, _
        Optional ByRef AddressLow As String = Nothing, _
        Optional ByRef AddressClose As String = Nothing, _
        Optional ByRef AddressVolume As String = Nothing, _
        Optional ByRef AddressAdjClose As String = Nothing, _
        Optional ByRef AddressOpenInt As String = Nothing, _
        Optional ByRef AddressDividend As String = Nothing) As Boolean

        Dim f As Integer
        ' Rightmost worksheet column that any bound series reads. It starts at 0 and rises only
        ' through the DataColumn comparisons, and it picks the cell that is copied after each
        ' chart is drawn.
        Dim lastColumn As Integer
        ' Failure flag set only by the Catch. The cleanup Try reads it after the main block.
        Dim Err As Boolean = False
        Dim mySheet As String = Nothing
        Dim myTickerGrid As String = Nothing
        Dim bReturn As Boolean = False
        Dim myChart As Microsoft.Office.Interop.Excel.Chart
        Dim AddressDataBeginning As String
        Dim ExcelVersion As Decimal
        Dim SeriesCountOffset As Integer
        Dim MouseWheelZoom As Boolean
        Dim trendForward As Integer
        Dim widthChart As Double
        Dim DisplayUnitValue As Integer
        Dim myChartObjectName As String
        Dim myWorksheetParent As Integer
        Dim ColorGradientArray() As Double
        Dim DataColumn As Integer
        Dim ValueCount As Integer
        Dim MyValueArray As Object
        Dim FirstDataLine As Integer
        Dim GapWidth As Integer
        Dim MaxValue As Double
        Dim MaxSeriesIndex As Integer
        Dim VolumeMaxValue As Double
        Dim MinValue As Double
        Dim MinSeriesIndex As Integer
        Dim SeriesName As String
        Dim FirstR As Integer
        Dim MyThemeColor1 As Microsoft.Office.Core.MsoThemeColorIndex
        Dim MyThemeColor2 As Microsoft.Office.Core.MsoThemeColorIndex
        Dim myChartName As String
        Dim trendType As Integer
        Dim trendOrder As Integer
        Dim trendPeriod As Integer
        Dim ShowVolume As Boolean
        Dim TitleFontSize As Integer
        Dim heightChart As Double
        Dim DataBeginColumn As Integer
        Dim VolumeWidth As Double
        Dim CellTop As Double
        Dim VolumeTop As Double
        Dim ChartLeft As Double
        Dim VolumeLeft As Double
        Dim RowHeight As Double
        Dim VolumeHeight As Double
        Dim Offset As Integer
        Dim MyExcel As Microsoft.Office.Interop.Excel.Application

        Try

            ' Cleared at the start of every call so that the shared field refers only to the chart
            ' that this call creates.
            sheet_return_chartsheet = Nothing
            myChart = Nothing
            ColorGradientArray = Nothing
            DisplayUnitValue = 0
            myChartName = Nothing
            ' Title of the volume chart. The cleanup path also uses it to find and delete that
            ' chart.
            myTickerGrid = MyTicker & ".GRID"
            SeriesCountOffset = 0
            MyThemeColor2 = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorAccent1
            MyThemeColor1 = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorBackground1
            AddressDataBeginning = "A1"
            trendType = -1
            trendOrder = -1
            trendPeriod = 14
            trendForward = -1
            MouseWheelZoom = True
            ShowVolume = My.Settings.ShowVolume
            heightChart = chart_height(My.Settings.ChartSize)
            widthChart = chart_width(My.Settings.ChartSize)
            TitleFontSize = GetTitleFontSize(My.Settings.ChartSize)

            ' The trend values that leave this call are the ones the trendline decision and
            ' AddTrendline use near the end.
            Call LoadTrendlineSettings(trendType, trendOrder, trendPeriod, trendForward)

            ' Only styles 0 and 1 fill ColorGradientArray. Entry 0 is the brightness of the chart
            ' area and entry 1 is the brightness of the plot area, for both the main chart and the
            ' volume chart. Style 0 pairs a darkened Text2 fill with the white text that is set
            ' later.
            Select Case My.Settings.ChartStyle
                Case 0
                    ColorGradientArray = New Double() {-0.5, 0.8000000119}
                    MyThemeColor2 = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorText2
                Case 1
                    ColorGradientArray = New Double() {0.400000006, 0.8000000119}
                    MyThemeColor2 = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorAccent1
            End Select

            ValueCount = 0
            ' The version string is turned into a number, and each series-building branch compares
            ' it with 12.
            ExcelVersion = AxdlLibrary.Utils.ToNumber(MyExcelProperties.MyExcel.Application.Version)
            ' Upper-casing makes the type match case-insensitive. The parameter is ByVal, so the
            ' caller's string is not changed.
            myChartType = UCase(myChartType)

            ' Entry 0 of the result is read as a sheet or title string. Every other entry used
            ' below is read as a triple: (0) first row, (1) last row and (2) column number, with
            ' entry 1 giving the date axis. Entry 6 may be Nothing.
            MyValueArray = default_spreadsheet(MyTicker & ".GRID:" & myChartType & ".TITLE", _
                    myDataBeginning, myDataFields, AddressDate, AddressOpen, AddressHigh, AddressLow, AddressClose, AddressVolume, AddressAdjClose, _
                    AddressOpenInt, AddressDividend)

            ' The parameter is ByRef, so a caller that passed Nothing gets the active sheet back.
            If myWorksheet Is Nothing Then myWorksheet = MyExcelProperties.MyExcel.ActiveWorkbook.ActiveSheet

            mySheet = MyValueArray(0)

            ' Each type needs the Date address plus its own price addresses. A missing one jumps
            ' to Done and returns False before any chart is deleted or created. VOLUME/DVD tests
            ' AddressDividend, not AddressVolume.
            If myChartType = "CANDLESTICK" Then
                mySheet = MyValueArray(0)
                If AddressDate Is Nothing Or AddressHigh Is Nothing Or AddressLow Is Nothing Or AddressClose Is Nothing Then
                    GoTo Done
                End If
            ElseIf myChartType = "OHLC" Then
                mySheet = MyValueArray(0)
                If AddressDate Is Nothing Or _
                            AddressOpen Is Nothing Or AddressHigh Is Nothing Or AddressLow Is Nothing Or AddressClose Is Nothing Then
                    GoTo Done
                End If
            Else
                If myChartType = "LINE" Or myChartType = "CP" Then
                    mySheet = MyTicker & ".GRID.OPEN"
                    If AddressDate Is Nothing Or AddressOpen Is Nothing Then
                        GoTo Done
                    End If
                End If
                ' HILO passes both this check and the LOW check, so it needs High and Low, and
                ' mySheet ends as the .GRID.LOW name.
                If myChartType = "HIGH" Or myChartType = "HILO" Then
                    mySheet = MyTicker & ".GRID.HIGH"
                    If AddressDate Is Nothing Or AddressHigh Is Nothing Then
                        GoTo Done
                    End If
                End If
                If myChartType = "LOW" Or myChartType = "HILO" Then
                    mySheet = MyTicker & ".GRID.LOW"
                    If AddressDate Is Nothing Or AddressLow Is Nothing Then
                        GoTo Done
                    End If
                End If
                If myChartType = "CLOSE" Or myChartType = "C" Then
                    mySheet = MyTicker & ".GRID.CLOSE"
                    If AddressDate Is Nothing Or AddressClose Is Nothing Then
                        GoTo Done
                    End If
                End If
                If myChartType = "VOLUME" Or myChartType = "DVD" Then
                    mySheet = MyTicker
                    If AddressDate Is Nothing Or AddressDividend Is Nothing Then
                        GoTo Done
                    End If
                End If
            End If

            ' Removes a chart already titled mySheet. For the single-series types this equals the
            ' myChartName title set later, so running the same call again replaces the chart
            ' instead of stacking a copy.
            Call DeleteChartsTitled(myWorksheet, mySheet)
            ' The chart starts as a plain line chart. Its real type is set only after the series
            ' are bound, because stock chart types need their series present and in order.
            Call AddEmbeddedChart(myWorksheet.Name, sheet_return_chartsheet, Excel.XlChartType.xlLine)

            MyExcel = MyExcelProperties.MyExcel

            If myChartType = "CANDLESTICK" Then

                ' SeriesCountOffset is the series count handed to AddTrendline: 3 for
                ' HLC, 4 for OHLC and 1 for single-line charts.
                SeriesCountOffset = 3
                myChartName = MyTicker & " Candlestick"

                ' From version 12 on, any series that Excel placed in the new chart are removed.
                ' The Count test in the loop then adds only the series that are needed.
                If Val(ExcelVersion) >= 12 Then
                    Call DeleteAllSeries(sheet_return_chartsheet)
                End If

                ' Series 1 to 3 take entries 3, 4 and 5. xlStockHLC reads its series as High, Low,
                ' Close, so the order of the entries must follow that.
                For f = 1 To 3

                    If sheet_return_chartsheet.SeriesCollection().Count < f Then
                        sheet_return_chartsheet.SeriesCollection().NewSeries()
                    End If

                    FirstR = MyValueArray(f + 2)(0)
                    FirstDataLine = MyValueArray(1)(0)
                    DataColumn = MyValueArray(f + 2)(2)

                    If DataColumn > lastColumn Then lastColumn = DataColumn

                    ' If the text of the first date cell or the first value cell is not numeric,
                    ' that range starts one row lower. Only one row is ever skipped.
                    If Not IsNumeric(myWorksheet.Cells(FirstDataLine, MyValueArray(1)(2)).Text) Then
                        FirstDataLine = FirstDataLine + 1
                    End If

                    If Not IsNumeric(myWorksheet.Cells(FirstR, MyValueArray(f + 2)(2)).Text) Then
                        FirstR = FirstR + 1
                    End If

                    ' The series name is read from the entry's first row, before that row skip, so
                    ' it is the cell just above the first numeric value.
                    SeriesName = myWorksheet.Cells(MyValueArray(f + 2)(0), MyValueArray(f + 2)(2)).Text

                    With sheet_return_chartsheet.SeriesCollection(f)
                        ' Example: sheet Quotes and date entry (2, 253, 1), where row 2 holds
                        ' non-numeric text, gives ='Quotes'!R3C1:R253C1. The quotes around the
                        ' sheet name let it contain spaces.
                        .XValues = "='" & myWorksheet.Name & "'!R" & FirstDataLine & "C" & MyValueArray(1)(2) & ":R" & MyValueArray(1)(1) & "C" & MyValueArray(1)(2)
                        .Values = "='" & myWorksheet.Name & "'!R" & FirstR & "C" & MyValueArray(f + 2)(2) & ":R" & MyValueArray(f + 2)(1) & "C" & MyValueArray(f + 2)(2)
                        .Name = SeriesName
                    End With

                Next

                sheet_return_chartsheet.ChartType = Excel.XlChartType.xlStockHLC

                ' The gap width comes from the number of date rows. Rows 2 to 8 give 6, which
                ' means 400. Rows 2 to 60 give 58, which means 100. Rows 2 to 500 give 0.
                If MyValueArray(1)(1) - MyValueArray(1)(0) < 10 Then
                    GapWidth = 400
                ElseIf MyValueArray(1)(1) - MyValueArray(1)(0) < 100 Then
                    GapWidth = 100
                Else
                    GapWidth = 0
                End If

                Call sheet_set_chart_gapwidth(sheet_return_chartsheet, GapWidth, False)

                ' The axis maximum is taken from series 1 and the minimum from series 2, the first
                ' two columns in the HLC order.
                MaxSeriesIndex = 1
                MinSeriesIndex = 2

            ElseIf myChartType = "OHLC" Then

                SeriesCountOffset = 4
                myChartName = MyTicker & " OHLC"

                If Val(ExcelVersion) >= 12 Then
                    Call DeleteAllSeries(sheet_return_chartsheet)
                End If

                ' Series 1 to 4 take entries 2 to 5, which fits xlStockOHLC reading its series as
                ' Open, High, Low, Close.
                For f = 1 To 4

                    If sheet_return_chartsheet.SeriesCollection().Count < f Then
                        sheet_return_chartsheet.SeriesCollection().NewSeries()
                    End If

                    FirstR = MyValueArray(f + 1)(0)
                    FirstDataLine = MyValueArray(1)(0)
                    DataColumn = MyValueArray(f + 1)(2)

                    If DataColumn > lastColumn Then lastColumn = DataColumn

                    If Not IsNumeric(myWorksheet.Cells(FirstDataLine, MyValueArray(1)(2)).Text) Then
                        FirstDataLine = FirstDataLine + 1
                    End If

                    If Not IsNumeric(myWorksheet.Cells(FirstR, MyValueArray(f + 1)(2)).Text) Then
                        FirstR = FirstR + 1
                    End If

                    SeriesName = myWorksheet.Cells(MyValueArray(f + 1)(0), MyValueArray(f + 1)(2)).Text

                    With sheet_return_chartsheet.SeriesCollection(f)
                        .XValues = "='" & myWorksheet.Name & "'!R" & FirstDataLine & "C" & MyValueArray(1)(2) & ":R" & MyValueArray(1)(1) & "C" & MyValueArray(1)(2)
                        .Values = "='" & myWorksheet.Name & "'!R" & FirstR & "C" & MyValueArray(f + 1)(2) & ":R" & MyValueArray(f + 1)(1) & "C" & MyValueArray(f + 1)(2)
                        .Name = SeriesName
                    End With

                Next

                sheet_return_chartsheet.ChartType = Excel.XlChartType.xlStockOHLC

                If MyValueArray(1)(1) - MyValueArray(1)(0) < 10 Then
                    GapWidth = 400
                ElseIf MyValueArray(1)(1) - MyValueArray(1)(0) < 100 Then
                    GapWidth = 100
                Else
                    GapWidth = 0
                End If

                ' Unlike the HLC chart, the OHLC chart group shows up-down bars.
                Call sheet_set_chart_gapwidth(sheet_return_chartsheet, GapWidth, True)

                ' In OHLC order, series 2 gives the axis maximum and series 3 the minimum.
                MaxSeriesIndex = 2
                MinSeriesIndex = 3
            Else

                ' f picks which entry of MyValueArray is drawn as the single series. HILO matches
                ' both the HIGH and LOW tests, so f ends at 4 and only the low column is drawn.
                If myChartType = "LINE" Or myChartType = "CP" Then
                    f = 2
                    myChartName = MyTicker & ".GRID.OPEN"
                End If

                If myChartType = "HIGH" Or myChartType = "HILO" Then
                    f = 3
                    myChartName = MyTicker & ".GRID.HIGH"
                End If

                If myChartType = "LOW" Or myChartType = "HILO" Then
                    f = 4
                    myChartName = MyTicker & ".GRID.LOW"
                End If

                If myChartType = "CLOSE" Or myChartType = "C" Then
                    f = 5
                    myChartName = MyTicker & ".GRID.CLOSE"
                End If

                If myChartType = "VOLUME" Or myChartType = "DVD" Then
                    f = 9
                    myChartName = MyTicker
                End If

                SeriesCountOffset = 1

                If Not IsNumeric(MyValueArray(1)(0)) Then
                    FirstDataLine = MyValueArray(1)(0) + 1
                Else
                    FirstDataLine = MyValueArray(1)(0)
                End If

                FirstR = MyValueArray(f)(0)
                FirstDataLine = MyValueArray(1)(0)
                DataColumn = MyValueArray(f)(2)

                If DataColumn > lastColumn Then lastColumn = DataColumn

                If Not IsNumeric(myWorksheet.Cells(FirstDataLine, MyValueArray(1)(2)).Text) Then
                    FirstDataLine = FirstDataLine + 1
                End If

                If Not IsNumeric(myWorksheet.Cells(FirstR, MyValueArray(f)(2)).Text) Then
                    FirstR = FirstR + 1
                End If

                SeriesName = myWorksheet.Cells(MyValueArray(f)(0), MyValueArray(f)(2)).Text

                ' The old series are removed after the cell texts are read, and series 1 is then
                ' created if needed and bound.
                If Val(ExcelVersion) >= 12 Then
                    Call DeleteAllSeries(sheet_return_chartsheet)
                End If

                If sheet_return_chartsheet.SeriesCollection().Count < 1 Then
                    sheet_return_chartsheet.SeriesCollection().NewSeries()
                End If

                With sheet_return_chartsheet.SeriesCollection(1)
                    .XValues = "='" & myWorksheet.Name & "'!R" & FirstDataLine & "C" & MyValueArray(1)(2) & ":R" & MyValueArray(1)(1) & "C" & MyValueArray(1)(2)
                    .Values = "='" & myWorksheet.Name & "'!R" & FirstR & "C" & MyValueArray(f)(2) & ":R" & MyValueArray(f)(1) & "C" & MyValueArray(f)(2)
                    .Name = SeriesName
                End With

                sheet_return_chartsheet.ChartType = Excel.XlChartType.xlLine

                If MyValueArray(1)(1) - MyValueArray(1)(0) < 10 Then
                    GapWidth = 400
                ElseIf MyValueArray(1)(1) - MyValueArray(1)(0) < 100 Then
                    GapWidth = 100
                Else
                    GapWidth = 0
                End If

                ' With one series, that series supplies both the axis minimum and the axis
                ' maximum.
                MaxSeriesIndex = 1
                MinSeriesIndex = 1

            End If

            Call Title_Chart(sheet_return_chartsheet, True, myChartName)

            ' The chart-area fill uses entry 0 of the gradient pair and the plot-area fill uses
            ' entry 1. Style 0 gives -0.5 and 0.8 on Text2, and style 1 gives 0.4 and 0.8 on
            ' Accent1.
            With sheet_return_chartsheet.ChartArea.Format.Fill
                With .ForeColor
                    .ObjectThemeColor = MyThemeColor2
                    .TintAndShade = 0
                    .Brightness = ColorGradientArray(0)
                End With
                .Transparency = 0
                .Solid()
            End With

            With sheet_return_chartsheet.PlotArea
                With .Format.Fill
                    .Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    .ForeColor.ObjectThemeColor = MyThemeColor2
                    .ForeColor.TintAndShade = 0
                    .ForeColor.Brightness = ColorGradientArray(1)
                    .Transparency = 0
                    .Solid()
                End With
            End With

            ' ValueCount counts only the numeric values. The trendline decision below compares it
            ' with trendPeriod.
            ValueCount = CInt(MyExcel.Application.WorksheetFunction.Count(sheet_return_chartsheet.SeriesCollection(MinSeriesIndex).Values))

            ' The minimum is padded away from the data by 5 percent. A minimum of 40 becomes 38,
            ' -10 becomes -10.5, and 0 stays 0.
            MinValue = MyExcel.Application.WorksheetFunction.Min(sheet_return_chartsheet.SeriesCollection(MinSeriesIndex).Values)

            If MinValue > 0 Then
                MinValue = MinValue * 0.95
            Else
                MinValue = MinValue * 1.05
            End If

            ' The maximum is padded the same way in the other direction. A maximum of 120 becomes
            ' 126, and -5 becomes -4.75.
            MaxValue = MyExcel.Application.WorksheetFunction.Max(sheet_return_chartsheet.SeriesCollection(MaxSeriesIndex).Values)

            If MaxValue > 0 Then
                MaxValue = MaxValue * 1.05
            Else
                MaxValue = MaxValue * 0.95
            End If

            ' Fixes the value axis to the padded range instead of Excel's automatic limits, and
            ' sets hairline major gridlines.
            With sheet_return_chartsheet.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)

                .MinimumScale = MinValue
                .MaximumScale = MaxValue
                .MinorUnitIsAuto = True
                .MajorUnitIsAuto = True
                .Crosses = Excel.Constants.xlAutomatic
                .ReversePlotOrder = False
                .DisplayUnit = Excel.Constants.xlNone
                .HasMajorGridlines = True
                .HasMinorGridlines = False
                With .MajorGridlines.Border
                    .Weight = Excel.XlBorderWeight.xlHairline
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                End With

            End With

            Call FormatPrimaryAxes(sheet_return_chartsheet, True)

            Call SetValueAxisFont(sheet_return_chartsheet, 8)

            With sheet_return_chartsheet.Legend
                .Position = Excel.XlLegendPosition.xlLegendPositionTop
            End With

            Call PositionPlotArea(sheet_return_chartsheet, 0, 0)

            ' Only the single-series types get a darkened Text2 line with a shadow. The stock
            ' types keep the formatting that their chart type gives.
            If myChartType = "LINE" Or myChartType = "CP" Or _
                    myChartType = "HIGH" Or myChartType = "HILO" Or _
                    myChartType = "LOW" Or myChartType = "HILO" Or _
                    myChartType = "CLOSE" Or myChartType = "C" Or _
                    myChartType = "VOLUME" Or myChartType = "DVD" Then

                With sheet_return_chartsheet.SeriesCollection(1)
                    With .Format.Line
                        .Visible = True
                        .ForeColor.ObjectThemeColor = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorText2
                        .ForeColor.TintAndShade = 0
                        .ForeColor.Brightness = -0.25
                        .Transparency = 0
                    End With
                    .Format.Shadow.Type = Microsoft.Office.Core.MsoShadowType.msoShadow21
                End With

            End If

            Call SetTitleFont(sheet_return_chartsheet, TitleFontSize)

            With sheet_return_chartsheet.ChartTitle
                .Left = 18
                .Top = 0
                .AutoScaleFont = True
            End With

            Call FormatLegend(sheet_return_chartsheet)

            ' The volume column counts toward lastColumn even when no volume chart is drawn.
            If MyValueArray(6) IsNot Nothing Then
                DataColumn = MyValueArray(6)(2)
                If DataColumn > lastColumn Then lastColumn = DataColumn
            End If

            myChartObjectName = sheet_chartobject_name(sheet_return_chartsheet.Name)
            myWorksheetParent = sheet_return_chartsheet.Parent.Index

            ' FirstR is the start row of the last series bound, after any row skip. Here it moves
            ' up one row, but never below row 1.
            If FirstR > 1 Then FirstR = FirstR - 1

            ChartLeft = 0
            VolumeLeft = 0
            DataBeginColumn = 1

            With myWorksheet
                ' AddressDataBeginning is A1, so DataBeginColumn is 1 and CellTop is the top of
                ' row 1. ChartLeft is the left edge of column 1, which is the same for any row.
                DataBeginColumn = .Range(AddressDataBeginning).Column
                ChartLeft = .Cells(FirstR, 1).Left
                CellTop = .Cells(1, myDataFields + DataBeginColumn).Top
                RowHeight = .Cells(1, myDataFields).Height
            End With

            If My.Settings.ChartStyle = 0 Then
                Call SetChartTextColor(sheet_return_chartsheet, RGB(255, 255, 255))
            End If

            With sheet_return_chartsheet
                With .Parent
                    .Left = ChartLeft + DopLeft
                    ' The chart top sits one row height below the top of row 1, shifted down by
                    ' DopTop points.
                    .Top = CellTop + RowHeight + DopTop
                    .Height = heightChart
                    .Width = widthChart
                    ' The volume chart goes to the right of the main chart at 2/3.5 of its width,
                    ' cut to a whole number. A width of 500 gives Int(285.71), which is 285. It
                    ' keeps the same top and height.
                    VolumeLeft = .Left + .Width
                    VolumeWidth = Int(.Width * 2 / 3.5)
                    VolumeTop = .Top
                    VolumeHeight = .Height
                    ' xlMove makes the chart move with the cells under it without being resized.
                    .Placement = Excel.XlPlacement.xlMove
                End With
            End With

            ' The same padded limits are applied again after the chart object has been moved and
            ' resized.
            With sheet_return_chartsheet.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                .MinimumScale = MinValue
                .MaximumScale = MaxValue
            End With

            ' There are three cases. With trend order 1, trend period -1 and mouse-wheel zoom on, no
            ' trendline is added. A positive period adds one only when there are more values than
            ' the period. Any other case always adds one.
            If trendOrder = 1 And trendPeriod = -1 And MouseWheelZoom = True Then
            ElseIf trendPeriod > 0 Then
                ' With the period at 14, a series with 10 numeric values gets no trendline and one
                ' with 250 values gets one.
                If trendPeriod < ValueCount Then
                    Call AddTrendline(sheet_return_chartsheet, SeriesCountOffset, MinValue, MaxValue, trendType, trendOrder, trendPeriod, trendForward)
                End If
            Else
                Call AddTrendline(sheet_return_chartsheet, SeriesCountOffset, MinValue, MaxValue, trendType, trendOrder, trendPeriod, trendForward)
            End If

            With sheet_return_chartsheet
                .Refresh()
                .Deselect()
            End With

            ' Puts the cell in the rightmost data column, at row FirstR, on the clipboard.
            myWorksheet.Cells(FirstR, lastColumn).Copy()

            If ShowVolume Then

                ' Leaving here returns False even though the main chart stays in place, because
                ' bReturn is not yet True and Done is past the cleanup.
                If AddressDate Is Nothing Or AddressVolume Is Nothing Then GoTo Done

                If MyValueArray(6) IsNot Nothing Then

                    f = 6

                    ' Removes any earlier volume chart, found by its Ticker.GRID title.
                    Call DeleteChartsTitled(myWorksheet, myTickerGrid)

                    ' The volume chart is built only when all three numbers in entry 6 are
                    ' positive. Otherwise none is drawn and the call still returns True.
                    If MyValueArray(f)(0) > 0 And MyValueArray(f)(1) > 0 And MyValueArray(f)(2) > 0 Then

                        ' myChart is filled in through AddEmbeddedChart. The volume chart is kept
                        ' in this local variable, not in the shared field.
                        Call AddEmbeddedChart(myWorksheet.Name, myChart, Excel.XlChartType.xlColumnClustered)

                        If Val(ExcelVersion) >= 12 Then Call DeleteAllSeries(myChart)

                        If myChart.SeriesCollection().Count < 1 Then
                            myChart.SeriesCollection().NewSeries()
                        End If

                        FirstR = MyValueArray(f)(0)
                        FirstDataLine = MyValueArray(1)(0)
                        DataColumn = MyValueArray(f)(2)

                        If DataColumn > lastColumn Then lastColumn = DataColumn

                        If Not IsNumeric(myWorksheet.Cells(FirstDataLine, MyValueArray(1)(2)).Text) Then
                            FirstDataLine = FirstDataLine + 1
                        End If

                        If Not IsNumeric(myWorksheet.Cells(FirstR, MyValueArray(f)(2)).Text) Then
                            FirstR = FirstR + 1
                        End If

                        SeriesName = myWorksheet.Cells(MyValueArray(f)(0), MyValueArray(f)(2)).Text

                        ' Binds the volume column through the same R1C1 pattern as the price
                        ' series, against the shared date range.
                        With myChart.SeriesCollection(1)
                            .XValues = "='" & myWorksheet.Name & "'!R" & FirstDataLine & "C" & MyValueArray(1)(2) & ":R" & MyValueArray(1)(1) & "C" & MyValueArray(1)(2)
                            .Values = "='" & myWorksheet.Name & "'!R" & FirstR & "C" & MyValueArray(f)(2) & ":R" & MyValueArray(f)(1) & "C" & MyValueArray(f)(2)
                            .Name = SeriesName
                        End With

                        With myChart.ChartArea.Format.Fill
                            With .ForeColor
                                .ObjectThemeColor = MyThemeColor2
                                .TintAndShade = 0
                                .Brightness = ColorGradientArray(0)
                            End With
                            .Transparency = 0
                            .Solid()
                        End With

                        With myChart.PlotArea
                            With .Format.Fill
                                .Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                                .ForeColor.ObjectThemeColor = MyThemeColor2
                                .ForeColor.TintAndShade = 0
                                .ForeColor.Brightness = ColorGradientArray(1)
                                .Transparency = 0
                                .Solid()
                            End With
                            With .Format.Line
                                .Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                                .ForeColor.ObjectThemeColor = MyThemeColor1
                                .ForeColor.TintAndShade = 0
                                .ForeColor.Brightness = -0.5
                                .Transparency = 0
                            End With
                            .Format.Line.Style = Microsoft.Office.Core.MsoLineStyle.msoLineSingle
                        End With

                        ' The volume bars get a solid orange fill and a soft outer shadow,
                        ' whatever the chart style.
                        With myChart.SeriesCollection(1).Format
                            With .Fill
                                .Visible = True
                                .ForeColor.RGB = RGB(255, 153, 0)
                                .Transparency = 0
                                .Solid()
                            End With
                            With .Shadow
                                .Type = Microsoft.Office.Core.MsoShadowType.msoShadow21
                                .Visible = True
                                .Style = Microsoft.Office.Core.MsoShadowStyle.msoShadowStyleOuterShadow
                                .Blur = 3
                                .OffsetX = 1.4142135624
                                .OffsetY = 1.4142135624
                                .RotateWithShape = False
                                .ForeColor.RGB = RGB(0, 0, 0)
                                .Transparency = 0.599999994
                                .Size = 100
                            End With
                        End With

                        ' Sets the clustered-column type again now that the series is bound, and
                        ' then gives the bars a fixed gap width of 40 with no up-down bars.
                        myChart.ChartType = Excel.XlChartType.xlColumnClustered

                        Call sheet_set_chart_gapwidth(myChart, 40, False)

                        MaxSeriesIndex = 1
                        MinSeriesIndex = 2

                        Call Title_Chart(myChart, False, myTickerGrid)

                        ' The display unit follows the largest volume. For example, 3,500,000 over
                        ' 1e6 is 3.5, which gives millions, 950 gives hundreds, and 80 gives no
                        ' unit.
                        VolumeMaxValue = MyExcel.Application.WorksheetFunction.Max(myChart.SeriesCollection(1).Values)

                        If VolumeMaxValue / 1000000000000.0 > 1 Then
                            DisplayUnitValue = Excel.XlDisplayUnit.xlMillionMillions
                        ElseIf VolumeMaxValue / 1000000.0 > 1 Then
                            DisplayUnitValue = Excel.XlDisplayUnit.xlMillions
                        ElseIf VolumeMaxValue / 1000 > 1 Then
                            DisplayUnitValue = Excel.XlDisplayUnit.xlThousands
                        ElseIf VolumeMaxValue / 100 > 1 Then
                            DisplayUnitValue = Excel.XlDisplayUnit.xlHundreds
                        Else
                            DisplayUnitValue = Excel.Constants.xlNone
                        End If

                        With myChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)

                            .TickLabels.AutoScaleFont = False
                            .MinorUnitIsAuto = True
                            .MajorUnitIsAuto = True
                            .Crosses = Excel.Constants.xlAutomatic
                            .ReversePlotOrder = False
                            .ScaleType = Excel.XlTrendlineType.xlLinear
                            .DisplayUnit = DisplayUnitValue

                            If DisplayUnitValue <> Excel.Constants.xlNone Then
                                ' The unit label is moved to half the axis width. Offset is an
                                ' Integer, so that half is rounded to whole points.
                                Offset = .Width / 2
                                With .DisplayUnitLabel
                                    .Left = Offset
                                End With
                            End If

                            .HasMajorGridlines = True
                            .HasMinorGridlines = False

                            With .MajorGridlines.Border
                                .Weight = Excel.XlBorderWeight.xlHairline
                                .LineStyle = Excel.XlLineStyle.xlContinuous
                            End With

                        End With

                        Call FormatPrimaryAxes(myChart, False)

                        Call SetValueAxisFont(myChart, 8)

                        Call PositionPlotArea(myChart, 10, 10)

                        With myChart.ChartTitle
                            .Left = 28
                            .Top = 0
                            .AutoScaleFont = False
                        End With

                        Call SetTitleFont(myChart, TitleFontSize)

                        If My.Settings.ChartStyle = 0 Then
                            Call SetChartTextColor(myChart, RGB(255, 255, 255))
                        End If

                        With myChart
                            With .Parent
                                ' The volume chart takes the position and size worked out from the
                                ' main chart.
                                .Left = VolumeLeft
                                .Top = VolumeTop
                                .Height = VolumeHeight
                                .Width = VolumeWidth
                                .Placement = Excel.XlPlacement.xlMove
                            End With
                        End With

                        With myChart
                            .Refresh()
                            .Deselect()
                        End With

                        ' Puts the same rightmost-column cell, now at the volume start row, on the
                        ' clipboard.
                        myWorksheet.Cells(FirstR, lastColumn).Copy()

                    End If

                End If

            End If

            MyExcel = Nothing

            bReturn = True

        Catch ex As Exception

            ' Any exception in the block above lands here. The cleanup below runs in its own Try,
            ' so a failure while deleting charts is swallowed and the call still returns False.
            Err = True

        End Try

        Try
            If Err Then
                ' Removes the main chart and the volume chart, found by their titles, so that a
                ' failed call leaves no partly built chart behind.
                Call DeleteChartsTitled(myWorksheet, mySheet)
                Call DeleteChartsTitled(myWorksheet, myTickerGrid)
            End If
        Catch ex As Exception
        End Try

' Every GoTo Done jumps straight here, past the cleanup, and returns whatever bReturn holds at
' that moment.
Done:
        Return bReturn

    End Function

    ''' <summary>
    ''' Sets the gap width of the chart's first chart group and whether that group shows up-down
    ''' bars (the OHLC stock chart does; the HLC and volume charts do not).
    ''' </summary>
    Private Shared Sub sheet_set_chart_gapwidth(ByRef e As Excel.Chart, ByVal GapWidth As Integer, ByVal HasUpDownBars As Boolean)
        ' Only ChartGroups(1) is changed. Every chart built here puts all its series in that first
        ' group.
        With e.ChartGroups(1)
            .HasUpDownBars = HasUpDownBars
            .GapWidth = GapWidth
        End With
    End Sub

    ''' <summary>
    ''' Returns the name of the chart object on the active sheet whose chart is named ChartName,
    ''' or Nothing when there is none.
    ''' </summary>
    Private Shared Function sheet_chartobject_name(ByVal ChartName As String) As String
        ' Scans the chart objects of the application's active sheet, not of a passed worksheet, so
        ' the result depends on which sheet is active.
        For Each oChartObject As Excel.ChartObject In MyExcelProperties.MyExcel.ActiveSheet.ChartObjects
            ' When more than one chart object holds a chart with that name, the first one found
            ' wins.
            If oChartObject.Chart.Name = ChartName Then Return oChartObject.Name
        Next
        Return Nothing
    End Function
End Class
