' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel) used by the add-in: the worksheet and its cells.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>A worksheet of 1,048,576 rows by 16,384 columns whose cells are kept sparsely.</summary>
    Public Class Worksheet
        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxColumns As Integer = 16384
        Private ReadOnly mBook As Workbook
        Private mName As String
        Friend ReadOnly mCells As New Dictionary(Of Long, Object)
        Friend ReadOnly mComments As New Dictionary(Of Long, Comment)
        Friend ReadOnly mStyles As New Dictionary(Of String, RangeStyle)
        Friend ReadOnly mNumberFormats As New List(Of KeyValuePair(Of Range, String))
        Friend ReadOnly mMerges As New List(Of Range)
        Friend ReadOnly mChartObjects As New List(Of ChartObject)

        Friend Sub New(book As Workbook, sheetName As String)
            mBook = book
            mName = sheetName
        End Sub

        ''' <summary>Excel's rules: 1 to 31 characters, none of : \ / ? * [ ], not starting or ending with ', unique in the workbook.</summary>
        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) OrElse value.Length > 31 OrElse value.IndexOfAny(":\/?*[]".ToCharArray()) >= 0 OrElse value.StartsWith("'") OrElse value.EndsWith("'") Then Throw XlErr.Fail()
                For Each s In mBook.mSheets
                    If s IsNot Me AndAlso String.Equals(Sheets.SheetName(s), value, StringComparison.OrdinalIgnoreCase) Then Throw XlErr.Fail()
                Next
                mName = value
            End Set
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return mBook.mSheets.IndexOf(Me) + 1
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return mBook
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return mBook.Application
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Return Excel.Range.FromArguments(Cell1, Cell2, Me, mBook, True)
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns)
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns, RangeKind.Rows)
            End Get
        End Property
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns, RangeKind.Columns)
            End Get
        End Property
        ''' <summary>The rectangle around every filled cell ($A$1 on an empty sheet).</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                ' Only cells holding values count here, unlike Excel, whose UsedRange also takes
                ' in cells that carry nothing but formatting.
                If mCells.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Dim r1 = MaxRows, c1 = MaxColumns, r2 = 1, c2 = 1
                For Each k In mCells.Keys
                    Dim r = CInt(k \ MaxColumns), c = CInt(k Mod MaxColumns) + 1
                    r1 = Math.Min(r1, r) : r2 = Math.Max(r2, r) : c1 = Math.Min(c1, c) : c2 = Math.Max(c2, c)
                Next
                Return New Range(Me, r1, c1, r2, c2)
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property
        ''' <summary>The embedded charts: the collection, or one of them by 1-based position or name.</summary>
        Public Function ChartObjects(Optional Index As Object = Nothing) As Object
            Dim all As New ChartObjects(Me)
            If XlErr.IsMissing(Index) Then Return all
            Return all(Index)
        End Function

        Public Sub Activate()
            mBook.mActiveSheet = Me
            mBook.Activate()
        End Sub
        Public Sub [Select](Optional Replace As Object = Nothing)
            ' Replace is ignored and the sheet is only activated, unlike Excel, where Replace set
            ' to False adds the sheet to the sheets already selected.
            Activate()
        End Sub
        ''' <summary>Removes the sheet; the last visible sheet of a workbook cannot go.</summary>
        Public Sub Delete()
            ' Only a workbook with a single worksheet is refused, whereas Excel refuses whenever
            ' no other visible sheet would remain, including when the other sheets are hidden.
            If mBook.Worksheets.Count = 1 Then Throw XlErr.Fail()
            Dim i = mBook.mSheets.IndexOf(Me)
            ' No confirmation is asked, unlike Excel, which can prompt before deleting unless
            ' Application.DisplayAlerts is False.
            mBook.mSheets.Remove(Me)
            If mBook.mActiveSheet Is Me Then mBook.mActiveSheet = mBook.mSheets(Math.Min(i, mBook.mSheets.Count - 1))
        End Sub

        Friend Shared Function Key(row As Integer, column As Integer) As Long
            Return CLng(row) * MaxColumns + column - 1
        End Function
        Friend Function GetValue(row As Integer, column As Integer) As Object
            Dim v As Object = Nothing
            mCells.TryGetValue(Key(row, column), v)
            Return v
        End Function
        Friend Function Filled(row As Integer, column As Integer) As Boolean
            Return mCells.ContainsKey(Key(row, column))
        End Function
        ''' <summary>Numbers are kept as Double, as Excel keeps them; Nothing or "" empties the cell.</summary>
        Friend Sub SetValue(row As Integer, column As Integer, value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull OrElse (TypeOf value Is String AndAlso CStr(value).Length = 0) Then
                mCells.Remove(Key(row, column))
                Return
            End If
            If TypeOf value Is Byte OrElse TypeOf value Is Short OrElse TypeOf value Is Integer OrElse TypeOf value Is Long OrElse TypeOf value Is Single OrElse TypeOf value Is Decimal Then value = CDbl(value)
            If TypeOf value Is Char Then value = CStr(value)
            mCells(Key(row, column)) = value
        End Sub
        ''' <summary>The filled cells inside a rectangle, as (row, column) keys.</summary>
        Friend Function KeysIn(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer) As List(Of Long)
            Dim result As New List(Of Long)
            If CLng(r2 - r1 + 1) * (c2 - c1 + 1) < mCells.Count Then
                For r = r1 To r2
                    For c = c1 To c2
                        If mCells.ContainsKey(Key(r, c)) Then result.Add(Key(r, c))
                    Next
                Next
                Return result
            End If
            For Each k In mCells.Keys
                Dim r = CInt(k \ MaxColumns), c = CInt(k Mod MaxColumns) + 1
                If r >= r1 AndAlso r <= r2 AndAlso c >= c1 AndAlso c <= c2 Then result.Add(k)
            Next
            Return result
        End Function
        Friend Function NumberFormatOf(row As Integer, column As Integer) As String
            For i = mNumberFormats.Count - 1 To 0 Step -1
                If mNumberFormats(i).Key.Contains(row, column) Then Return mNumberFormats(i).Value
            Next
            Return "General"
        End Function
        ''' <summary>The formats kept for exactly this rectangle (created when asked to).</summary>
        Friend Function Style(area As Range, create As Boolean) As RangeStyle
            ' Formats are found only by the exact rectangle they were set on, unlike Excel, which
            ' keeps them per cell, so a format set on A1:B2 is not seen when A1 alone is asked
            ' for.
            Dim k = area.R1 & "," & area.C1 & "," & area.R2 & "," & area.C2
            Dim s As RangeStyle = Nothing
            If Not mStyles.TryGetValue(k, s) AndAlso create Then
                s = New RangeStyle(area)
                mStyles(k) = s
            End If
            Return s
        End Function
    End Class

    ''' <summary>What was set on a rectangle of cells: alignment and other plain settings, font, fill, borders, conditions, validation.</summary>
    Friend Class RangeStyle
        Friend ReadOnly Area As Range
        Friend ReadOnly Props As New Dictionary(Of String, Object)
        Friend ReadOnly Font As New Font
        Friend ReadOnly Interior As New Interior
        Friend ReadOnly Borders As New Borders
        Friend ReadOnly FormatConditions As New FormatConditions
        Friend Validation As Validation

        Friend Sub New(r As Range)
            Area = r
        End Sub
    End Class

End Namespace
