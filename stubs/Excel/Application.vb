' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel) used by the add-in: the application, workbooks, sheets and names.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>The host's Excel: workbooks, the active workbook and sheet, and what the add-in asks of it.</summary>
    Public Class Application
        ''' <summary>
        ''' Only Application's own fields are kept here; Excel's windows, events and add-ins have no
        ''' counterpart, so any call to them will not compile against this stub.
        ''' </summary>
        Private ReadOnly mWorkbooks As Workbooks
        Friend mActiveWorkbook As Workbook
        Friend mActiveChart As Chart
        Friend mClipboard As Range

        Public Sub New()
            mWorkbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return mWorkbooks
            End Get
        End Property
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return mActiveWorkbook
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Object
            Get
                If mActiveWorkbook Is Nothing Then Return Nothing
                Return mActiveWorkbook.ActiveSheet
            End Get
        End Property
        Public ReadOnly Property ActiveChart As Chart
            Get
                Return mActiveChart
            End Get
        End Property
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveWorkbook.Worksheets
            End Get
        End Property
        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveWorkbook.Sheets
            End Get
        End Property
        Public ReadOnly Property Charts As Sheets
            Get
                Return ActiveWorkbook.Charts
            End Get
        End Property
        Public ReadOnly Property Names As Names
            Get
                Return ActiveWorkbook.Names
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return CType(ActiveSheet, Worksheet).Cells
            End Get
        End Property
        ''' <summary>An address on the active sheet, an address with a sheet prefix, a defined name, or the rectangle around two cells.</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Return Excel.Range.FromArguments(Cell1, Cell2, TryCast(ActiveSheet, Worksheet), ActiveWorkbook, False)
            End Get
        End Property
        Public ReadOnly Property WorksheetFunction As New WorksheetFunction
        ''' <summary>
        ''' Reading gives 1 (xlCopy) whenever a range is held, so this stub never reports xlCut (2)
        ''' as Excel does in cut mode; writing any value, True or False, empties the held range.
        ''' </summary>
        Public Property CutCopyMode As Object
            Get
                Return If(mClipboard Is Nothing, CObj(False), CObj(1))
            End Get
            Set(value As Object)
                mClipboard = Nothing
            End Set
        End Property
        ''' <summary>
        ''' Excel reports the version of the running application; this stub always answers 14.0, so
        ''' code that branches on the version takes the same path every time.
        ''' </summary>
        Public ReadOnly Property Version As String = "14.0"
        ''' <summary>
        ''' Visible, ScreenUpdating and DisplayAlerts are only stored: nothing here is drawn or
        ''' prompts, and no member of these stubs reads them back, while in Excel they change what
        ''' is shown and whether dialogs appear.
        ''' </summary>
        Public Property Visible As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Boolean = True

        Public ReadOnly Property International(Optional Index As Object = Nothing) As Object
            Get
                ' Only xlListSeparator is answered, from the current .NET culture rather than
                ' Excel's settings; every other index, or a missing one (CInt of Nothing is 0),
                ' gives Nothing here, where Excel returns a value for each index.
                If CInt(Index) = XlApplicationInternational.xlListSeparator Then Return CultureInfo.CurrentCulture.TextInfo.ListSeparator
                Return Nothing
            End Get
        End Property

        ''' <summary>No VBA runs here: every macro is one Excel cannot find.</summary>
        Public Function Run(Optional Macro As Object = Nothing, Optional Arg1 As Object = Nothing, Optional Arg2 As Object = Nothing, Optional Arg3 As Object = Nothing, Optional Arg4 As Object = Nothing, Optional Arg5 As Object = Nothing, Optional Arg6 As Object = Nothing, Optional Arg7 As Object = Nothing, Optional Arg8 As Object = Nothing, Optional Arg9 As Object = Nothing, Optional Arg10 As Object = Nothing,
                            Optional Arg11 As Object = Nothing, Optional Arg12 As Object = Nothing, Optional Arg13 As Object = Nothing, Optional Arg14 As Object = Nothing, Optional Arg15 As Object = Nothing, Optional Arg16 As Object = Nothing, Optional Arg17 As Object = Nothing, Optional Arg18 As Object = Nothing, Optional Arg19 As Object = Nothing, Optional Arg20 As Object = Nothing,
                            Optional Arg21 As Object = Nothing, Optional Arg22 As Object = Nothing, Optional Arg23 As Object = Nothing, Optional Arg24 As Object = Nothing, Optional Arg25 As Object = Nothing, Optional Arg26 As Object = Nothing, Optional Arg27 As Object = Nothing, Optional Arg28 As Object = Nothing, Optional Arg29 As Object = Nothing, Optional Arg30 As Object = Nothing) As Object
            Throw New COMException("Cannot run the macro '" & CStr(Macro) & "'. The macro may not be available in this workbook or all macros may be disabled.", XlErr.HResult)
        End Function
    End Class

    ''' <summary>Excel's one error for a bad address, name or argument.</summary>
    Friend Module XlErr
        Friend Const HResult As Integer = &H800A03EC
        Friend Function Fail() As COMException
            Return New COMException("Exception from HRESULT: 0x800A03EC", HResult)
        End Function
        Friend Function IsMissing(o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is System.Reflection.Missing
        End Function
        ''' <summary>A colour index Excel takes: 1 to 56 of the palette, 0, xlNone or xlAutomatic; anything else fails.</summary>
        Friend Function PaletteIndex(value As Object) As Integer
            Dim number As Double
            If TypeOf value Is String Then
                If Not Double.TryParse(CStr(value), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then Throw Fail()
            ElseIf TypeOf value Is IConvertible Then
                number = Convert.ToDouble(value)
            Else
                Throw Fail()
            End If
            If number <> Math.Floor(number) OrElse Not ((number >= 0 AndAlso number <= 56) OrElse number = -4142 OrElse number = -4105) Then Throw Fail()
            Return CInt(number)
        End Function
    End Module

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly mApp As Application
        Private ReadOnly mList As New List(Of Workbook)
        Private mBookCount As Integer

        Friend Sub New(app As Application)
            mApp = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                If TypeOf Index Is String Then
                    For Each wb In mList
                        If String.Equals(wb.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return wb
                    Next
                    Throw XlErr.Fail()
                End If
                Dim i = CInt(Index)
                If i < 1 OrElse i > mList.Count Then Throw XlErr.Fail()
                Return mList(i - 1)
            End Get
        End Property

        ''' <summary>A new workbook "BookN" with one sheet "Sheet1", made active.</summary>
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            ' Template is ignored, so the book always starts with one worksheet, whereas Excel
            ' builds it from a template file or, for an XlWBATemplate value, a single sheet of
            ' that kind.
            mBookCount += 1
            Return AddBook("Book" & mBookCount)
        End Function

        ''' <summary>Opens a file that exists (Windows "\" accepted) as a workbook named after the file; its content is not read.</summary>
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            If Not File.Exists(Filename.Replace("\"c, "/"c)) AndAlso Not File.Exists(Filename) Then
                Throw New COMException("'" & Filename & "' could not be found. Check the spelling of the file name, and verify that the file location is correct.", XlErr.HResult)
            End If
            Return AddBook(Filename.Substring(Filename.LastIndexOfAny({"\"c, "/"c}) + 1))
        End Function

        Private Function AddBook(name As String) As Workbook
            Dim wb As New Workbook(mApp, name)
            mList.Add(wb)
            wb.Activate()
            Return wb
        End Function

        Friend Sub Remove(wb As Workbook)
            mList.Remove(wb)
            If mApp.mActiveWorkbook Is wb Then mApp.mActiveWorkbook = If(mList.Count > 0, mList(mList.Count - 1), Nothing)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly mApp As Application
        Friend ReadOnly mSheets As New List(Of Object)
        Friend mActiveSheet As Object
        Friend mSheetCount As Integer
        Friend mChartCount As Integer
        Private ReadOnly mNames As Names

        Friend Sub New(app As Application, bookName As String)
            mApp = app
            Name = bookName
            mNames = New Names(Me)
            Worksheets.Add()
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Application As Application
            Get
                Return mApp
            End Get
        End Property
        Public ReadOnly Property Parent As Application
            Get
                Return mApp
            End Get
        End Property
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me, GetType(Worksheet))
            End Get
        End Property
        Public ReadOnly Property Charts As Sheets
            Get
                Return New Sheets(Me, GetType(Chart))
            End Get
        End Property
        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me, GetType(Object))
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Object
            Get
                Return mActiveSheet
            End Get
        End Property
        Public ReadOnly Property Names As Names
            Get
                Return mNames
            End Get
        End Property
        Public Property Saved As Boolean

        Public Sub Activate()
            mApp.mActiveWorkbook = Me
        End Sub
        Public Sub Save()
            ' Only the Saved flag changes; no file is written, unlike Excel, which writes the
            ' workbook to disk.
            Saved = True
        End Sub
        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing)
            ' SaveChanges and Filename are ignored: the book is dropped without saving or asking,
            ' where Excel saves, discards or prompts as they and DisplayAlerts say.
            mApp.Workbooks.Remove(Me)
        End Sub
    End Class

    ''' <summary>The sheets of a workbook: all of them, its worksheets or its chart sheets.</summary>
    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly mBook As Workbook
        Private ReadOnly mKind As Type

        Friend Sub New(book As Workbook, kind As Type)
            mBook = book
            mKind = kind
        End Sub

        Private Function List() As List(Of Object)
            Return mBook.mSheets.FindAll(Function(s) mKind.IsInstanceOfType(s))
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property
        Public ReadOnly Property Parent As Workbook
            Get
                Return mBook
            End Get
        End Property

        ''' <summary>A sheet by name (case ignored) or by 1-based position.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Dim l = List()
                If TypeOf Index Is String Then
                    For Each s In l
                        If String.Equals(SheetName(s), CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return s
                    Next
                    Throw New COMException("Invalid index. (Exception from HRESULT: 0x8002000B (DISP_E_BADINDEX))", &H8002000B)
                End If
                Dim i = CInt(Index)
                If i < 1 OrElse i > l.Count Then Throw New COMException("Invalid index. (Exception from HRESULT: 0x8002000B (DISP_E_BADINDEX))", &H8002000B)
                Return l(i - 1)
            End Get
        End Property

        Friend Shared Function SheetName(s As Object) As String
            If TypeOf s Is Worksheet Then Return DirectCast(s, Worksheet).Name
            Return DirectCast(s, Chart).Name
        End Function

        ''' <summary>A new sheet, before the active sheet unless Before or After says where; it becomes the active sheet.</summary>
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Object
            ' Count and Type are ignored: exactly one sheet is added, and it is a chart only when
            ' this collection is Charts, while Excel adds Count sheets and honours Type, such as
            ' xlChart, on Sheets too.
            Dim sheet As Object
            If mKind Is GetType(Chart) Then
                mBook.mChartCount += 1
                sheet = New Chart(mBook.Application, mBook, "Chart" & mBook.mChartCount)
                mBook.Application.mActiveChart = DirectCast(sheet, Chart)
            Else
                mBook.mSheetCount += 1
                sheet = New Worksheet(mBook, "Sheet" & mBook.mSheetCount)
            End If
            Dim at As Integer
            If Not XlErr.IsMissing(After) Then
                at = mBook.mSheets.IndexOf(After) + 1
            ElseIf Not XlErr.IsMissing(Before) Then
                at = mBook.mSheets.IndexOf(Before)
            ElseIf mBook.mActiveSheet IsNot Nothing Then
                at = mBook.mSheets.IndexOf(mBook.mActiveSheet)
            End If
            mBook.mSheets.Insert(Math.Max(at, 0), sheet)
            mBook.mActiveSheet = sheet
            Return sheet
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    ''' <summary>The workbook's defined names.</summary>
    Public Class Names
        Implements IEnumerable
        Private ReadOnly mBook As Workbook
        Friend ReadOnly mList As New List(Of Name)

        Friend Sub New(book As Workbook)
            mBook = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Friend Function Find(text As String) As Name
            Return mList.Find(Function(n) String.Equals(n.Name, text, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>A name by its text (case ignored) or by 1-based position.</summary>
        Default Public ReadOnly Property Item(Index As Object, Optional IndexLocal As Object = Nothing, Optional RefersTo As Object = Nothing) As Name
            Get
                Dim n As Name = Nothing
                If TypeOf Index Is String Then
                    n = Find(CStr(Index))
                ElseIf Not XlErr.IsMissing(Index) AndAlso CInt(Index) >= 1 AndAlso CInt(Index) <= mList.Count Then
                    n = mList(CInt(Index) - 1)
                End If
                If n Is Nothing Then Throw XlErr.Fail()
                Return n
            End Get
        End Property

        ''' <summary>Adds (or redefines) a name; RefersTo is "=Sheet!$A$1:$B$2" or a Range, RefersToR1C1 is "=Sheet!R1C1:R2C2".</summary>
        Public Function Add(Optional Name As Object = Nothing, Optional RefersTo As Object = Nothing, Optional Visible As Object = Nothing, Optional MacroType As Object = Nothing, Optional ShortcutKey As Object = Nothing, Optional Category As Object = Nothing, Optional NameLocal As Object = Nothing, Optional RefersToLocal As Object = Nothing, Optional CategoryLocal As Object = Nothing, Optional RefersToR1C1 As Object = Nothing, Optional RefersToR1C1Local As Object = Nothing) As Name
            ' Visible, MacroType, ShortcutKey, Category and the Local arguments are ignored; a
            ' call giving only RefersToLocal or RefersToR1C1Local fails here, where Excel accepts
            ' it.
            Dim text = CStr(Name)
            If String.IsNullOrEmpty(text) OrElse Not Addresses.IsValidName(text) Then Throw XlErr.Fail()
            Dim target As Range
            If TypeOf RefersTo Is Range Then
                target = DirectCast(RefersTo, Range)
            ElseIf Not XlErr.IsMissing(RefersTo) Then
                target = Excel.Range.Parse(CStr(RefersTo), TryCast(mBook.ActiveSheet, Worksheet), mBook, True)
            ElseIf Not XlErr.IsMissing(RefersToR1C1) Then
                target = Excel.Range.ParseR1C1(CStr(RefersToR1C1), TryCast(mBook.ActiveSheet, Worksheet), mBook)
            Else
                Throw XlErr.Fail()
            End If
            Dim n = Find(text)
            If n Is Nothing Then
                n = New Name(Me, text)
                mList.Add(n)
            End If
            n.mTarget = target
            Return n
        End Function

        Friend Sub Remove(n As Name)
            mList.Remove(n)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class Name
        Private ReadOnly mNames As Names
        Friend mTarget As Range

        Friend Sub New(names As Names, text As String)
            mNames = names
            Me.Name = text
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Parent As Names
            Get
                Return mNames
            End Get
        End Property
        ''' <summary>"=Sheet1!$A$1:$A$10"</summary>
        Public ReadOnly Property RefersTo As Object
            Get
                Return "=" & Addresses.QuoteSheet(mTarget.Worksheet.Name) & "!" & mTarget.Address(True, True)
            End Get
        End Property
        Public ReadOnly Property Value As String
            Get
                Return CStr(RefersTo)
            End Get
        End Property
        Public ReadOnly Property RefersToR1C1 As Object
            Get
                Return "=" & Addresses.QuoteSheet(mTarget.Worksheet.Name) & "!" & mTarget.Address(True, True, XlReferenceStyle.xlR1C1, False, Nothing)
            End Get
        End Property
        Public ReadOnly Property RefersToRange As Range
            Get
                Return mTarget
            End Get
        End Property
        Public Sub Delete()
            mNames.Remove(Me)
        End Sub
    End Class

    ''' <summary>Max, Min and Count over ranges, arrays and values, as the worksheet functions count them.</summary>
    Public Class WorksheetFunction
        Private Shared Function Numbers(args As Object()) As List(Of Double)
            Dim result As New List(Of Double)
            For Each a In args
                If TypeOf a Is Range Then a = DirectCast(a, Range).Value
                If TypeOf a Is Array Then
                    For Each v In DirectCast(a, Array)
                        If IsNumber(v) Then result.Add(If(TypeOf v Is Date, CDate(v).ToOADate(), CDbl(v)))
                    Next
                ElseIf IsNumber(a) Then
                    result.Add(If(TypeOf a Is Date, CDate(a).ToOADate(), CDbl(a)))
                End If
            Next
            Return result
        End Function
        Private Shared Function IsNumber(v As Object) As Boolean
            Return TypeOf v Is Date OrElse (v IsNot Nothing AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is Boolean AndAlso IsNumeric(v))
        End Function
        Public Function Max(ParamArray Args As Object()) As Double
            Dim l = Numbers(Args)
            Return If(l.Count = 0, 0, l.Max())
        End Function
        Public Function Min(ParamArray Args As Object()) As Double
            Dim l = Numbers(Args)
            Return If(l.Count = 0, 0, l.Min())
        End Function
        Public Function Count(ParamArray Args As Object()) As Double
            Return Numbers(Args).Count
        End Function
    End Class

End Namespace
