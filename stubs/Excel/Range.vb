' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel) used by the add-in: ranges and A1 addresses.

Namespace Microsoft.Office.Interop.Excel

    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    ''' <summary>A rectangle of cells on a worksheet; Rows and Columns give the same rectangle counted by rows or by columns.</summary>
    Public Class Range
        Implements IEnumerable
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Friend ReadOnly Kind As RangeKind

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional kind As RangeKind = RangeKind.Cells)
            If r1 < 1 OrElse c1 < 1 OrElse r2 > Worksheet.MaxRows OrElse c2 > Worksheet.MaxColumns Then Throw XlErr.Fail()
            Me.Sheet = sheet
            Me.R1 = Math.Min(r1, r2) : Me.R2 = Math.Max(r1, r2)
            Me.C1 = Math.Min(c1, c2) : Me.C2 = Math.Max(c1, c2)
            Me.Kind = kind
        End Sub

        Friend Function Contains(row As Integer, column As Integer) As Boolean
            Return row >= R1 AndAlso row <= R2 AndAlso column >= C1 AndAlso column <= C2
        End Function
        Private ReadOnly Property RowCount As Integer
            Get
                Return R2 - R1 + 1
            End Get
        End Property
        Private ReadOnly Property ColumnCount As Integer
            Get
                Return C2 - C1 + 1
            End Get
        End Property

#Region "Where"
        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Sheet
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return Sheet
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return Sheet.Application
            End Get
        End Property
        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property
        ''' <summary>Cells, or rows of a Rows range, or columns of a Columns range.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Select Case Kind
                    Case RangeKind.Rows : Return RowCount
                    Case RangeKind.Columns : Return ColumnCount
                End Select
                Return CInt(CLng(RowCount) * ColumnCount)
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2)
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeKind.Rows)
            End Get
        End Property
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeKind.Columns)
            End Get
        End Property
        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, R1, 1, R2, Worksheet.MaxColumns, RangeKind.Rows)
            End Get
        End Property
        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, C1, Worksheet.MaxRows, C2, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>Item(row, column) relative to the top-left cell (a column may be given by letters); Item(i) is the i-th cell, row or column.</summary>
        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Dim i = CInt(RowIndex)
                If XlErr.IsMissing(ColumnIndex) Then
                    Select Case Kind
                        Case RangeKind.Rows : Return New Range(Sheet, R1 + i - 1, C1, R1 + i - 1, C2, RangeKind.Rows)
                        Case RangeKind.Columns : Return New Range(Sheet, R1, C1 + i - 1, R2, C1 + i - 1, RangeKind.Columns)
                    End Select
                    Return New Range(Sheet, R1 + (i - 1) \ ColumnCount, C1 + (i - 1) Mod ColumnCount, R1 + (i - 1) \ ColumnCount, C1 + (i - 1) Mod ColumnCount)
                End If
                Dim c = If(TypeOf ColumnIndex Is String AndAlso Not IsNumeric(ColumnIndex), Addresses.ColumnNumber(CStr(ColumnIndex)), CInt(ColumnIndex))
                Return New Range(Sheet, R1 + i - 1, C1 + c - 1, R1 + i - 1, C1 + c - 1)
            End Get
        End Property
        Public ReadOnly Property Offset(Optional RowOffset As Object = Nothing, Optional ColumnOffset As Object = Nothing) As Range
            Get
                Dim dr = If(XlErr.IsMissing(RowOffset), 0, CInt(RowOffset)), dc = If(XlErr.IsMissing(ColumnOffset), 0, CInt(ColumnOffset))
                Return New Range(Sheet, R1 + dr, C1 + dc, R2 + dr, C2 + dc)
            End Get
        End Property
        Public ReadOnly Property Resize(Optional RowSize As Object = Nothing, Optional ColumnSize As Object = Nothing) As Range
            Get
                Dim rs = If(XlErr.IsMissing(RowSize), RowCount, CInt(RowSize)), cs = If(XlErr.IsMissing(ColumnSize), ColumnCount, CInt(ColumnSize))
                If rs < 1 OrElse cs < 1 Then Throw XlErr.Fail()
                Return New Range(Sheet, R1, C1, R1 + rs - 1, C1 + cs - 1)
            End Get
        End Property

        ''' <summary>As Ctrl+arrow from the top-left cell: to the edge of a filled block, else to the next filled cell, else to the sheet's edge.</summary>
        Public ReadOnly Property [End](Direction As XlDirection) As Range
            Get
                Dim dr = 0, dc = 0
                Select Case Direction
                    Case XlDirection.xlDown : dr = 1
                    Case XlDirection.xlUp : dr = -1
                    Case XlDirection.xlToRight : dc = 1
                    Case XlDirection.xlToLeft : dc = -1
                    Case Else : Throw XlErr.Fail()
                End Select
                Dim r = R1, c = C1
                Dim inside = Function(rr As Integer, cc As Integer) rr >= 1 AndAlso rr <= Worksheet.MaxRows AndAlso cc >= 1 AndAlso cc <= Worksheet.MaxColumns
                If Sheet.Filled(r, c) AndAlso inside(r + dr, c + dc) AndAlso Sheet.Filled(r + dr, c + dc) Then
                    While inside(r + dr, c + dc) AndAlso Sheet.Filled(r + dr, c + dc)
                        r += dr : c += dc
                    End While
                Else
                    While inside(r + dr, c + dc)
                        r += dr : c += dc
                        If Sheet.Filled(r, c) Then Exit While
                    End While
                End If
                Return New Range(Sheet, r, c, r, c)
            End Get
        End Property

        ''' <summary>The rectangle of filled cells around this range, bounded by empty rows and columns.</summary>
        Public ReadOnly Property CurrentRegion As Range
            Get
                Dim t = R1, l = C1, b = R2, rt = C2
                Dim rowFilled = Function(r As Integer, ca As Integer, cb As Integer)
                                    If r < 1 OrElse r > Worksheet.MaxRows Then Return False
                                    For c = Math.Max(ca, 1) To Math.Min(cb, Worksheet.MaxColumns)
                                        If Sheet.Filled(r, c) Then Return True
                                    Next
                                    Return False
                                End Function
                Dim colFilled = Function(c As Integer, ra As Integer, rb As Integer)
                                    If c < 1 OrElse c > Worksheet.MaxColumns Then Return False
                                    For r = Math.Max(ra, 1) To Math.Min(rb, Worksheet.MaxRows)
                                        If Sheet.Filled(r, c) Then Return True
                                    Next
                                    Return False
                                End Function
                Dim grown = True
                While grown
                    grown = False
                    If rowFilled(t - 1, l - 1, rt + 1) Then t -= 1 : grown = True
                    If rowFilled(b + 1, l - 1, rt + 1) Then b += 1 : grown = True
                    If colFilled(l - 1, t - 1, b + 1) Then l -= 1 : grown = True
                    If colFilled(rt + 1, t - 1, b + 1) Then rt += 1 : grown = True
                End While
                ' Trim empty outer rows and columns of the starting range, as Excel does.
                While t < b AndAlso Not rowFilled(t, l, rt) : t += 1 : End While
                While b > t AndAlso Not rowFilled(b, l, rt) : b -= 1 : End While
                While l < rt AndAlso Not colFilled(l, t, b) : l += 1 : End While
                While rt > l AndAlso Not colFilled(rt, t, b) : rt -= 1 : End While
                Return New Range(Sheet, t, l, b, rt)
            End Get
        End Property

        ''' <summary>xlCellTypeLastCell (11): the bottom-right cell of the used range.</summary>
        Public Function SpecialCells(Type As Integer, Optional Value As Object = Nothing) As Range
            ' This stub handles only xlCellTypeLastCell and throws for any other type. Excel also
            ' supports types such as constants, formulas, blanks and visible cells.
            If Type <> 11 Then Throw XlErr.Fail()
            Dim used = Sheet.UsedRange
            Return New Range(Sheet, used.R2, used.C2, used.R2, used.C2)
        End Function

        ''' <summary>The first filled cell after (or before) After whose text matches What (wildcards * and ?), by rows or by columns, wrapping around; Nothing when none does.</summary>
        Public Function Find(What As Object, Optional After As Object = Nothing, Optional LookIn As Object = Nothing, Optional LookAt As Object = Nothing, Optional SearchOrder As Object = Nothing, Optional SearchDirection As Object = Nothing, Optional MatchCase As Object = Nothing, Optional MatchByte As Object = Nothing, Optional SearchFormat As Object = Nothing) As Range
            ' Excel remembers LookIn, LookAt, SearchOrder and MatchByte from the previous search
            ' when they are omitted. This stub does not: a missing argument always means by rows,
            ' forward, part match and case-insensitive. MatchByte and SearchFormat are ignored.
            Dim byColumns = Not XlErr.IsMissing(SearchOrder) AndAlso CInt(SearchOrder) = 2
            Dim previous = Not XlErr.IsMissing(SearchDirection) AndAlso CInt(SearchDirection) = 2
            Dim whole = Not XlErr.IsMissing(LookAt) AndAlso CInt(LookAt) = 1
            Dim caseSensitive = Not XlErr.IsMissing(MatchCase) AndAlso CBool(MatchCase)
            Dim pattern As New System.Text.StringBuilder
            ' Only "#" and "[" are bracketed for Like, so "*" and "?" in What act as wildcards. A
            ' "~" is matched as a literal character, whereas Excel reads "~*", "~?" and "~~" as
            ' escapes for the literal characters.
            For Each ch In CStr(What)
                pattern.Append(If(ch = "#"c OrElse ch = "["c, "[" & ch & "]", CStr(ch)))
            Next
            Dim p = If(whole, pattern.ToString(), "*" & pattern.ToString() & "*")
            If Not caseSensitive Then p = p.ToLowerInvariant()
            Dim order = Function(k As Long) As Long
                            Dim r = k \ Worksheet.MaxColumns, c = k Mod Worksheet.MaxColumns
                            Return If(byColumns, c * Worksheet.MaxRows + r, k)
                        End Function
            Dim found As New List(Of Long)
            For Each k In Sheet.KeysIn(R1, C1, R2, C2)
                ' LookIn is ignored: each cell is matched on its displayed text. In Excel,
                ' xlFormulas matches the formula text and xlValues the shown value.
                Dim text = CellText(CInt(k \ Worksheet.MaxColumns), CInt(k Mod Worksheet.MaxColumns) + 1)
                If Not caseSensitive Then text = text.ToLowerInvariant()
                If text Like p Then found.Add(k)
            Next
            If found.Count = 0 Then Return Nothing
            found.Sort(Function(a, b) order(a).CompareTo(order(b)))
            Dim start = If(TypeOf After Is Range, DirectCast(After, Range), New Range(Sheet, R1, C1, R1, C1))
            Dim startKey = order(Worksheet.Key(start.R1, start.C1))
            Dim pick = If(previous, found.LastOrDefault(Function(k) order(k) < startKey), found.FirstOrDefault(Function(k) order(k) > startKey))
            If pick = 0 Then pick = If(previous, found.Last(), found.First())
            Dim pr = CInt(pick \ Worksheet.MaxColumns), pc = CInt(pick Mod Worksheet.MaxColumns) + 1
            Return New Range(Sheet, pr, pc, pr, pc)
        End Function
#End Region

#Region "Address"
        ''' <summary>"$A$1", "$A$1:$B$2", "$A:$A", "$1:$1" (or R1C1 style); External adds "[Book]Sheet!".</summary>
        Public ReadOnly Property Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True, Optional ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1, Optional External As Object = False, Optional RelativeTo As Object = Nothing) As String
            Get
                Dim rowAbs = XlErr.IsMissing(RowAbsolute) OrElse CBool(RowAbsolute)
                Dim colAbs = XlErr.IsMissing(ColumnAbsolute) OrElse CBool(ColumnAbsolute)
                Dim wholeColumns = R1 = 1 AndAlso R2 = Worksheet.MaxRows AndAlso Not (C1 = 1 AndAlso C2 = Worksheet.MaxColumns)
                Dim wholeRows = C1 = 1 AndAlso C2 = Worksheet.MaxColumns
                Dim text As String
                If ReferenceStyle = XlReferenceStyle.xlR1C1 Then
                    Dim baseCell = If(TypeOf RelativeTo Is Range, DirectCast(RelativeTo, Range), New Range(Sheet, 1, 1, 1, 1))
                    Dim rr = Function(r As Integer) "R" & If(rowAbs, CStr(r), If(r = baseCell.R1, "", "[" & (r - baseCell.R1) & "]"))
                    Dim cc = Function(c As Integer) "C" & If(colAbs, CStr(c), If(c = baseCell.C1, "", "[" & (c - baseCell.C1) & "]"))
                    If wholeRows Then
                        text = rr(R1) & If(R2 <> R1, ":" & rr(R2), "")
                    ElseIf wholeColumns Then
                        text = cc(C1) & If(C2 <> C1, ":" & cc(C2), "")
                    Else
                        text = rr(R1) & cc(C1) & If(R2 <> R1 OrElse C2 <> C1, ":" & rr(R2) & cc(C2), "")
                    End If
                Else
                    Dim rp = If(rowAbs, "$", ""), cp = If(colAbs, "$", "")
                    If wholeRows Then
                        text = rp & R1 & ":" & rp & R2
                    ElseIf wholeColumns Then
                        text = cp & Addresses.ColumnName(C1) & ":" & cp & Addresses.ColumnName(C2)
                    Else
                        text = cp & Addresses.ColumnName(C1) & rp & R1 & If(R2 <> R1 OrElse C2 <> C1, ":" & cp & Addresses.ColumnName(C2) & rp & R2, "")
                    End If
                End If
                If Not XlErr.IsMissing(External) AndAlso CBool(External) Then
                    Dim prefix = "[" & CType(Sheet.Parent, Workbook).Name & "]" & Sheet.Name.Replace("'", "''")
                    text = If(Addresses.QuoteSheet(Sheet.Name) = Sheet.Name, prefix, "'" & prefix & "'") & "!" & text
                End If
                Return text
            End Get
        End Property

        ''' <summary>A name for this range in the workbook: setting adds it, reading gives the Name.</summary>
        Public Property Name As Object
            Get
                For Each n As Name In CType(Sheet.Parent, Workbook).Names
                    If n.mTarget.Sheet Is Sheet AndAlso n.mTarget.R1 = R1 AndAlso n.mTarget.C1 = C1 AndAlso n.mTarget.R2 = R2 AndAlso n.mTarget.C2 = C2 Then Return n
                Next
                Throw XlErr.Fail()
            End Get
            Set(value As Object)
                CType(Sheet.Parent, Workbook).Names.Add(value, Me)
            End Set
        End Property

        ''' <summary>Cell1 alone: a Range or an address; with Cell2: the rectangle around both.</summary>
        Friend Shared Function FromArguments(Cell1 As Object, Cell2 As Object, sheet As Worksheet, book As Workbook, sameSheet As Boolean) As Range
            Dim first = If(TypeOf Cell1 Is Range, DirectCast(Cell1, Range), If(TypeOf Cell1 Is String, Parse(CStr(Cell1), sheet, book, True), Nothing))
            If first Is Nothing OrElse (sameSheet AndAlso first.Sheet IsNot sheet) Then Throw XlErr.Fail()
            If XlErr.IsMissing(Cell2) Then Return first
            Dim second = If(TypeOf Cell2 Is Range, DirectCast(Cell2, Range), If(TypeOf Cell2 Is String, Parse(CStr(Cell2), sheet, book, True), Nothing))
            If second Is Nothing OrElse second.Sheet IsNot first.Sheet Then Throw XlErr.Fail()
            Return New Range(first.Sheet, Math.Min(first.R1, second.R1), Math.Min(first.C1, second.C1), Math.Max(first.R2, second.R2), Math.Max(first.C2, second.C2))
        End Function

        Private Shared ReadOnly CellPattern As New Regex("^\$?([A-Z]{1,3})\$?([0-9]{1,7})$", RegexOptions.IgnoreCase)
        Private Shared ReadOnly ColumnPattern As New Regex("^\$?([A-Z]{1,3})$", RegexOptions.IgnoreCase)
        Private Shared ReadOnly RowPattern As New Regex("^\$?([0-9]{1,7})$")
        Private Shared ReadOnly R1C1Pattern As New Regex("^R([0-9]+)C([0-9]+)$", RegexOptions.IgnoreCase)
        ' A sheet name Excel reads without quotes; any other name must be in single quotes.
        Private Shared ReadOnly PlainSheetPattern As New Regex("^(\[[^\]]+\])?[\p{L}_][\p{L}\p{N}_.]*$")

        ''' <summary>Splits "Sheet1!A1" or "'My Sheet'!A1" (an optional leading "=" and "[Book]" dropped) into the sheet and the rest.</summary>
        Private Shared Function SplitSheet(text As String, sheet As Worksheet, book As Workbook, ByRef rest As String) As Worksheet
            Dim s = text.Trim()
            If s.StartsWith("=") Then s = s.Substring(1)
            Dim bang = s.LastIndexOf("!"c)
            rest = s
            If bang < 0 Then Return sheet
            Dim sheetText = s.Substring(0, bang)
            rest = s.Substring(bang + 1)
            If sheetText.StartsWith("'") AndAlso sheetText.EndsWith("'") AndAlso sheetText.Length >= 2 Then
                sheetText = sheetText.Substring(1, sheetText.Length - 2).Replace("''", "'")
            ElseIf Not PlainSheetPattern.IsMatch(sheetText) Then
                Throw XlErr.Fail()
            End If
            If sheetText.StartsWith("[") AndAlso sheetText.Contains("]") Then sheetText = sheetText.Substring(sheetText.IndexOf("]"c) + 1)
            For Each ws As Worksheet In book.Worksheets
                If String.Equals(ws.Name, sheetText, StringComparison.OrdinalIgnoreCase) Then Return ws
            Next
            Throw XlErr.Fail()
        End Function

        ''' <summary>"A1", "$A$1", "A1:C3", "A:A", "1:1", with an optional sheet prefix, or a defined name of the workbook.</summary>
        Friend Shared Function Parse(text As String, sheet As Worksheet, book As Workbook, allowNames As Boolean) As Range
            Dim rest As String = Nothing
            Dim target = SplitSheet(text, sheet, book, rest)
            Dim parts = rest.Split(":"c)
            If parts.Length = 1 AndAlso CellPattern.IsMatch(parts(0)) Then
                Dim m = CellPattern.Match(parts(0))
                Dim r = CInt(m.Groups(2).Value), c = Addresses.ColumnNumber(m.Groups(1).Value)
                If target IsNot Nothing AndAlso c <= Worksheet.MaxColumns Then Return New Range(target, r, c, r, c)
            ElseIf parts.Length = 2 Then
                Dim a = CellPattern.Match(parts(0)), b = CellPattern.Match(parts(1))
                If target IsNot Nothing AndAlso a.Success AndAlso b.Success Then
                    Return New Range(target, CInt(a.Groups(2).Value), Addresses.ColumnNumber(a.Groups(1).Value), CInt(b.Groups(2).Value), Addresses.ColumnNumber(b.Groups(1).Value))
                End If
                a = ColumnPattern.Match(parts(0)) : b = ColumnPattern.Match(parts(1))
                If target IsNot Nothing AndAlso a.Success AndAlso b.Success Then
                    Return New Range(target, 1, Addresses.ColumnNumber(a.Groups(1).Value), Worksheet.MaxRows, Addresses.ColumnNumber(b.Groups(1).Value), RangeKind.Columns)
                End If
                a = RowPattern.Match(parts(0)) : b = RowPattern.Match(parts(1))
                If target IsNot Nothing AndAlso a.Success AndAlso b.Success AndAlso CInt(a.Groups(1).Value) >= 1 Then
                    Return New Range(target, CInt(a.Groups(1).Value), 1, CInt(b.Groups(1).Value), Worksheet.MaxColumns, RangeKind.Rows)
                End If
            ElseIf parts.Length = 1 AndAlso allowNames AndAlso book IsNot Nothing AndAlso Not rest.Contains("!") Then
                Dim n = book.Names.Find(rest)
                If n IsNot Nothing AndAlso (target Is sheet OrElse target Is Nothing) Then Return n.mTarget
            End If
            Throw XlErr.Fail()
        End Function

        ''' <summary>"=Sheet1!R1C1" or "=Sheet1!R1C1:R2C2" (absolute R1C1 references).</summary>
        Friend Shared Function ParseR1C1(text As String, sheet As Worksheet, book As Workbook) As Range
            Dim rest As String = Nothing
            Dim target = SplitSheet(text, sheet, book, rest)
            Dim parts = rest.Split(":"c)
            Dim a = R1C1Pattern.Match(parts(0)), b = R1C1Pattern.Match(parts(parts.Length - 1))
            If target Is Nothing OrElse parts.Length > 2 OrElse Not a.Success OrElse Not b.Success Then Throw XlErr.Fail()
            Return New Range(target, CInt(a.Groups(1).Value), CInt(a.Groups(2).Value), CInt(b.Groups(1).Value), CInt(b.Groups(2).Value))
        End Function
#End Region

#Region "Values"
        ''' <summary>One cell: its value; several: a 1-based Object(,) array. Setting a scalar fills every cell, an array fills from the top-left.</summary>
        Public Property Value(Optional RangeValueDataType As Object = Nothing) As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return Sheet.GetValue(R1, C1)
                Dim result = DirectCast(Array.CreateInstance(GetType(Object), {RowCount, ColumnCount}, {1, 1}), Object(,))
                For Each k In Sheet.KeysIn(R1, C1, R2, C2)
                    Dim r = CInt(k \ Worksheet.MaxColumns), c = CInt(k Mod Worksheet.MaxColumns) + 1
                    result(r - R1 + 1, c - C1 + 1) = Sheet.mCells(k)
                Next
                Return result
            End Get
            Set(value As Object)
                If TypeOf value Is Range Then value = DirectCast(value, Range).Value
                If TypeOf value Is Array AndAlso DirectCast(value, Array).Rank <= 2 Then
                    Dim a = DirectCast(value, Array)
                    Dim rows = If(a.Rank = 2, a.GetLength(0), 1), cols = If(a.Rank = 2, a.GetLength(1), a.GetLength(0))
                    ' Only cells covered by both the array and the range are written, and the
                    ' other cells keep their old values. Excel fills range cells beyond a
                    ' two-dimensional array with #N/A, and it writes a one-dimensional array into
                    ' every row of a multi-row range.
                    For r = 0 To Math.Min(rows, RowCount) - 1
                        For c = 0 To Math.Min(cols, ColumnCount) - 1
                            Sheet.SetValue(R1 + r, C1 + c, If(a.Rank = 2, a.GetValue(a.GetLowerBound(0) + r, a.GetLowerBound(1) + c), a.GetValue(a.GetLowerBound(0) + c)))
                        Next
                    Next
                    Return
                End If
                For r = R1 To R2
                    For c = C1 To C2
                        Sheet.SetValue(r, c, value)
                    Next
                Next
            End Set
        End Property
        ''' <summary>As Value, with dates as their serial numbers.</summary>
        Public Property Value2 As Object
            Get
                Dim v = Value
                If TypeOf v Is Date Then Return CDate(v).ToOADate()
                If TypeOf v Is Object(,) Then
                    Dim a = DirectCast(v, Object(,))
                    For r = 1 To a.GetUpperBound(0)
                        For c = 1 To a.GetUpperBound(1)
                            If TypeOf a(r, c) Is Date Then a(r, c) = CDate(a(r, c)).ToOADate()
                        Next
                    Next
                End If
                Return v
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property
        ''' <summary>The text kept in the cell; a formula ("=...") is kept as written and not calculated.</summary>
        Public Property Formula As Object
            Get
                Dim v = Value
                If TypeOf v Is Object(,) Then
                    Dim a = DirectCast(v, Object(,))
                    For r = 1 To a.GetUpperBound(0)
                        For c = 1 To a.GetUpperBound(1)
                            a(r, c) = If(a(r, c) Is Nothing, "", Convert.ToString(a(r, c), CultureInfo.InvariantCulture))
                        Next
                    Next
                    Return a
                End If
                Return If(v Is Nothing, "", Convert.ToString(v, CultureInfo.InvariantCulture))
            End Get
            Set(value As Object)
                ' The formula text is stored as the cell's value, so Value and Text on this cell
                ' return the "=..." string itself. Excel returns the calculated result.
                Me.Value = value
            End Set
        End Property
        ''' <summary>The top-left cell's value as its number format shows it.</summary>
        Public ReadOnly Property Text As Object
            Get
                ' Excel gives Null for a multi-cell range whose cells show different text. This
                ' stub always returns the top-left cell's text.
                Return CellText(R1, C1)
            End Get
        End Property
        Private Function CellText(row As Integer, column As Integer) As String
            Return Addresses.FormatValue(Sheet.GetValue(row, column), Sheet.NumberFormatOf(row, column))
        End Function
        Public Property NumberFormat As Object
            Get
                ' Excel gives Null when the cells of the range have different number formats. This
                ' stub always returns the top-left cell's format.
                Return Sheet.NumberFormatOf(R1, C1)
            End Get
            Set(value As Object)
                Sheet.mNumberFormats.Add(New KeyValuePair(Of Range, String)(Cells, CStr(value)))
            End Set
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim items As New List(Of Range)
            For i = 1 To Count
                items.Add(DirectCast(Item(i), Range))
            Next
            Return items.GetEnumerator()
        End Function
#End Region

#Region "Clear and copy"
        Public Sub ClearContents()
            For Each k In Sheet.KeysIn(R1, C1, R2, C2)
                Sheet.mCells.Remove(k)
            Next
        End Sub
        Public Sub ClearFormats()
            Sheet.mNumberFormats.RemoveAll(Function(f) f.Key.Inside(Me))
            Sheet.mNumberFormats.Add(New KeyValuePair(Of Range, String)(Cells, "General"))
            For Each k In Sheet.mStyles.Where(Function(s) s.Value.Area.Inside(Me)).Select(Function(s) s.Key).ToList()
                Sheet.mStyles.Remove(k)
            Next
            Sheet.mMerges.RemoveAll(Function(m) m.Inside(Me))
        End Sub
        Public Sub ClearComments()
            For Each k In Sheet.mComments.Keys.ToList()
                If Contains(CInt(k \ Worksheet.MaxColumns), CInt(k Mod Worksheet.MaxColumns) + 1) Then Sheet.mComments.Remove(k)
            Next
        End Sub
        Public Sub Clear()
            ClearContents()
            ClearFormats()
            ClearComments()
        End Sub
        Friend Function Inside(other As Range) As Boolean
            Return R1 >= other.R1 AndAlso R2 <= other.R2 AndAlso C1 >= other.C1 AndAlso C2 <= other.C2
        End Function

        ''' <summary>Copies values and formats to Destination's top-left cell; without Destination, to the clipboard for PasteSpecial.</summary>
        Public Sub Copy(Optional Destination As Object = Nothing)
            If XlErr.IsMissing(Destination) Then
                Sheet.Application.mClipboard = Me
                Return
            End If
            Dim target = DirectCast(Destination, Range)
            CopyTo(target, True, True)
        End Sub
        ''' <summary>Pastes the clipboard here: everything (xlPasteAll), values (xlPasteValues) or formats (xlPasteFormats).</summary>
        Public Sub PasteSpecial(Optional Paste As Object = Nothing, Optional Operation As Object = Nothing, Optional SkipBlanks As Object = Nothing, Optional Transpose As Object = Nothing)
            Dim source = Sheet.Application.mClipboard
            If source Is Nothing Then Throw XlErr.Fail()
            Dim what = If(XlErr.IsMissing(Paste), -4104, CInt(Paste))
            ' Operation, SkipBlanks and Transpose are ignored. A Paste type other than xlPasteAll,
            ' xlPasteValues or xlPasteFormats (xlPasteFormulas, for example) copies nothing here,
            ' while Excel pastes the requested part.
            source.CopyTo(Me, what = -4104 OrElse what = -4163, what = -4104 OrElse what = XlPasteType.xlPasteFormats)
        End Sub
        Private Sub CopyTo(target As Range, values As Boolean, formats As Boolean)
            Dim dr = target.R1 - R1, dc = target.C1 - C1
            If R2 + dr > Worksheet.MaxRows OrElse C2 + dc > Worksheet.MaxColumns Then Throw XlErr.Fail()
            If values Then
                Dim copied = Sheet.KeysIn(R1, C1, R2, C2).ToDictionary(Function(k) k, Function(k) Sheet.mCells(k))
                Call New Range(target.Sheet, R1 + dr, C1 + dc, R2 + dr, C2 + dc).ClearContents()
                For Each kv In copied
                    target.Sheet.SetValue(CInt(kv.Key \ Worksheet.MaxColumns) + dr, CInt(kv.Key Mod Worksheet.MaxColumns) + 1 + dc, kv.Value)
                Next
            End If
            ' Merged blocks, comments and number formats or styles that only partly overlap the
            ' source are not carried over. Excel's Copy brings merges and comments along with the
            ' formats.
            If formats Then
                For Each f In Sheet.mNumberFormats.ToList()
                    Dim part = f.Key.Intersect(Me)
                    If part IsNot Nothing Then target.Sheet.mNumberFormats.Add(New KeyValuePair(Of Range, String)(New Range(target.Sheet, part.R1 + dr, part.C1 + dc, part.R2 + dr, part.C2 + dc), f.Value))
                Next
                For Each s In Sheet.mStyles.Values.Where(Function(st) st.Area.Inside(Me)).ToList()
                    Dim copy = target.Sheet.Style(New Range(target.Sheet, s.Area.R1 + dr, s.Area.C1 + dc, s.Area.R2 + dr, s.Area.C2 + dc), True)
                    For Each p In s.Props
                        copy.Props(p.Key) = p.Value
                    Next
                Next
            End If
        End Sub
        Private Function Intersect(other As Range) As Range
            Dim t = Math.Max(R1, other.R1), b = Math.Min(R2, other.R2), l = Math.Max(C1, other.C1), r = Math.Min(C2, other.C2)
            If t > b OrElse l > r Then Return Nothing
            Return New Range(Sheet, t, l, b, r)
        End Function

        ''' <summary>As in Excel, a range can be selected only on the active sheet.</summary>
        Public Sub [Select]()
            ' Excel also makes this range the selection and moves the active cell. This stub keeps
            ' no selection and only checks the sheet.
            If Application.ActiveSheet IsNot Sheet Then Throw XlErr.Fail()
        End Sub
        Public Sub Activate()
            Sheet.Activate()
        End Sub
        ''' <summary>
        ''' Empty body: no column width or row height changes. Width and Height stay at their fixed
        ''' sizes.
        ''' </summary>
        Public Sub AutoFit()
        End Sub
#End Region

#Region "Formats"
        Private Function Prop(name As String) As Object
            Dim s = Sheet.Style(Me, False)
            Dim v As Object = Nothing
            If s IsNot Nothing Then s.Props.TryGetValue(name, v)
            Return v
        End Function
        Private Sub SetProp(name As String, value As Object)
            Sheet.Style(Me, True).Props(name) = value
        End Sub
        Public Property HorizontalAlignment As Object
            Get
                Return Prop(NameOf(HorizontalAlignment))
            End Get
            Set(value As Object)
                SetProp(NameOf(HorizontalAlignment), value)
            End Set
        End Property
        Public Property VerticalAlignment As Object
            Get
                Return Prop(NameOf(VerticalAlignment))
            End Get
            Set(value As Object)
                SetProp(NameOf(VerticalAlignment), value)
            End Set
        End Property
        Public Property WrapText As Object
            Get
                Return Prop(NameOf(WrapText))
            End Get
            Set(value As Object)
                SetProp(NameOf(WrapText), value)
            End Set
        End Property
        Public Property Orientation As Object
            Get
                Return Prop(NameOf(Orientation))
            End Get
            Set(value As Object)
                SetProp(NameOf(Orientation), value)
            End Set
        End Property
        Public Property AddIndent As Object
            Get
                Return Prop(NameOf(AddIndent))
            End Get
            Set(value As Object)
                SetProp(NameOf(AddIndent), value)
            End Set
        End Property
        Public Property IndentLevel As Object
            Get
                Return Prop(NameOf(IndentLevel))
            End Get
            Set(value As Object)
                SetProp(NameOf(IndentLevel), value)
            End Set
        End Property
        Public Property ShrinkToFit As Object
            Get
                Return Prop(NameOf(ShrinkToFit))
            End Get
            Set(value As Object)
                SetProp(NameOf(ShrinkToFit), value)
            End Set
        End Property
        Public Property Hidden As Object
            Get
                Return CBool(If(Prop(NameOf(Hidden)), False))
            End Get
            Set(value As Object)
                SetProp(NameOf(Hidden), value)
            End Set
        End Property
        ''' <summary>Outlines the rows or columns one level deeper.</summary>
        Public Function Group(Optional Start As Object = Nothing, Optional [End] As Object = Nothing, Optional By As Object = Nothing, Optional Periods As Object = Nothing) As Object
            SetProp("OutlineLevel", CInt(If(Prop("OutlineLevel"), 1)) + 1)
            Return True
        End Function
        Public Property ReadingOrder As Integer
            Get
                Return CInt(If(Prop(NameOf(ReadingOrder)), Constants.xlContext))
            End Get
            Set(value As Integer)
                SetProp(NameOf(ReadingOrder), value)
            End Set
        End Property
        ''' <summary>Merged blocks are kept; MergeArea is the block holding the top-left cell, or that cell.</summary>
        Public Property MergeCells As Object
            Get
                ' Only a merged block with exactly these bounds returns True. In Excel, a range
                ' lying wholly inside a merged block, such as a single cell of it, returns True,
                ' and a range that covers merged and unmerged cells returns Null.
                Return Sheet.mMerges.Exists(Function(m) m.R1 = R1 AndAlso m.C1 = C1 AndAlso m.R2 = R2 AndAlso m.C2 = C2)
            End Get
            Set(value As Object)
                If CBool(value) Then
                    ' Cell values are left as they are, and overlapping blocks are not joined.
                    ' Excel keeps only the upper-left value of a merged block and clears the other
                    ' cells.
                    Sheet.mMerges.Add(Cells)
                Else
                    UnMerge()
                End If
            End Set
        End Property
        Public ReadOnly Property MergeArea As Range
            Get
                Dim m = Sheet.mMerges.Find(Function(x) x.Contains(R1, C1))
                Return If(m, New Range(Sheet, R1, C1, R1, C1))
            End Get
        End Property
        Public Sub UnMerge()
            Sheet.mMerges.RemoveAll(Function(m) m.Intersect(Me) IsNot Nothing)
        End Sub

        Public ReadOnly Property Font As Font
            Get
                Return Sheet.Style(Me, True).Font
            End Get
        End Property
        Public ReadOnly Property Interior As Interior
            Get
                Return Sheet.Style(Me, True).Interior
            End Get
        End Property
        Public ReadOnly Property Borders As Borders
            Get
                Return Sheet.Style(Me, True).Borders
            End Get
        End Property
        Public ReadOnly Property FormatConditions As FormatConditions
            Get
                Return Sheet.Style(Me, True).FormatConditions
            End Get
        End Property
        ''' <summary>The validation set on this range, or on the latest range that holds it.</summary>
        Public ReadOnly Property Validation As Validation
            Get
                Dim own = Sheet.Style(Me, True)
                If own.Validation IsNot Nothing AndAlso own.Validation.mAdded Then Return own.Validation
                Dim outer = Sheet.mStyles.Values.LastOrDefault(Function(s) s IsNot own AndAlso s.Validation IsNot Nothing AndAlso s.Validation.mAdded AndAlso Inside(s.Area))
                If outer IsNot Nothing Then Return outer.Validation
                If own.Validation Is Nothing Then own.Validation = New Validation
                Return own.Validation
            End Get
        End Property

        Public ReadOnly Property Comment As Comment
            Get
                Dim c As Comment = Nothing
                Sheet.mComments.TryGetValue(Worksheet.Key(R1, C1), c)
                Return c
            End Get
        End Property
        ''' <summary>Adds a comment to the top-left cell; a cell that has one already refuses, as in Excel.</summary>
        Public Function AddComment(Optional Text As Object = Nothing) As Comment
            Dim k = Worksheet.Key(R1, C1)
            If Sheet.mComments.ContainsKey(k) Then Throw XlErr.Fail()
            Dim c As New Comment(Me)
            If Not XlErr.IsMissing(Text) Then c.Text(CStr(Text))
            Sheet.mComments(k) = c
            Return c
        End Function

        ' Positions in points: columns 48 points wide, rows 15 points high (Excel's standard sizes).
        Public ReadOnly Property Left As Object
            Get
                Return (C1 - 1) * 48.0
            End Get
        End Property
        Public ReadOnly Property Top As Object
            Get
                Return (R1 - 1) * 15.0
            End Get
        End Property
        Public ReadOnly Property Width As Object
            Get
                Return ColumnCount * 48.0
            End Get
        End Property
        Public ReadOnly Property Height As Object
            Get
                Return RowCount * 15.0
            End Get
        End Property
#End Region
    End Class

    ''' <summary>A1 column letters, sheet-name quoting, defined-name rules and cell text.</summary>
    Friend Module Addresses
        Friend Function ColumnName(column As Integer) As String
            Dim s = ""
            While column > 0
                s = ChrW(AscW("A"c) + (column - 1) Mod 26) & s
                column = (column - 1) \ 26
            End While
            Return s
        End Function
        Friend Function ColumnNumber(letters As String) As Integer
            Dim n = 0
            For Each ch In letters.ToUpperInvariant()
                If ch < "A"c OrElse ch > "Z"c Then Throw XlErr.Fail()
                n = n * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            If n < 1 OrElse n > Worksheet.MaxColumns Then Throw XlErr.Fail()
            Return n
        End Function
        Friend Function QuoteSheet(name As String) As String
            If Regex.IsMatch(name, "^[A-Za-z_][A-Za-z0-9_.]*$") AndAlso Not LooksLikeCell(name) Then Return name
            Return "'" & name.Replace("'", "''") & "'"
        End Function
        Private Function LooksLikeCell(text As String) As Boolean
            Return Regex.IsMatch(text, "^[A-Za-z]{1,3}[0-9]+$") OrElse Regex.IsMatch(text, "^[RrCc]([0-9]*|[Rr]?[0-9]*[Cc][0-9]*)$")
        End Function
        ''' <summary>A defined name: a letter, "_" or "\" first, then letters, digits, "_", "." or "\"; not a cell reference.</summary>
        Friend Function IsValidName(text As String) As Boolean
            Return Regex.IsMatch(text, "^[A-Za-z_\\][A-Za-z0-9_.\\]*$") AndAlso Not LooksLikeCell(text) AndAlso text.Length <= 255
        End Function

        ''' <summary>A value as a cell with this number format shows it ("General": numbers in up to 15 digits, dates in the short date form).</summary>
        Friend Function FormatValue(v As Object, format As String) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is String Then Return CStr(v)
            If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
            Dim general = String.IsNullOrEmpty(format) OrElse format.Equals("General", StringComparison.OrdinalIgnoreCase) OrElse format = "@"
            Dim isDateFormat = Not general AndAlso Regex.IsMatch(Regex.Replace(format, """[^""]*""|\\.|\[[^\]]*\]", ""), "[dmyhs]", RegexOptions.IgnoreCase)
            If TypeOf v Is Date Then
                Dim d = CDate(v)
                If general OrElse Not isDateFormat Then Return d.ToString(If(d.TimeOfDay.Ticks = 0, "d", "g"), CultureInfo.CurrentCulture)
                Return d.ToString(DateFormat(format), CultureInfo.CurrentCulture)
            End If
            Dim x = CDbl(v)
            If general Then Return x.ToString("G15", CultureInfo.CurrentCulture)
            If isDateFormat Then Return DateTime.FromOADate(x).ToString(DateFormat(format), CultureInfo.CurrentCulture)
            Return x.ToString(format, CultureInfo.CurrentCulture)
        End Function
        ''' <summary>Excel's date codes as .NET's: "m" is a month unless it follows an hour or comes before seconds; AM/PM is "tt".</summary>
        Private Function DateFormat(format As String) As String
            Dim ampm = format.IndexOf("AM/PM", StringComparison.OrdinalIgnoreCase) >= 0
            Dim f = Regex.Replace(format, "AM/PM", "tt", RegexOptions.IgnoreCase)
            Dim result As New System.Text.StringBuilder
            Dim lastCode = ""
            Dim i = 0
            While i < f.Length
                Dim ch = Char.ToLowerInvariant(f(i))
                Dim run = 1
                While i + run < f.Length AndAlso Char.ToLowerInvariant(f(i + run)) = ch AndAlso "ymdhs".IndexOf(ch) >= 0
                    run += 1
                End While
                Dim token = f.Substring(i, run)
                Select Case ch
                    Case "m"c
                        Dim nextCode = Regex.Match(f.Substring(i + run), "[a-zA-Z]").Value.ToLowerInvariant()
                        token = If(run <= 2 AndAlso (lastCode = "h" OrElse nextCode = "s"), New String("m"c, run), New String("M"c, run))
                        lastCode = "m"
                    Case "h"c
                        token = New String(If(ampm, "h"c, "H"c), run) : lastCode = "h"
                    Case "y"c, "d"c, "s"c
                        token = token.ToLowerInvariant() : lastCode = CStr(ch)
                End Select
                result.Append(token)
                i += run
            End While
            Return If(result.Length = 1, "%" & result.ToString(), result.ToString())
        End Function
    End Module

End Namespace
