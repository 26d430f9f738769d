' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel) used by the add-in: cell formats, comments, validation and conditional formats, which keep what is set and draw nothing.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>What a font and a fill share: a colour, and a colour index that must be one Excel takes.</summary>
    Public MustInherit Class CellColor
        ''' <summary>
        ''' Color and ColorIndex are stored apart: setting one leaves the other as it was, unlike
        ''' Excel, where setting Color moves ColorIndex to the nearest palette entry and setting
        ''' ColorIndex changes Color.
        ''' </summary>
        Public Property Color As Object
        Private mColorIndex As Object
        Public Property ColorIndex As Object
            Get
                Return mColorIndex
            End Get
            Set(value As Object)
                mColorIndex = XlErr.PaletteIndex(value)
            End Set
        End Property
    End Class

    Public Class Font
        Inherits CellColor
        ''' <summary>
        ''' Each property here reads Nothing until it is set, unlike Excel, which reports the font
        ''' the cell actually has, such as its name and size.
        ''' </summary>
        Public Property Background As Object
        Public Property Bold As Object
        Public Property FontStyle As Object
        Public Property Italic As Object
        Public Property Name As Object
        Public Property OutlineFont As Object
        Public Property Shadow As Object
        Public Property Size As Object
        Public Property Strikethrough As Object
        Public Property Subscript As Object
        Public Property Superscript As Object
        Public Property TintAndShade As Object
        Public Property Underline As Object
    End Class

    Public Class Interior
        Inherits CellColor
        Public ReadOnly Property Gradient As Object = New LinearGradient
        Public Property Pattern As Object
        Public Property PatternColorIndex As Object
        Public Property PatternTintAndShade As Object
        Public Property TintAndShade As Object
    End Class

    Public Class Border
        Public Property Color As Object
        Public Property ColorIndex As Object
        Public Property LineStyle As Object
        Public Property Weight As Object
    End Class

    ''' <summary>One Border kept per edge (XlBordersIndex).</summary>
    Public Class Borders
        Private ReadOnly mEdges As New Dictionary(Of Integer, Border)
        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                If Not mEdges.ContainsKey(Index) Then mEdges(Index) = New Border
                Return mEdges(Index)
            End Get
        End Property
    End Class

    ''' <summary>A cell comment: its text, visibility and the box (Shape) it is drawn in.</summary>
    Public Class Comment
        Private ReadOnly mCell As Range
        Private mText As String = ""

        Friend Sub New(cell As Range)
            mCell = cell
        End Sub

        Public ReadOnly Property Parent As Range
            Get
                Return mCell
            End Get
        End Property
        Public Property Visible As Boolean
        Public ReadOnly Property Shape As New Shape With {.Width = 96, .Height = 55.5}
        ''' <summary>Sets the text (from Start, replacing it unless Overwrite is False) and returns it.</summary>
        Public Function Text(Optional NewText As Object = Nothing, Optional Start As Object = Nothing, Optional Overwrite As Object = Nothing) As String
            If Not XlErr.IsMissing(NewText) Then
                Dim at = If(XlErr.IsMissing(Start), 1, CInt(Start))
                Dim head = mText.Substring(0, Math.Min(at - 1, mText.Length))
                ' When Start is given but Overwrite is left out, the Else branch replaces the text
                ' from Start to the end, unlike Excel, where leaving out Overwrite inserts NewText
                ' at Start.
                If XlErr.IsMissing(Start) Then
                    mText = CStr(NewText)
                ElseIf Not XlErr.IsMissing(Overwrite) AndAlso Not CBool(Overwrite) Then
                    mText = head & CStr(NewText) & mText.Substring(head.Length)
                Else
                    mText = head & CStr(NewText)
                End If
            End If
            Return mText
        End Function
        Public Sub Delete()
            mCell.ClearComments()
        End Sub
    End Class

    ''' <summary>A drawn object: a comment's box or an embedded chart's frame.</summary>
    Public Class Shape
        Friend mChartObject As ChartObject
        Public Property Name As String
        Public Property Left As Object
        Public Property Top As Object
        Public Property Width As Object
        Public Property Height As Object
        Public ReadOnly Property OLEFormat As New OLEFormat
        Public ReadOnly Property HasChart As Microsoft.Office.Core.MsoTriState
            Get
                Return If(mChartObject Is Nothing, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue)
            End Get
        End Property
        Public ReadOnly Property Chart As Chart
            Get
                If mChartObject Is Nothing Then Throw XlErr.Fail()
                Return mChartObject.Chart
            End Get
        End Property
        ''' <summary>
        ''' Only a chart frame is removed, so Delete on a comment's box does nothing, unlike Excel,
        ''' where the comment's shape is removed.
        ''' </summary>
        Public Sub Delete()
            If mChartObject IsNot Nothing Then mChartObject.Delete()
        End Sub
    End Class

    Public Class OLEFormat
        Public ReadOnly Property [Object] As Object = New OLEFormatObject
    End Class

    ''' <summary>The object inside a shape, as the add-in reaches it late-bound: its Line and the Line of its cells.</summary>
    Public Class OLEFormatObject
        Private ReadOnly mCells As New Dictionary(Of String, OLEFormatObject)
        Public ReadOnly Property Line As New OLEFormatObjectLine
        Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As OLEFormatObject
            Get
                Dim k = RowIndex & "," & ColumnIndex
                If Not mCells.ContainsKey(k) Then mCells(k) = New OLEFormatObject
                Return mCells(k)
            End Get
        End Property
    End Class

    Public Class OLEFormatObjectLine
        Public Property Weight As Object
    End Class

    ''' <summary>The drawn objects of a sheet: the frames of its embedded charts.</summary>
    Public Class Shapes
        Implements IEnumerable
        Private ReadOnly mSheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            mSheet = sheet
        End Sub

        ''' <summary>
        ''' Only embedded chart frames are counted and listed, and comment boxes are left out,
        ''' unlike Excel, whose Shapes also holds a sheet's comment shapes.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return mSheet.mChartObjects.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Shape
            Get
                Return DirectCast(mSheet.ChartObjects(Index), ChartObject).mShape
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mSheet.mChartObjects.Select(Function(o) o.mShape).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>Data validation of a range: what Add was given and the settings made after it.</summary>
    Public Class Validation
        Friend mAdded As Boolean
        ''' <summary>
        ''' Before Add, these read zero or an empty string, unlike Excel, which raises an error when
        ''' the range has no validation.
        ''' </summary>
        Public ReadOnly Property Type As Integer
        Public ReadOnly Property AlertStyle As Integer
        Public ReadOnly Property [Operator] As Integer
        Public ReadOnly Property Formula1 As String
        Public ReadOnly Property Formula2 As String
        Public Property IgnoreBlank As Boolean = True
        Public Property InCellDropdown As Boolean = True
        Public Property InputTitle As String = ""
        Public Property ErrorTitle As String = ""
        Public Property InputMessage As String = ""
        Public Property ErrorMessage As String = ""
        Public Property ShowInput As Boolean = True
        Public Property ShowError As Boolean = True

        ''' <summary>A range that has a validation already refuses another one until Delete, as in Excel.</summary>
        Public Sub Add(Type As Integer, Optional AlertStyle As Object = Nothing, Optional [Operator] As Object = Nothing, Optional Formula1 As Object = Nothing, Optional Formula2 As Object = Nothing)
            If mAdded Then Throw XlErr.Fail()
            _Type = Type
            _AlertStyle = If(XlErr.IsMissing(AlertStyle), 1, CInt(AlertStyle))
            _Operator = If(XlErr.IsMissing([Operator]), 1, CInt([Operator]))
            _Formula1 = If(XlErr.IsMissing(Formula1), "", CStr(Formula1))
            _Formula2 = If(XlErr.IsMissing(Formula2), "", CStr(Formula2))
            mAdded = True
        End Sub
        Public Sub Delete()
            mAdded = False
            _Type = 0 : _Formula1 = "" : _Formula2 = ""
            IgnoreBlank = True : InCellDropdown = True : ShowInput = True : ShowError = True
            InputTitle = "" : ErrorTitle = "" : InputMessage = "" : ErrorMessage = ""
        End Sub
    End Class

    ''' <summary>The conditional formats of a range, in priority order.</summary>
    Public Class FormatConditions
        Implements IEnumerable
        Friend ReadOnly mList As New List(Of Object)

        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Dim i = CInt(Index)
                If i < 1 OrElse i > mList.Count Then Throw XlErr.Fail()
                Return mList(i - 1)
            End Get
        End Property
        Public Function Add(Type As Integer, Optional [Operator] As Object = Nothing, Optional Formula1 As Object = Nothing, Optional Formula2 As Object = Nothing, Optional [String] As Object = Nothing, Optional TextOperator As Object = Nothing, Optional DateOperator As Object = Nothing, Optional ScopeType As Object = Nothing) As Object
            ' DateOperator and ScopeType are accepted but dropped, unlike Excel, which applies
            ' them to the new condition.
            Dim c As New FormatCondition(Me) With {.Type = Type, .Operator = [Operator], .Formula1 = Formula1, .Formula2 = Formula2, .Text = [String], .TextOperator = TextOperator}
            mList.Add(c)
            Return c
        End Function
        Public Function AddDatabar() As Object
            Dim c As New Databar(Me)
            mList.Add(c)
            Return c
        End Function
        Public Function AddColorScale(ColorScaleType As Integer) As Object
            ' Any count is accepted and builds that many criteria, including zero, unlike Excel,
            ' which accepts only 2 or 3.
            Dim c As New ColorScale(Me, ColorScaleType)
            mList.Add(c)
            Return c
        End Function
        Public Sub Delete()
            mList.Clear()
        End Sub
        Friend Sub MoveFirst(c As Object)
            mList.Remove(c)
            mList.Insert(0, c)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.ToList().GetEnumerator()
        End Function
    End Class

    Public Class FormatCondition
        Private ReadOnly mOwner As FormatConditions
        Friend Sub New(owner As FormatConditions)
            mOwner = owner
        End Sub
        Public Property Type As Integer
        Public Property [Operator] As Object
        Public Property Formula1 As Object
        Public Property Formula2 As Object
        Public Property Text As Object
        Public Property TextOperator As Object
        Public Property StopIfTrue As Boolean
        Public ReadOnly Property Interior As New Interior
        Public ReadOnly Property Font As New Font
        Public Sub SetFirstPriority()
            mOwner.MoveFirst(Me)
        End Sub
        Public Sub Delete()
            mOwner.mList.Remove(Me)
        End Sub
    End Class

    Public Class Databar
        Private ReadOnly mOwner As FormatConditions
        Friend Sub New(owner As FormatConditions)
            mOwner = owner
        End Sub
        Public Property ShowValue As Boolean = True
        Public ReadOnly Property MinPoint As New ConditionValue With {.Type = XlConditionValueTypes.xlConditionValueLowestValue}
        Public ReadOnly Property MaxPoint As New ConditionValue With {.Type = XlConditionValueTypes.xlConditionValueHighestValue}
        Public ReadOnly Property BarColor As Object = New FormatColor
        Public Property BarFillType As Integer
        Public Property Direction As Integer
        Public ReadOnly Property NegativeBarFormat As New NegativeBarFormat
        Public ReadOnly Property BarBorder As New DataBarBorder
        Public Property AxisPosition As Integer
        Public ReadOnly Property AxisColor As Object = New FormatColor
        Public Sub SetFirstPriority()
            mOwner.MoveFirst(Me)
        End Sub
        Public Sub Delete()
            mOwner.mList.Remove(Me)
        End Sub
    End Class

    Public Class ColorScale
        Private ReadOnly mOwner As FormatConditions
        Friend Sub New(owner As FormatConditions, points As Integer)
            mOwner = owner
            ColorScaleCriteria = New ColorScaleCriteria(points)
        End Sub
        Public ReadOnly Property ColorScaleCriteria As ColorScaleCriteria
        Public Sub SetFirstPriority()
            mOwner.MoveFirst(Me)
        End Sub
        Public Sub Delete()
            mOwner.mList.Remove(Me)
        End Sub
    End Class

    Public Class ColorScaleCriteria
        Private ReadOnly mList As New List(Of ColorScaleCriterion)
        Friend Sub New(points As Integer)
            For i = 1 To points
                mList.Add(New ColorScaleCriterion)
            Next
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As ColorScaleCriterion
            Get
                Return mList(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class ColorScaleCriterion
        Public Property Type As Object
        Public Property Value As Object
        Public ReadOnly Property FormatColor As New FormatColor
    End Class

    Public Class ConditionValue
        Public Property Type As Integer
        Public Property Value As Object
        Public Sub Modify(newtype As Integer, Optional newvalue As Object = Nothing)
            Type = newtype
            Value = If(XlErr.IsMissing(newvalue), Nothing, newvalue)
        End Sub
    End Class

    Public Class FormatColor
        Public Property Color As Object
        Public Property ThemeColor As Object
        Public Property TintAndShade As Object
    End Class

    Public Class DataBarBorder
        Public Property Type As Integer
        Public ReadOnly Property Color As Object = New FormatColor
    End Class

    Public Class NegativeBarFormat
        Public Property ColorType As Integer
        Public Property BorderColorType As Integer
        Public ReadOnly Property Color As Object = New FormatColor
        Public ReadOnly Property BorderColor As Object = New FormatColor
    End Class

    Public Class LinearGradient
        Public Property Degree As Double
        Public ReadOnly Property ColorStops As New ColorStops
    End Class

    Public Class ColorStops
        Implements IEnumerable
        Private ReadOnly mList As New List(Of ColorStop)
        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As ColorStop
            Get
                Return mList(CInt(Index) - 1)
            End Get
        End Property
        Public Function Add(Position As Double) As ColorStop
            Dim s As New ColorStop With {.Position = Position}
            mList.Add(s)
            Return s
        End Function
        Public Sub Clear()
            mList.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class ColorStop
        Public Property Position As Double
        Public Property Color As Object
        Public Property ThemeColor As Object
        Public Property TintAndShade As Object
    End Class

End Namespace
