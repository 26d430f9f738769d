' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel) used by the add-in: charts, which keep what is set on them and draw nothing.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>A chart: a chart sheet of a workbook, or embedded in a worksheet through a ChartObject.</summary>
    Public Class _Chart
        Private ReadOnly mApp As Application
        Friend mParent As Object
        Private ReadOnly mAxes As New Dictionary(Of String, Axis)
        Private ReadOnly mGroups As New Dictionary(Of Integer, ChartGroup)
        Private mTitle As ChartTitle
        Friend ReadOnly mSeries As New SeriesCollection(Me)

        Friend Sub New(app As Application, parent As Object, chartName As String)
            mApp = app
            mParent = parent
            Name = chartName
            ChartArea = New ChartArea(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return mApp
            End Get
        End Property
        ''' <summary>The workbook of a chart sheet, the ChartObject of an embedded chart.</summary>
        Public ReadOnly Property Parent As Object
            Get
                Return mParent
            End Get
        End Property
        Public Property Name As String
        Public Property ChartType As XlChartType = XlChartType.xlColumnClustered
        Public Property HasLegend As Boolean = True
        Public Property HasTitle As Boolean
        Public ReadOnly Property ChartArea As ChartArea
        Public ReadOnly Property PlotArea As New PlotArea
        Public ReadOnly Property Legend As New Legend(Me)
        Public ReadOnly Property ChartTitle As ChartTitle
            Get
                If mTitle Is Nothing Then mTitle = New ChartTitle
                Return mTitle
            End Get
        End Property
        ''' <summary>One Axis kept per (type, group).</summary>
        Public Function Axes(Optional Type As Object = Nothing, Optional AxisGroup As Object = Nothing) As Object
            ' Without Type Excel returns the Axes collection, but this stub gives a single Axis
            ' stored under type 0; an axis is also made on first request for any type or group,
            ' where Excel fails for an axis the chart lacks, such as a value axis on a pie.
            Dim k = CInt(Type) & "," & If(XlErr.IsMissing(AxisGroup), 1, CInt(AxisGroup))
            If Not mAxes.ContainsKey(k) Then mAxes(k) = New Axis
            Return mAxes(k)
        End Function
        ''' <summary>The collection without Index, else a Series by 1-based position or name.</summary>
        Public Function SeriesCollection(Optional Index As Object = Nothing) As Object
            If XlErr.IsMissing(Index) Then Return mSeries
            Return mSeries(Index)
        End Function
        ''' <summary>One ChartGroup kept per 1-based index.</summary>
        Public Function ChartGroups(Optional Index As Object = Nothing) As Object
            ' Without Index Excel returns the ChartGroups collection, but this stub gives group 1;
            ' any index makes a new group on demand instead of failing as Excel does past the
            ' chart's groups.
            Dim i = If(XlErr.IsMissing(Index), 1, CInt(Index))
            If Not mGroups.ContainsKey(i) Then mGroups(i) = New ChartGroup
            Return mGroups(i)
        End Function
        ''' <summary>xlLocationAsObject: the chart moves onto the named worksheet as an embedded chart and is the active chart.</summary>
        Public Function Location(Where As XlChartLocation, Optional Name As Object = Nothing) As Chart
            ' Excel also moves a chart to a new chart sheet with xlLocationAsNewSheet; this stub
            ' fails for anything but xlLocationAsObject, and the new frame is always placed at 0,0
            ' with size 360 by 216.
            If Where <> XlChartLocation.xlLocationAsObject Then Throw XlErr.Fail()
            Dim book As Workbook = If(TypeOf mParent Is Workbook, DirectCast(mParent, Workbook), DirectCast(DirectCast(DirectCast(mParent, ChartObject).Parent, Worksheet).Parent, Workbook))
            Dim sheet = DirectCast(book.Worksheets(CStr(Name)), Worksheet)
            If TypeOf mParent Is Workbook Then
                book.mSheets.Remove(Me)
                If book.mActiveSheet Is Me Then book.mActiveSheet = sheet
            Else
                DirectCast(mParent, ChartObject).Delete()
            End If
            Dim holder As New ChartObject(sheet, 0, 0, 360, 216, Me)
            mParent = holder
            mApp.mActiveChart = DirectCast(Me, Chart)
            Return DirectCast(Me, Chart)
        End Function
        ''' <summary>
        ''' Nothing is drawn or selected in this stub, so Refresh and Deselect do nothing, where
        ''' Excel redraws the chart or clears its selection.
        ''' </summary>
        Public Sub Refresh()
        End Sub
        Public Sub Deselect()
        End Sub
    End Class

    Public Class Chart
        Inherits _Chart
        Friend Sub New(app As Application, parent As Object, chartName As String)
            MyBase.New(app, parent, chartName)
        End Sub
    End Class

    Public Class ChartGroup
        Public Property VaryByCategories As Boolean
        Public Property HasUpDownBars As Boolean
        Public Property GapWidth As Integer = 150
    End Class

    ''' <summary>The frame of an embedded chart on a worksheet.</summary>
    Public Class ChartObject
        Private ReadOnly mSheet As Worksheet
        Friend ReadOnly mShape As New Shape

        Friend Sub New(sheet As Worksheet, left As Double, top As Double, width As Double, height As Double, Optional chart As Chart = Nothing)
            mSheet = sheet
            Me.Left = left : Me.Top = top : Me.Width = width : Me.Height = height
            Name = "Chart " & (sheet.mChartObjects.Count + 1)
            Me.Chart = If(chart, New Chart(sheet.Application, Me, sheet.Name & " " & Name))
            mShape.mChartObject = Me
            mShape.Name = Name
            sheet.mChartObjects.Add(Me)
        End Sub

        Public ReadOnly Property Chart As Chart
        Public ReadOnly Property Parent As Object
            Get
                Return mSheet
            End Get
        End Property
        Public Property Name As String
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property Placement As Object
        Public ReadOnly Property Index As Integer
            Get
                Return mSheet.mChartObjects.IndexOf(Me) + 1
            End Get
        End Property
        Public Sub Delete()
            mSheet.mChartObjects.Remove(Me)
        End Sub
    End Class

    Public Class ChartObjects
        Implements IEnumerable
        Private ReadOnly mSheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            mSheet = sheet
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mSheet.mChartObjects.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    Dim o = mSheet.mChartObjects.Find(Function(c) String.Equals(c.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If o Is Nothing Then Throw XlErr.Fail()
                    Return o
                End If
                Dim i = CInt(Index)
                If i < 1 OrElse i > mSheet.mChartObjects.Count Then Throw XlErr.Fail()
                Return mSheet.mChartObjects(i - 1)
            End Get
        End Property
        Public Function Add(Left As Double, Top As Double, Width As Double, Height As Double) As ChartObject
            Return New ChartObject(mSheet, Left, Top, Width, Height)
        End Function
        Public Sub Delete()
            mSheet.mChartObjects.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mSheet.mChartObjects.ToList().GetEnumerator()
        End Function
    End Class

    Public Class ChartArea
        Friend Sub New(chart As _Chart)
            Parent = chart
        End Sub
        Public ReadOnly Property Parent As Object
        Public ReadOnly Property Format As New ChartFormat
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double = 360
        Public Property Height As Double = 216
    End Class

    Public Class ChartFormat
        Public ReadOnly Property Fill As New FillFormat
        Public ReadOnly Property Line As New LineFormat
        Public ReadOnly Property Shadow As New ShadowFormat
    End Class

    Public Class FillFormat
        Public ReadOnly Property ForeColor As New ColorFormat
        Public Property Transparency As Single
        Public Property Visible As Object
        Public Property Type As Integer
        ''' <summary>A solid fill (msoFillSolid).</summary>
        Public Sub Solid()
            Type = 1
        End Sub
    End Class

    Public Class LineFormat
        Public Property DashStyle As Object
        Public ReadOnly Property ForeColor As New ColorFormat
        Public Property Style As Object
        Public Property Transparency As Single
        Public Property Visible As Object
        Public Property Weight As Single
    End Class

    Public Class ShadowFormat
        Public Property Blur As Single
        Public ReadOnly Property ForeColor As New ColorFormat
        Public Property OffsetX As Single
        Public Property OffsetY As Single
        Public Property RotateWithShape As Object
        Public Property Size As Single
        Public Property Style As Object
        Public Property Transparency As Single
        Public Property Type As Object
        Public Property Visible As Object
    End Class

    Public Class ColorFormat
        Public Property Brightness As Single
        Public Property ObjectThemeColor As Object
        Public Property RGB As Integer
        Public Property TintAndShade As Single
    End Class

    Public Class PlotArea
        Public ReadOnly Property Border As New Border
        Public ReadOnly Property Format As New ChartFormat
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
    End Class

    Public Class ChartTitle
        Public Property AutoScaleFont As Object
        Public ReadOnly Property Font As New Font
        Public Property Left As Double
        Public Property Top As Double
        Public Property Text As String = ""
    End Class

    Public Class Axis
        Public Property AxisBetweenCategories As Boolean
        Public ReadOnly Property AxisTitle As New AxisTitle
        Public Property Crosses As Object
        Public Property DisplayUnit As Object
        Public ReadOnly Property DisplayUnitLabel As New DisplayUnitLabel
        Public Property HasDisplayUnitLabel As Boolean
        Public Property HasMajorGridlines As Boolean
        Public Property HasMinorGridlines As Boolean
        Public Property HasTitle As Boolean
        Public ReadOnly Property MajorGridlines As New Gridlines
        Public Property MajorUnitIsAuto As Boolean = True
        Public Property MaximumScale As Double
        Public Property MaximumScaleIsAuto As Boolean = True
        Public Property MinimumScale As Double
        Public Property MinimumScaleIsAuto As Boolean = True
        Public Property MinorUnitIsAuto As Boolean = True
        Public Property ReversePlotOrder As Boolean
        Public Property ScaleType As Object
        Public ReadOnly Property TickLabels As New TickLabels
        Public Property Width As Double
    End Class

    Public Class AxisTitle
        Public ReadOnly Property Font As New Font
        Public Property Text As String = ""
    End Class

    Public Class TickLabels
        Public Property AutoScaleFont As Object
        Public ReadOnly Property Font As New Font
        Public Property NumberFormat As String = "General"
        Public Property Orientation As Object
    End Class

    Public Class DisplayUnitLabel
        Public ReadOnly Property Font As New Font
        Public Property Left As Double
    End Class

    Public Class Gridlines
        Public ReadOnly Property Border As New Border
    End Class

    Public Class Legend
        Private ReadOnly mChart As _Chart
        Friend Sub New(chart As _Chart)
            mChart = chart
        End Sub
        Public ReadOnly Property Border As New Border
        Public ReadOnly Property Font As New Font
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property Position As Object
        Public Property Shadow As Boolean
        ''' <summary>One entry per series whose entry was not deleted: the collection, or one entry by 1-based position.</summary>
        Public Function LegendEntries(Optional Index As Object = Nothing) As Object
            ' Only series entries are listed; Excel also gives each trendline its own legend
            ' entry, so counts and positions here fall short of Excel's on a chart with
            ' trendlines.
            Dim all As New LegendEntries(mChart.mSeries.mList.Where(Function(s) Not s.mEntry.mDeleted).Select(Function(s) s.mEntry).ToList())
            If XlErr.IsMissing(Index) Then Return all
            Return all(Index)
        End Function
    End Class

    Public Class LegendEntries
        Implements IEnumerable
        Private ReadOnly mList As List(Of LegendEntry)
        Friend Sub New(entries As List(Of LegendEntry))
            mList = entries
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As LegendEntry
            Get
                Dim i = CInt(Index)
                If i < 1 OrElse i > mList.Count Then Throw XlErr.Fail()
                Return mList(i - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class LegendEntry
        Friend mDeleted As Boolean
        Public ReadOnly Property Font As New Font
        Public Sub Delete()
            mDeleted = True
        End Sub
    End Class

    Public Class SeriesCollection
        Implements IEnumerable
        Private ReadOnly mChart As _Chart
        Friend ReadOnly mList As New List(Of Series)
        Friend Sub New(chart As _Chart)
            mChart = chart
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Series
            Get
                If TypeOf Index Is String Then
                    Dim s = mList.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If s Is Nothing Then Throw XlErr.Fail()
                    Return s
                End If
                Dim i = CInt(Index)
                If i < 1 OrElse i > mList.Count Then Throw XlErr.Fail()
                Return mList(i - 1)
            End Get
        End Property
        Public Function NewSeries() As Series
            Dim s As New Series(mChart, Me) With {.Name = "Series" & (mList.Count + 1)}
            mList.Add(s)
            Return s
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A chart series: its name, values and category values (a Range, an address or an array), format and trendlines.</summary>
    Public Class Series
        Private ReadOnly mChart As _Chart
        Private ReadOnly mOwner As SeriesCollection
        Private mValues, mXValues As Object
        Friend ReadOnly mEntry As New LegendEntry
        Private ReadOnly mTrendlines As New Trendlines

        Friend Sub New(chart As _Chart, owner As SeriesCollection)
            mChart = chart
            mOwner = owner
        End Sub

        Public Property Name As String
        Public Property ChartType As Object
        Public ReadOnly Property Format As New ChartFormat
        ''' <summary>Reading gives the values as a 1-based array, as Excel does.</summary>
        Public Property Values As Object
            Get
                Return Flatten(mValues)
            End Get
            Set(value As Object)
                mValues = value
            End Set
        End Property
        Public Property XValues As Object
            Get
                Return Flatten(mXValues)
            End Get
            Set(value As Object)
                mXValues = value
            End Set
        End Property
        Private Function Flatten(source As Object) As Object
            If TypeOf source Is String Then
                Dim book = mChart.Application.ActiveWorkbook
                Try
                    source = Range.Parse(CStr(source), TryCast(book.ActiveSheet, Worksheet), book, True)
                Catch ex As System.Runtime.InteropServices.COMException
                    ' Series formulas may be written in R1C1 style, as Excel accepts.
                    source = Range.ParseR1C1(CStr(source), TryCast(book.ActiveSheet, Worksheet), book)
                End Try
            End If
            If TypeOf source Is Range Then source = DirectCast(source, Range).Value
            If Not TypeOf source Is Array Then Return source
            Dim items = DirectCast(source, Array).Cast(Of Object)().ToArray()
            Dim result = Array.CreateInstance(GetType(Object), {items.Length}, {1})
            For i = 0 To items.Length - 1
                result.SetValue(items(i), i + 1)
            Next
            Return result
        End Function
        Public Function Trendlines(Optional Index As Object = Nothing) As Object
            If XlErr.IsMissing(Index) Then Return mTrendlines
            Return mTrendlines(Index)
        End Function
        Public Sub Delete()
            mOwner.mList.Remove(Me)
        End Sub
    End Class

    Public Class Trendlines
        Implements IEnumerable
        Private ReadOnly mList As New List(Of Trendline)
        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Trendline
            Get
                ' A position outside 1 to Count raises .NET's ArgumentOutOfRangeException here,
                ' where Excel raises a COMException.
                Return mList(CInt(Index) - 1)
            End Get
        End Property
        Public Function Add(Optional Type As Object = Nothing, Optional Order As Object = Nothing, Optional Period As Object = Nothing, Optional Forward As Object = Nothing, Optional Backward As Object = Nothing, Optional Intercept As Object = Nothing, Optional DisplayEquation As Object = Nothing, Optional DisplayRSquared As Object = Nothing, Optional Name As Object = Nothing) As Trendline
            ' Backward, Intercept, DisplayEquation, DisplayRSquared and Name are ignored and not
            ' kept on the trendline, whereas Excel applies each of them.
            Dim t As New Trendline With {.Type = If(XlErr.IsMissing(Type), XlTrendlineType.xlLinear, CInt(Type))}
            If Not XlErr.IsMissing(Order) Then t.Order = CInt(Order)
            If Not XlErr.IsMissing(Period) Then t.Period = CInt(Period)
            If Not XlErr.IsMissing(Forward) Then t.Forward = CDbl(Forward)
            mList.Add(t)
            Return t
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class Trendline
        Public ReadOnly Property Format As New ChartFormat
        Public Property Forward As Double
        Public Property Order As Integer = 2
        Public Property Period As Integer = 2
        Public Property Type As Integer
    End Class

End Namespace
