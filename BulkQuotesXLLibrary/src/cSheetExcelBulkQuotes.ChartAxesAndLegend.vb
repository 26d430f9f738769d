' Formats an Excel chart through late-bound interop calls: axis scaling and tick labels, plot area
' placement, title and legend, fonts, and line and marker settings on the first chart group. Each
' shared helper works only on the chart passed in and returns Nothing. Errors are swallowed, by an
' empty Catch or by On Error Resume Next, so callers never learn that a step failed. Both
' FormatPrimaryAxes and SetValueAxisFont set the value-axis tick font size, so whichever runs
' later decides it.
Imports System.ComponentModel.ByteConverter
Imports System.Net.Mime.MediaTypeNames
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Management
Imports System.Runtime


Partial Public Class cSheetExcelBulkQuotes

#Region "Private"

#Region "Implementation"

#Region "BulkQuotes"


    ''' <summary>
    ''' An exception at any step skips every later step in this method without notice, so the
    ''' vertical tick labels at the end are applied only if all earlier axis calls succeed.
    ''' </summary>
    Private Shared Function FormatPrimaryAxes(ByRef e As Excel.Chart, ByVal AutoScaleFont As Boolean) As Object
        Dim retval As Object = Nothing

        Dim xValObj As Object

        Try

            xValObj = e.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
            Dim lastRow As Integer
            ' Writing the axis's current maximum back fixes it at that value. The Integer
            ' conversion rounds a fractional maximum, for example 12.5 becomes 12 under VB's
            ' banker's rounding.
            lastRow = e.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).MaximumScale

            xValObj.MaximumScale = lastRow

            ' When AutoScaleFont is True the existing tick-label setting is left as it is rather
            ' than forced on.
            If Not AutoScaleFont Then
                xValObj.TickLabels.AutoScaleFont = False
            End If

            xValObj = Nothing
            ' The value axis goes fully automatic, so its range and units follow the plotted data.
            With e.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                .MinimumScaleIsAuto = True
                .MaximumScaleIsAuto = True
                .MajorUnitIsAuto = True
                .MinorUnitIsAuto = True
                With .TickLabels
                    .Font.Size = 8
                End With
            End With

            With e.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                .HasMajorGridlines = True
                .Crosses = Excel.Constants.xlAutomatic
                .AxisBetweenCategories = True
                .ReversePlotOrder = False
                .HasMinorGridlines = False
                .HasTitle = False
                With .MajorGridlines.Border
                    .Weight = Excel.XlBorderWeight.xlHairline
                    .LineStyle = Excel.XlLineStyle.xlDot
                End With
                With .TickLabels
                    .NumberFormat = "#,##0.00"
                    .Font.Size = 8
                End With
            End With
            ' An orientation of 90 rotates the category labels to read upward, which leaves room
            ' for long number-formatted labels.
            e.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Orientation = 90
        Catch ex As Exception

        End Try

        Return retval

    End Function

    ''' <summary>
    ''' The plot area is inset by fixed margins plus the caller's offsets. With offsets 10 and 5 on
    ''' a 400 by 300 chart area, Left is 25, Top is 23, Height is 300-18-5=277 and Width is
    ''' 400-15-10-8=367. The ByRef offsets are only read.
    ''' </summary>
    Private Shared Function PositionPlotArea(ByRef e As Excel.Chart, ByRef ChartAreaLeft As Integer, ByRef ChartAreaTop As Integer) As Object
        Dim retval As Object = Nothing
        Dim ChartAreaRight As Integer = 15
        Dim ChartAreaBottom As Integer = 18
        Dim BorderSizeWidth As Integer = 8

        Try

            With e.PlotArea
                .Top = ChartAreaBottom + ChartAreaTop
                .Left = ChartAreaRight + ChartAreaLeft
                With .Border
                    .ColorIndex = 1
                    .Weight = Excel.XlBorderWeight.xlThin
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                End With
                .Height = e.ChartArea.Height - ChartAreaBottom - ChartAreaTop
                .Width = e.ChartArea.Width - ChartAreaRight - ChartAreaLeft - BorderSizeWidth
            End With
        Catch ex As Exception

        End Try

        Return retval

    End Function

    Private Shared Function Title_Chart(ByRef e As Excel.Chart, ByRef NoLegend As Boolean, ByRef ChartTitle As String) As Object
        Dim retval As Object = Nothing

        ' Every later failure is ignored and execution continues with the next statement, so no
        ' call here can throw to the caller.
        On Error Resume Next

        'For the chart title to display it needs to be turned on, then off,
        'then on again (the title should have been updated properly but it's not)
        With e
            .HasTitle = True
            .HasTitle = False
            .HasTitle = True
            .HasTitle = False
            .HasTitle = True
            .HasTitle = False
            .HasTitle = True
            .HasTitle = True
            ' If HasTitle does not read back True, neither the title text nor the legend is
            ' changed.
            If .HasTitle Then
                ' This retries the toggle up to three more times while the title object is still
                ' missing.
                If .ChartTitle Is Nothing Then
                    'this also is what messes it up the first time through
                    .HasTitle = False
                    .HasTitle = True
                    .HasTitle = True
                    If .ChartTitle Is Nothing Then
                        .HasTitle = False
                        .HasTitle = True
                        .HasTitle = True
                        If .ChartTitle Is Nothing Then
                            .HasTitle = False
                            .HasTitle = True
                        End If
                    End If
                End If
                .HasTitle = True
                .HasTitle = True
                If .HasTitle Then
                    ' The text is assigned only when a title object exists. Otherwise the old
                    ' title, if any, stays.
                    If Not .ChartTitle Is Nothing Then
                        'first ever assignement of this title (on first call to this routine was wrong)
                        .ChartTitle.Text = ChartTitle
                    End If
                End If
                ' The legend is shown exactly when NoLegend is False.
                .HasLegend = Not NoLegend
            End If
        End With
        Return retval

    End Function

    ''' <summary>
    ''' These settings replace the size 8 set by FormatPrimaryAxes when this helper runs after it.
    ''' </summary>
    Private Shared Function SetValueAxisFont(ByRef e As Excel.Chart, ByVal AxisFont As Integer) As Object
        Dim retval As Object = Nothing

        Try

            'Value Axis Text Attributes
            With e.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).TickLabels.Font
                .Name = "Courier"
                .Size = AxisFont
                .Strikethrough = False
                .Superscript = False
                .Subscript = False
                .OutlineFont = False
                .Shadow = False
                .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
                .Background = Excel.Constants.xlAutomatic
                .ColorIndex = Excel.Constants.xlAutomatic
            End With

        Catch ex As Exception

        End Try

        Return retval

    End Function

    ''' <summary>
    ''' Throws and changes nothing when the chart has no title, so it belongs after
    ''' Title_Chart.
    ''' </summary>
    Private Shared Function SetTitleFont(ByRef e As Excel.Chart, ByVal TitleFontSize As Integer) As Object
        Dim retval As Object = Nothing

        Try

            'Title Text Attributes
            With e.ChartTitle.Font
                ' Setting FontStyle to "Regular" clears any bold or italic. Unlike the value axis,
                ' the title's ColorIndex is left unchanged.
                .Name = "Courier"
                .FontStyle = "Regular"
                .Size = TitleFontSize
                .Strikethrough = False
                .Superscript = False
                .Subscript = False
                .OutlineFont = False
                .Shadow = False
                .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
                .Background = Excel.Constants.xlAutomatic

            End With

        Catch ex As Exception

        End Try

        Return retval

    End Function

    ''' <summary>
    ''' Only the first chart group, index 1, is styled. A chart with no groups throws at the index,
    ''' and the empty Catch leaves the chart unchanged.
    ''' </summary>
    Private Shared Function StyleFirstChartGroup(ByRef e As Excel.Chart, ByVal LineWeight As Integer, ByVal NoLegend As Boolean) As Object
        Dim retval As Object = Nothing

        Try

            Dim lgrcg As Object 'ChartGroup
            lgrcg = e.ChartGroups(1)
            ' With VaryByCategories off, every point in a series keeps the same color, so series
            ' stay distinguishable by line.
            lgrcg.VaryByCategories = False
            lgrcg.HasSeriesMarker = True
            lgrcg.SeriesMarker = NoLegend

            lgrcg.SeriesLineWeight = LineWeight

            ' Clearing the local reference releases the COM group object before the method
            ' returns.
            lgrcg = Nothing 'Loose ref to chart group object

        Catch ex As Exception

        End Try

        Return retval

    End Function

#End Region

#End Region

#End Region

End Class
