' Helpers for the bulk-quotes sheet that compute chart layout from worksheet ranges, create and
' clear embedded charts, and style their legend, text colors and trendline options. Every helper
' reads or changes the live Excel session through MyExcelProperties.MyExcel or through the chart
' or sheet passed in, and trendline choices come from My.Settings. Each helper swallows its own
' errors. A failure stops the remaining steps silently and leaves a Nothing result or a partly
' styled chart.
Imports Microsoft.Office.Interop

Partial Public Class cSheetExcelBulkQuotes

    ''' <summary>
    ''' For each range address that is not Nothing, builds a triple {rows above the range, last row,
    ''' column offset from the left column counted from 1}. For example, with e_sRangeColLeft "A"
    ''' and a range "C5:C20", the top is 5-1=4, the max is 16+4=20 and the column is 3-1+1=3, giving
    ''' {4,20,3}. Omitted ranges keep {0,0,0}. Any exception makes the function return Nothing.
    ''' </summary>
    Private Shared Function default_spreadsheet(ByVal e_sNomComplet As String, ByVal e_sRangeColLeft As String, ByVal e_nIndex As Integer,
                               ByVal e_sRangeCalendar As String, ByVal e_sRangeOneChart As String, ByVal e_sRangeChartMin As String,
                               ByVal e_sRangeChartMax As String, ByVal e_sRangeTag As String, ByVal e_sRangeChartLeft As String,
                               ByVal e_sRangeDelta As String, ByVal e_sRangeDeltaRow As String, ByVal e_sRangeForward As String) As Object
        Dim retour As Object = Nothing
        Dim nColLeft As Integer
        Dim aTopLeftCalendar As Integer()
        Dim nColMax As Integer
        Dim aTopLeftOneChart As Integer()
        Dim aTopLeftChartMin As Integer()
        Dim nRowMax As Integer
        Dim aTopLeftChartMax As Integer()
        Dim aTopLeftTag As Integer()
        Dim aTopLeftChartLeft As Integer()
        Dim aTopLeftReserved As Integer()
        Dim nRowTop As Integer
        Dim aTopLeftDelta As Integer()
        Dim aTopLeftForward As Integer()
        Dim oWorksheet As Excel.Worksheet
        Try
            nRowTop = 0
            nRowMax = 0
            nColMax = 0
            aTopLeftCalendar = {0, 0, 0}
            aTopLeftReserved = {0, 0, 0}
            aTopLeftOneChart = {0, 0, 0}
            aTopLeftChartMin = {0, 0, 0}
            aTopLeftChartMax = {0, 0, 0}
            aTopLeftTag = {0, 0, 0}
            aTopLeftChartLeft = {0, 0, 0}
            aTopLeftDelta = {0, 0, 0}
            aTopLeftForward = {0, 0, 0}

            ' Range addresses are resolved against whichever sheet is active in the active
            ' workbook, so the caller must activate the target sheet first.
            oWorksheet = MyExcelProperties.MyExcel.ActiveWorkbook.ActiveSheet
            oWorksheet.Activate()

            With oWorksheet
                ' e_sRangeColLeft has no Nothing check, so it must be a valid address or the whole
                ' layout comes back as Nothing.
                nColLeft = .Range(e_sRangeColLeft).Column

                If e_sRangeCalendar IsNot Nothing Then
                    ' Row minus one is the count of rows above the range, which is the zero-based
                    ' top row.
                    nRowTop = .Range(e_sRangeCalendar).Cells(1, 1).Row - 1
                    nRowMax = .Range(e_sRangeCalendar).Rows.Count + nRowTop
                    nColMax = .Range(e_sRangeCalendar).Column - nColLeft + 1
                    aTopLeftCalendar = {nRowTop, nRowMax, nColMax}
                End If

                If e_sRangeOneChart IsNot Nothing Then
                    nRowTop = .Range(e_sRangeOneChart).Cells(1, 1).Row - 1
                    nRowMax = .Range(e_sRangeOneChart).Rows.Count + nRowTop
                    nColMax = .Range(e_sRangeOneChart).Column - nColLeft + 1
                    aTopLeftOneChart = {nRowTop, nRowMax, nColMax}
                End If

                If e_sRangeChartMin IsNot Nothing Then
                    nRowTop = .Range(e_sRangeChartMin).Cells(1, 1).Row - 1
                    nRowMax = .Range(e_sRangeChartMin).Rows.Count + nRowTop
                    nColMax = .Range(e_sRangeChartMin).Column - nColLeft + 1
                    aTopLeftChartMin = {nRowTop, nRowMax, nColMax}
                End If

                If e_sRangeChartMax IsNot Nothing Then
                    nRowTop = .Range(e_sRangeChartMax).Cells(1, 1).Row - 1
                    nRowMax = .Range(e_sRangeChartMax).Rows.Count + nRowTop
                    nColMax = .Range(e_sRangeChartMax).Column - nColLeft + 1
                    aTopLeftChartMax = {nRowTop, nRowMax, nColMax}
                End If

                If e_sRangeTag IsNot Nothing Then
                    nRowTop = .Range(e_sRangeTag).Cells(1, 1).Row - 1
                    nRowMax = .Range(e_sRangeTag).Rows.Count + nRowTop
                    nColMax = .Range(e_sRangeTag).Column - nColLeft + 1
                    aTopLeftTag = {nRowTop, nRowMax, nColMax}
                End If

                If e_sRangeChartLeft IsNot Nothing Then
                    nRowTop = .Range(e_sRangeChartLeft).Cells(1, 1).Row - 1
                    nRowMax = .Range(e_sRangeChartLeft).Rows.Count + nRowTop
                    nColMax = .Range(e_sRangeChartLeft).Column - nColLeft + 1
                    aTopLeftChartLeft = {nRowTop, nRowMax, nColMax}
                End If

                If e_sRangeDelta IsNot Nothing Then
                    nRowTop = .Range(e_sRangeDelta).Cells(1, 1).Row - 1
                    nRowMax = .Range(e_sRangeDelta).Rows.Count + nRowTop
                    nColMax = .Range(e_sRangeDelta).Column - nColLeft + 1
                    aTopLeftDelta = {nRowTop, nRowMax, nColMax}
                End If

                If e_sRangeForward IsNot Nothing Then
                    nRowTop = .Range(e_sRangeForward).Cells(1, 1).Row - 1
                    nRowMax = .Range(e_sRangeForward).Rows.Count + nRowTop
                    nColMax = .Range(e_sRangeForward).Column - nColLeft + 1
                    aTopLeftForward = {nRowTop, nRowMax, nColMax}
                End If

                ' This block also writes aTopLeftDelta, and it runs after the e_sRangeDelta block,
                ' so when both addresses are given the DeltaRow triple is the one returned.
                If e_sRangeDeltaRow IsNot Nothing Then
                    nRowTop = .Range(e_sRangeDeltaRow).Cells(1, 1).Row - 1
                    nRowMax = .Range(e_sRangeDeltaRow).Rows.Count + nRowTop
                    nColMax = .Range(e_sRangeDeltaRow).Column - nColLeft + 1
                    aTopLeftDelta = {nRowTop, nRowMax, nColMax}
                End If
            End With

            oWorksheet = Nothing

            ' Fixed slot order: name, calendar, one chart, chart min, chart max, tag, chart left,
            ' reserved (always zeros), delta, forward. Readers index into this array by position.
            retour = New Object() {e_sNomComplet,
            aTopLeftCalendar, aTopLeftOneChart, aTopLeftChartMin, aTopLeftChartMax, aTopLeftTag,
            aTopLeftChartLeft, aTopLeftReserved, aTopLeftDelta, aTopLeftForward}
        Catch ex As Exception

        End Try

        Return retour
    End Function

    Private Shared Sub DeleteChartsTitled(ByRef e_oWorkSheet As Excel.Worksheet, ByRef e_sNomComplet As String)
        Dim oSerieObject As Object
        Dim sName As String
        Try
            ' delete current orphan object
            For Each oSerieObject In e_oWorkSheet.Shapes
                ' Charts are matched by title text only, ignoring case. Every embedded chart on
                ' the sheet with that title is deleted; other shapes are passed over.
                If oSerieObject.HasChart AndAlso oSerieObject.Chart.ChartArea.Parent.HasTitle = True Then

                    ' ChartArea.Parent is the chart itself. Because the Try wraps the whole loop,
                    ' an error on one shape abandons the rest of the sheet.
                    sName = oSerieObject.Chart.ChartArea.Parent.ChartTitle.Text.ToString
                    If StrComp(sName, e_sNomComplet, CompareMethod.Text) = 0 Then

                        oSerieObject.Delete()

                    End If

                End If

            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates a chart sheet, sets its type, then moves it onto the worksheet named e_NomComplet as
    ''' an embedded chart. With On Error Resume Next a failing step is skipped, so e_oChart is still
    ''' taken from ActiveChart even if creation or the move failed.
    ''' </summary>
    Private Shared Sub AddEmbeddedChart(ByRef e_NomComplet As String, ByRef e_oChart As Excel.Chart, ByVal e_lType As Long)
        On Error Resume Next
        With MyExcelProperties.MyExcel
            .Charts.Add()
            With .ActiveChart
                ' e_lType is cast to XlChartType, so it must hold one of that enumeration's
                ' values.
                .ChartType = CType(e_lType, Excel.XlChartType)
                .Location(Excel.XlChartLocation.xlLocationAsObject, e_NomComplet)
            End With
            e_oChart = .ActiveChart
        End With
    End Sub

    Private Shared Sub DeleteAllSeries(ByRef e_oChart As Excel.Chart)
        Try
            If e_oChart IsNot Nothing Then 'non vide
                ' Series are removed only when there are two or more, so a chart holding exactly
                ' one series keeps it.
                If e_oChart.SeriesCollection().Count > 1 Then 'si le chart est créé avec une serie il a trois series
                    ' Deleting from the last index down keeps the remaining indices valid while
                    ' items are removed.
                    For i As Integer = e_oChart.SeriesCollection.Count To 1 Step -1
                        e_oChart.SeriesCollection(i).Delete()
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Places the legend at the top right and sets a hairline automatic border, no shadow and a
    ''' plain Calibri font sized from My.Settings.ChartSize. The return value is never assigned, so
    ''' it is always Nothing.
    ''' </summary>
    Private Shared Function FormatLegend(ByRef e_oChart As Excel.Chart) As Object
        'objet en retour dans le cadre de tests unitaires
        Dim retour As Object = Nothing
        Try
            With e_oChart.Legend
                .Top = 0.0

                With .Border
                    .Weight = Excel.XlBorderWeight.xlHairline
                    .LineStyle = Excel.Constants.xlAutomatic
                End With

                .Shadow = False

                With .Font
                    .Name = "Calibri"
                    .Size = GetChartFontSize(My.Settings.ChartSize)
                    .Strikethrough = False
                    .Superscript = False
                    .Subscript = False
                    .OutlineFont = False
                    .Shadow = False
                    .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
                    .Background = Excel.Constants.xlAutomatic 'equivalent de la auto apporté par le menu
                End With

                ' Runs after the font change because the legend's width depends on its font size.
                ' For example, a 400-point chart area with an 80-point legend gives Left = 319,
                ' one point inside the right edge.
                .Left = e_oChart.ChartArea.Width - e_oChart.Legend.Width - 1.0
            End With

            'resultat non exploite nulle part par le code

        Catch ex As Exception

        End Try

        Return retour
    End Function

    'au lieu de subtrate 2 et avoir le ticker en nom de la feuille
    'on fait un mid a partir du rang du -
    Private Shared Function TickerFromSheetName(ByVal e_nNomFeuille As String) As String
        ' Returns the text after the first dash, so "Q-ABC" gives "ABC" and "A-B-C" gives "B-C". A
        ' name with no dash is returned whole, and the comparison is case-sensitive (binary).
        Dim retour As String = Nothing
        Try
            Dim iChar As Integer = InStr(1, e_nNomFeuille, "-", CompareMethod.Binary)
            If iChar <> 0 Then
                retour = Mid(e_nNomFeuille, iChar + 1)
            Else
                retour = e_nNomFeuille
            End If
        Catch ex As Exception

        End Try

        Return retour
    End Function

    ''' <summary>
    ''' Applies one color to the primary category and value axis tick labels, any axis titles, the
    ''' chart title and the legend. The category axis display-unit label is also made bold italic.
    ''' The first failing step, for example on a chart without these axes, skips everything after
    ''' it.
    ''' </summary>
    Private Shared Sub SetChartTextColor(ByRef e_oChart As Excel.Chart, ByRef as_Color As Integer)
        Try
            With e_oChart
                With .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                    If .HasDisplayUnitLabel Then
                        With .DisplayUnitLabel.Font
                            .Color = as_Color
                            .Bold = True
                            .Italic = True
                        End With
                    End If
                    If .HasTitle Then
                        .AxisTitle.Font.Color = as_Color
                    End If
                    .TickLabels.Font.Color = as_Color
                End With

                With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                    If .HasTitle Then
                        .AxisTitle.Font.Color = as_Color
                    End If
                    .TickLabels.Font.Color = as_Color
                End With

                If .HasTitle Then
                    With .ChartTitle.Font
                        .Color = as_Color
                    End With
                End If

                If .HasLegend Then
                    With .Legend
                        ' The legend font is recolored only when the legend has at least one
                        ' entry.
                        If .LegendEntries.Count > 0 Then
                            .Font.Color = as_Color
                        End If
                    End With
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Values follow Excel's XlTrendlineType.
    ''' </summary>
    Private Shared Sub LoadTrendlineSettings(ByRef e_nTrendlineType As Integer, ByRef e_nOrder As Integer, ByRef e_nPeriod As Integer,
                          ByRef e_nForward As Integer)
        ' -1 marks a parameter that does not apply to the chosen type. e_nTrendlineType is left
        ' unchanged when the checkbox is off or no radio button is set, so the caller's value
        ' survives. The first true radio button in this order wins. Polynomial sets order and
        ' forward, moving average sets only the period, and every other type sets only forward.
        e_nOrder = -1
        e_nPeriod = -1
        e_nForward = -1
        With My.Settings
            If .CheckBoxAddTrendline = True Then
                If .RadioButtonExponential = True Then
                    e_nTrendlineType = Excel.XlTrendlineType.xlExponential
                    e_nForward = .NumericUpDownForward
                ElseIf .RadioButtonLinear = True Then
                    e_nTrendlineType = Excel.XlTrendlineType.xlLinear
                    e_nForward = .NumericUpDownForward
                ElseIf .RadioButtonLogarithmic = True Then
                    e_nTrendlineType = Excel.XlTrendlineType.xlLogarithmic
                    e_nForward = .NumericUpDownForward
                ElseIf .RadioButtonPolynomial = True Then
                    e_nTrendlineType = Excel.XlTrendlineType.xlPolynomial
                    e_nOrder = .NumericUpDownOrder
                    e_nForward = .NumericUpDownForward
                ElseIf .RadioButtonPower = True Then
                    e_nTrendlineType = Excel.XlTrendlineType.xlPower
                    e_nForward = .NumericUpDownForward
                ElseIf .RadioButtonMovingAverage = True Then
                    e_nTrendlineType = Excel.XlTrendlineType.xlMovingAvg
                    e_nPeriod = .NumericUpDownPeriod
                End If
            End If
        End With
    End Sub

End Class
