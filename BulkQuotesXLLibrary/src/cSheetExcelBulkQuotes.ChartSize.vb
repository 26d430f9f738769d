' Adds a styled trendline to an Excel chart and supplies chart dimensions and font sizes by
' timeframe. AddTrendline attaches the trendline to a series chosen by how many series the chart
' holds, then calls TrimLegendEntries to shorten the legend. For polynomial trendlines projected
' forward, it widens the value axis so the projected curve has room, and writes the new bounds
' back to the caller. The size and font functions give timeframe 1 larger values and every other
' timeframe the smaller defaults.
Imports System.Drawing
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Partial Public Class cSheetExcelBulkQuotes

  ''' <summary>
  ''' Every argument is ByRef, so the caller's miny and maxy hold the widened bounds after a forward
  ''' polynomial projection. The caller's other arguments are not reassigned here.
  ''' </summary>
  Private Shared Sub AddTrendline(ByRef chart As Microsoft.Office.Interop.Excel.Chart, _
                        ByRef maxLegendEntries As Integer, _
                        ByRef miny As Double, ByRef maxy As Double, _
                        ByRef proiezione_type As Integer, _
                        ByRef Order As Integer, _
                        ByRef period As Integer, _
                        ByRef forward As Integer)
    Dim oTrendLine As Microsoft.Office.Interop.Excel.Trendline

    'trendline
    If chart.SeriesCollection.Count >= 4 Then
      ' The fourth series is preferred, then the third, then the first. If the preferred slot
      ' returns Nothing, the first series is used instead.
      If Not chart.SeriesCollection(4) Is Nothing Then
        oTrendLine = chart.SeriesCollection(4).Trendlines.Add
      Else
        oTrendLine = chart.SeriesCollection(1).Trendlines.Add
      End If
    ElseIf chart.SeriesCollection.Count >= 3 Then
      If Not chart.SeriesCollection(3) Is Nothing Then
        oTrendLine = chart.SeriesCollection(3).Trendlines.Add
      Else
        oTrendLine = chart.SeriesCollection(1).Trendlines.Add
      End If
    Else
      oTrendLine = chart.SeriesCollection(1).Trendlines.Add
    End If

    With oTrendLine
      .Type = proiezione_type
      ' Forward, Order and Period are set only when positive, so zero or negative values leave
      ' Excel's own defaults in place.
      If forward > 0 Then .Forward = forward

      If Order > 0 Then .Order = Order

      If period > 0 Then .Period = period

      'setting della linea
      With .Format.Line
        .ForeColor.RGB = RGB(255, 0, 0)
        .DashStyle = MsoLineDashStyle.msoLineSolid
        .Weight = 1.25
      End With

      'setting della shadow
      With .Format.Shadow
        .Type = MsoShadowType.msoShadow28
        .Visible = True
        .Style = MsoShadowStyle.msoShadowStyleOuterShadow
        .Blur = 4
        .OffsetX = 2.12131476
        .OffsetY = 2.12132645
        .RotateWithShape = MsoTriState.msoFalse
        .ForeColor.RGB = RGB(0, 0, 0)
        .Transparency = 0.6
        .Size = 100
      End With
    End With

    'aggiorna legend
    TrimLegendEntries(chart, maxLegendEntries)

    ' Higher polynomial orders get a wider margin: 0.6/1.4 for order 6 down to 0.95/1.05 for order
    ' 2. Each factor is chosen by sign so the bound always moves outward, away from the data. For
    ' example, with order 6, miny 100 becomes 60 and maxy 200 becomes 280. With miny -50 it
    ' becomes -70, and with maxy -10 it becomes -6.
    If forward > 0 And proiezione_type = Excel.XlTrendlineType.xlPolynomial Then
      If (Order = 6) Then
        If (miny > 0) Then
          miny = (miny * 0.6)
        Else
          miny = (miny * 1.4)
        End If
        If (maxy > 0) Then
          maxy = (maxy * 1.4)
        Else
          maxy = (maxy * 0.6)
        End If
      ElseIf (Order = 5) Then
        If (miny > 0) Then
          miny = (miny * 0.7)
        Else
          miny = (miny * 1.3)
        End If
        If (maxy > 0) Then
          maxy = (maxy * 1.3)
        Else
          maxy = (maxy * 0.7)
        End If
      ElseIf (Order = 4) Then
        If (miny > 0) Then
          miny = (miny * 0.8)
        Else
          miny = (miny * 1.2)
        End If
        If (maxy > 0) Then
          maxy = (maxy * 1.2)
        Else
          maxy = (maxy * 0.8)
        End If
      ElseIf (Order = 3) Then
        If (miny > 0) Then
          miny = (miny * 0.85)
        Else
          miny = (miny * 1.15)
        End If
        If (maxy > 0) Then
          maxy = (maxy * 1.15)
        Else
          maxy = (maxy * 0.85)
        End If
      ElseIf (Order = 2) Then
        If (miny > 0) Then
          miny = (miny * 0.95)
        Else
          miny = (miny * 1.05)
        End If
        If (maxy > 0) Then
          maxy = (maxy * 1.05)
        Else
          maxy = (maxy * 0.95)
        End If
      End If

      ' For orders outside 2 to 6 the bounds are not scaled, but they are still applied to the
      ' primary value axis as fixed minimum and maximum.
      With chart
        With .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
          .MinimumScale = miny
          .MaximumScale = maxy
        End With
      End With
    End If
  End Sub

  ''' <summary>
  ''' Timeframe 1 returns the larger size. Timeframe 0 and any unlisted value fall to the same
  ''' smaller default.
  ''' </summary>
  Private Shared Function GetTitleFontSize(ByRef mTimeframe As Integer) As Integer
    Select Case mTimeframe
      Case 0
        GetTitleFontSize = 12
      Case 1
        GetTitleFontSize = 16
      Case Else
        GetTitleFontSize = 12
    End Select
  End Function

  Private Shared Function chart_width(ByRef mTimeframe As Integer) As Double
    Select Case mTimeframe
      Case 0
        chart_width = 370
      Case 1
        chart_width = 600
      Case Else
        chart_width = 370
    End Select
  End Function

  Private Shared Function chart_height(ByRef mTimeframe As Integer) As Double
    Select Case mTimeframe
      Case 0
        chart_height = 210
      Case 1
        chart_height = 280
      Case Else
        chart_height = 210
    End Select
  End Function

  Private Shared Function GetChartFontSize(ByRef mTimeframe As Integer) As Integer
    Select Case mTimeframe
      Case 0
        GetChartFontSize = 10
      Case 1
        GetChartFontSize = 12
      Case Else
        GetChartFontSize = 10
    End Select
  End Function

  ''' <summary>
  ''' Errors from the legend are caught and ignored, so a chart without a legend does not stop the
  ''' caller. Nothing is assigned as a return value. A limit of zero or less disables trimming.
  ''' </summary>
  Private Shared Function TrimLegendEntries(ByRef chart As Microsoft.Office.Interop.Excel.Chart, ByVal maxLegendEntries As Integer) As Object
    Dim i As Integer
    Try
      With chart.Legend
        If maxLegendEntries > 0 Then
          If .LegendEntries().Count > maxLegendEntries Then
            ' The loop runs downward because each delete shifts the indexes of later entries. It
            ' stops at Count - 1, so once the limit is exceeded only the last entry remains.
            For i = .LegendEntries().Count - 1 To 1 Step -1
              .LegendEntries(i).Delete()
            Next
          End If
        End If
      End With
    Catch ex As Exception
    End Try
  End Function

End Class
