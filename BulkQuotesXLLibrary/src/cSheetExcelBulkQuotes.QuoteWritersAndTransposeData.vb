' Writes historical quote arrays to semicolon-separated text files and lays out closing prices on
' a worksheet. Each file writer first checks the output path with reset_archivio and opens a
' StreamWriter on it. It then writes one line for each row from 1 to nRows, reading one-column
' Object(,) arrays that start at index 1, and closes the writer; it returns True only when the
' loop and the close both finish. The quoted variants wrap fields in double quotes, while the
' Plain variants write raw values. TransposeData reads column C of a sheet through the private
' range helpers to decide whether dates still need writing, then turns the date and close arrays
' into single-row Object(,) blocks with fromDateToRange and fromDoubleToRange and hands them to
' WriteTableToSheet.
Option Strict Off
Option Explicit On


Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Partial Public Class cSheetExcelBulkQuotes
#Region "************** PRIVATE  METHODS ******************************************************"

    ''' <summary>
    ''' Writes one line per row holding the quoted file argument, the row's close and the row's
    ''' date, separated by semicolons. Rows are read as Close(i, 1) and Dates(i, 1), so each
    ''' supplied array needs rows 1 to nRows in column 1. An index past the end throws, the writer
    ''' is closed and False is returned, and the lines already written stay in the file. With nRows
    ''' of 0 the file is created empty and True is returned.
    ''' </summary>
    Private Shared Function TraceBulkQuotesTableData(ByRef file As String, _
                                                ByRef nRows As Integer, _
                                                ByRef strPathFileOutput As String, _
                                                ByRef Dates As Object(,), _
                                                ByRef Close As Object(,)) As Boolean

        ' Stays False unless the loop and the Close both finish, so an early Exit Try or any
        ' exception yields False.
        Dim bReturn As Boolean = False
        Dim strSep As String
        Dim s As System.IO.StreamWriter
        Dim InLineString As String
        Dim dt As Date
        Dim i As Integer


        Try
            strSep = ";"

            ' Returns False without creating or changing the file when reset_archivio rejects the
            ' path.
            If Not reset_archivio(strPathFileOutput) Then Exit Try

            ' A StreamWriter opened with only a path replaces any existing contents of the file
            ' rather than appending to them.
            s = New System.IO.StreamWriter(strPathFileOutput)

            ' i starts at 1 because arrays read from a sheet range are indexed from 1 in both
            ' dimensions.
            For i = 1 To nRows

                ' Every line starts with the file argument wrapped in double quotes (Chr(34)), so
                ' for file ABC a row with close 12.5 begins "ABC";"12.5"; and the date field
                ' follows.
                InLineString = Chr(34) & file & Chr(34) & strSep

                If Not (Close) Is Nothing Then
                    If Not Close(i, 1) Is Nothing Then
                        ' The & operator turns the cell value into text using the current culture,
                        ' so a numeric close takes that culture's decimal mark inside the quotes.
                        InLineString = InLineString & Chr(34) & Close(i, 1) & Chr(34) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                ' A Nothing Dates array means no dates were supplied, so today's date is written
                ' on every row. A Nothing cell in a supplied array adds nothing after the close
                ' field.
                If Not (Dates) Is Nothing Then
                    If Not Dates(i, 1) Is Nothing Then
                        ' CDate accepts a Date or a convertible date string; a value it cannot
                        ' convert throws and ends the whole write with False.
                        dt = CDate(Dates(i, 1))
                        InLineString = InLineString & Chr(34) & dt.ToString("") & Chr(34)
                    End If
                Else
                    InLineString = InLineString & Chr(34) & Today.ToString("") & Chr(34)
                End If
                s.WriteLine(InLineString)
            Next

            ' Close flushes the buffered lines to the file, and True is set only after it returns.
            s.Close()
            bReturn = True
        Catch ex As Exception
            ' s is still Nothing when the failure happened before the writer was opened, hence the
            ' check before closing it.
            If Not s Is Nothing Then s.Close()
        End Try

        TraceBulkQuotesTableData = bReturn

    End Function

    ''' <summary>
    ''' Eight-column quoted writer: file, date, close, high, low, open, volume and adjusted close,
    ''' each wrapped in double quotes. Any of the arrays may be Nothing, and then that column is
    ''' filled the same way on every row. Every array that is supplied must cover rows 1 to nRows in
    ''' column 1, or the exception ends the write with False.
    ''' </summary>
    Private Shared Function TraceBulkQuotesTableData(ByRef file As String, _
                                  ByRef nRows As Integer, _
                                  ByRef strPathFileOutput As String, _
                                  ByRef Dates As Object(,), _
                                  ByRef Close As Object(,), _
                                  ByRef High As Object(,), _
                                  ByRef Low As Object(,), _
                                  ByRef Open As Object(,), _
                                  ByRef Volume As Object(,), _
                                  ByRef AdjClose As Object(,)) As Boolean

        Dim bReturn As Boolean = False
        Dim strSep As String
        Dim s As System.IO.StreamWriter
        Dim InLineString As String
        Dim dt As Date
        Dim i As Integer


        Try
            strSep = ";"

            If Not reset_archivio(strPathFileOutput) Then Exit Try

            s = New System.IO.StreamWriter(strPathFileOutput)

            For i = 1 To nRows

                InLineString = Chr(34) & file & Chr(34) & strSep

                If Not (Dates) Is Nothing Then
                    ' When a row's date cell is empty an empty field stands in its place, so that
                    ' row's later fields stay in their columns.
                    If Not Dates(i, 1) Is Nothing Then
                        dt = CDate(Dates(i, 1))
                        InLineString = InLineString & Chr(34) & dt.ToString("") & Chr(34) & strSep
                    Else
                        InLineString = InLineString & strSep
                    End If
                Else
                    ' Without a Dates array, today's date takes the date column on every row.
                    InLineString = InLineString & "" & Today.ToString("") & Chr(34) & strSep
                End If

                If Not (Close) Is Nothing Then
                    If Not Close(i, 1) Is Nothing Then
                        InLineString = InLineString & Chr(34) & Close(i, 1) & Chr(34) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                If Not (High) Is Nothing Then
                    If Not High(i, 1) Is Nothing Then
                        InLineString = InLineString & Chr(34) & High(i, 1) & Chr(34) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                If Not (Low) Is Nothing Then
                    If Not Low(i, 1) Is Nothing Then
                        InLineString = InLineString & Chr(34) & Low(i, 1) & Chr(34) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                If Not (Open) Is Nothing Then
                    If Not Open(i, 1) Is Nothing Then
                        InLineString = InLineString & Chr(34) & Open(i, 1) & Chr(34) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                If Not (Volume) Is Nothing Then
                    If Not Volume(i, 1) Is Nothing Then
                        InLineString = InLineString & Chr(34) & Volume(i, 1) & Chr(34) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                ' The last column gets no trailing separator, so a fully filled row has exactly
                ' eight fields, the eighth being the adjusted close.
                If Not (AdjClose) Is Nothing Then
                    If Not AdjClose(i, 1) Is Nothing Then
                        InLineString = InLineString & Chr(34) & AdjClose(i, 1) & Chr(34)
                    Else
                        InLineString = InLineString & ";"
                    End If
                Else
                    InLineString = InLineString & ";"
                End If

                s.WriteLine(InLineString)
            Next

            s.Close()
            bReturn = True
        Catch ex As Exception
            If Not s Is Nothing Then s.Close()
        End Try

        TraceBulkQuotesTableData = bReturn

    End Function

    ''' <summary>
    ''' Plain counterpart of the eight-column writer. Fields are written unquoted, each value turned
    ''' to text by the &amp; operator, so a row reads file;date;close;high;low;open;volume;adjclose.
    ''' The array rules are the same: each supplied array needs rows 1 to nRows in column 1, and a
    ''' failing conversion or index returns False.
    ''' </summary>
    Private Shared Function TraceBulkQuotesTableDataPlain(ByRef file As String, _
                              ByRef nRows As Integer, _
                              ByRef strPathFileOutput As String, _
                              ByRef Dates As Object(,), _
                              ByRef Close As Object(,), _
                              ByRef High As Object(,), _
                              ByRef Low As Object(,), _
                              ByRef Open As Object(,), _
                              ByRef Volume As Object(,), _
                              ByRef AdjClose As Object(,)) As Boolean

        Dim bReturn As Boolean = False
        Dim strSep As String
        Dim s As System.IO.StreamWriter
        Dim InLineString As String
        Dim dt As Date
        Dim i As Integer


        Try
            strSep = ";"

            If Not reset_archivio(strPathFileOutput) Then Exit Try

            s = New System.IO.StreamWriter(strPathFileOutput)

            For i = 1 To nRows

                ' + on two Strings concatenates like &; a Nothing file argument counts as empty,
                ' so the line then starts with just the separator.
                InLineString = file + strSep

                If Not (Dates) Is Nothing Then
                    If Not Dates(i, 1) Is Nothing Then
                        dt = CDate(Dates(i, 1))
                        InLineString = InLineString & dt.ToString("") & strSep
                    Else
                        InLineString = InLineString & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & Today.ToString("") & strSep
                End If

                If Not (Close) Is Nothing Then
                    If Not Close(i, 1) Is Nothing Then
                        ' Numbers are converted with the current culture, so in a culture using a
                        ' comma decimal mark 12.5 is written as 12,5; the semicolon separator
                        ' keeps such a value in one field.
                        InLineString = InLineString & Close(i, 1) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                If Not (High) Is Nothing Then
                    If Not High(i, 1) Is Nothing Then
                        InLineString = InLineString & High(i, 1) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                If Not (Low) Is Nothing Then
                    If Not Low(i, 1) Is Nothing Then
                        InLineString = InLineString & Low(i, 1) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                If Not (Open) Is Nothing Then
                    If Not Open(i, 1) Is Nothing Then
                        InLineString = InLineString & Open(i, 1) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                If Not (Volume) Is Nothing Then
                    If Not Volume(i, 1) Is Nothing Then
                        InLineString = InLineString & Volume(i, 1) & strSep
                    Else
                        InLineString = InLineString & ";" & strSep
                    End If
                Else
                    InLineString = InLineString & ";" & strSep
                End If

                If Not (AdjClose) Is Nothing Then
                    If Not AdjClose(i, 1) Is Nothing Then
                        InLineString = InLineString & AdjClose(i, 1)
                    Else
                        InLineString = InLineString & ";"
                    End If
                Else
                    InLineString = InLineString & ";"
                End If

                s.WriteLine(InLineString)
            Next

            s.Close()
            bReturn = True
        Catch ex As Exception
            If Not s Is Nothing Then s.Close()
        End Try

        TraceBulkQuotesTableDataPlain = bReturn

    End Function

    ''' <summary>
    ''' Plain writer that also repeats the DatesString argument as the second field of every row and
    ''' adds an empty field after each date. Each row therefore reads
    ''' file;DatesString;date;;close;high;low;open;volume;adjclose, and the data rows follow one
    ''' empty first line.
    ''' </summary>
    Private Shared Function TraceBulkQuotesTableDataPlain(ByRef file As String, _
                                                   ByRef nRows As Integer, _
                                                   ByRef strPathFileOutput As String, _
                                                   ByRef DatesString As String, _
                                                   ByRef Dates As Object(,), _
                                                   ByRef Close As Object(,), _
                                                   ByRef High As Object(,), _
                                                   ByRef Low As Object(,), _
                                                   ByRef Open As Object(,), _
                                                   ByRef Volume As Object(,), _
                                                   ByRef AdjClose As Object(,)) As Boolean

        Dim bReturn As Boolean = False
        Dim Sep As String
        Dim s As System.IO.StreamWriter
        Dim dt As Date
        Dim i As Integer
        Dim line As String


        Try
            Sep = ";"

            If Not reset_archivio(strPathFileOutput) Then Exit Try

            s = New System.IO.StreamWriter(strPathFileOutput)

            ' The blank first line is written before the loop, so even with nRows of 0 the file
            ' holds one empty line and True is returned.
            line = ""
            s.WriteLine(line)

            For i = 1 To nRows
                ' Rebuilt from scratch on each row; with file X and DatesString D every line
                ' starts X;D;.
                line = file + Sep + DatesString + Sep

                If Not (Dates) Is Nothing Then
                    If Not Dates(i, 1) Is Nothing Then
                        dt = CDate(Dates(i, 1))
                        ' The "" & Sep adds an empty field after the date, so the close lands in
                        ' the fifth field: file, DatesString, date, empty, close.
                        line = line & dt.ToString("") & Sep & "" & Sep
                    Else
                        line = line & Sep & "" & Sep
                    End If
                Else
                    line = line & ";" & Today.ToString("") & Sep & "" & Sep
                End If

                If Not (Close) Is Nothing Then
                    If Not Close(i, 1) Is Nothing Then
                        line = line & Close(i, 1) & Sep
                    Else
                        line = line & ";" & Sep
                    End If
                Else
                    line = line & ";" & Sep
                End If

                If Not (High) Is Nothing Then
                    If Not High(i, 1) Is Nothing Then
                        line = line & High(i, 1) & Sep
                    Else
                        line = line & ";" & Sep
                    End If
                Else
                    line = line & ";" & Sep
                End If

                If Not (Low) Is Nothing Then
                    If Not Low(i, 1) Is Nothing Then
                        line = line & Low(i, 1) & Sep
                    Else
                        line = line & ";" & Sep
                    End If
                Else
                    line = line & ";" & Sep
                End If

                If Not (Open) Is Nothing Then
                    If Not Open(i, 1) Is Nothing Then
                        line = line & Open(i, 1) & Sep
                    Else
                        line = line & ";" & Sep
                    End If
                Else
                    line = line & ";" & Sep
                End If

                If Not (Volume) Is Nothing Then
                    If Not Volume(i, 1) Is Nothing Then
                        line = line & Volume(i, 1) & Sep
                    Else
                        line = line & ";" & Sep
                    End If
                Else
                    line = line & ";" & Sep
                End If

                If Not (AdjClose) Is Nothing Then
                    If Not AdjClose(i, 1) Is Nothing Then
                        line = line & AdjClose(i, 1)
                    Else
                        line = line & ";"
                    End If
                Else
                    line = line & ";"
                End If

                s.WriteLine(line)
            Next

            s.Close()
            bReturn = True
        Catch ex As Exception
            If Not s Is Nothing Then s.Close()
        End Try

        TraceBulkQuotesTableDataPlain = bReturn

    End Function

    ''' <summary>
    ''' Makes sheetName the active sheet.
    ''' </summary>
    Private Shared Sub SetObjExcelisActivate(ByVal sheetName As String)
        ' Worksheets(sheetName) throws when no sheet has that name; TransposeData, the caller
        ' here, catches it.
        MyExcelProperties.MyExcel.Worksheets(sheetName).Activate()
    End Sub

    ''' <summary>
    ''' Sheet row number of the last row of the used range of sheetName.
    ''' </summary>
    Private Shared Function LastRow(ByVal sheetName As String) As Integer
        With MyExcelProperties.MyExcel.Worksheets(sheetName).UsedRange
            ' UsedRange may start below row 1, so its first row is added: a used range starting at
            ' row 3 with 5 rows gives 3 + 5 - 1 = 7.
            Return .Row + .Rows.Count - 1
        End With
    End Function

    ''' <summary>
    ''' Sheet column number of the last column of the used range of sheetName.
    ''' </summary>
    Private Shared Function LastColumn(ByVal sheetName As String) As Integer
        With MyExcelProperties.MyExcel.Worksheets(sheetName).UsedRange
            ' Same sum on columns: a used range starting in column B (2) that is 4 columns wide
            ' gives 2 + 4 - 1 = 5.
            Return .Column + .Columns.Count - 1
        End With
    End Function

    ''' <summary>
    ''' Row part of the address of the filled part of column columnName from row 1: "1" when
    ''' nothing below row 1 is filled, otherwise "1:" with the column and its last filled row, so
    ''' that columnName followed by the result is "C1" or, say, "C1:C5".
    ''' </summary>
    Private Shared Function fromColumnCellToColumnRow(ByVal sheetName As String, ByVal columnName As String) As String
        ' Moving up with End(xlUp) from row 1048576, the last worksheet row, stops at the lowest
        ' filled cell of the column, or at row 1 when the column is empty, so an empty column and
        ' one filled only in row 1 both give "1".
        Dim lastFilledRow As Integer = MyExcelProperties.MyExcel.Worksheets(sheetName).Range(columnName & "1048576").End(XlDirection.xlUp).Row
        If lastFilledRow = 1 Then Return "1"
        Return "1:" & columnName & lastFilledRow
    End Function

#End Region

#Region "************** PUBLIC   METHODS ******************************************************"

    ''' <summary>
    ''' Writes the closes CL to TransposeDataSheet at TransposeDataCell, passing Ticker and
    ''' TransposeDataFormat to WriteTableToSheet. It first writes the dates DT from C1 when column C
    ''' holds nothing below row 1. It returns True when the writes finish and False on any
    ''' exception, which is swallowed; a failure after the dates were written leaves them on the
    ''' sheet.
    ''' </summary>
    Public Shared Function TransposeData(ByRef Ticker As String, ByRef TransposeDataSheet As String, ByRef TransposeDataCell As String, ByRef TransposeDataFormat As String, ByRef DT() As DateTime, ByRef CL() As Double) As Boolean
        Dim bReturn As Boolean = False
        Dim strRange As String
        Dim numCurRow, numCurCol As Integer
        Dim strCurCell As String
        Dim rngCurCell As Object(,)
        Dim dCurrentCols, dCurrentRows As Integer
        Dim colStr As String
        Dim objCL(,), objDT(,) As Object

        Try

            ' The sheet is activated first because MyExcel.Range below names no sheet and resolves
            ' the address on the active sheet, while the value read names TransposeDataSheet
            ' explicitly; activation keeps both on the same sheet.
            SetObjExcelisActivate(TransposeDataSheet)

            numCurRow = LastRow(TransposeDataSheet)
            numCurCol = LastColumn(TransposeDataSheet)

            colStr = "C"
            ' For column C filled down to row 5 this gives "1:C5", so strRange is "C1:C5"; an
            ' empty column, or one filled only in C1, gives "1" and strRange "C1".
            strCurCell = fromColumnCellToColumnRow(TransposeDataSheet, colStr)
            dCurrentRows = 1
            dCurrentCols = 1
            strRange = colStr + strCurCell
            rngCurCell = Nothing

            ' With "C1" both counts are 1; with "C1:C5" the row count is 5 and the column count 1,
            ' which sends the code to the closes-only branch.
            dCurrentRows = MyExcelProperties.MyExcel.Range(strRange).Rows.Count
            dCurrentCols = MyExcelProperties.MyExcel.Range(strRange).Columns.Count


            rngCurCell = MyExcelProperties.MyExcel.Worksheets(TransposeDataSheet).Range(strRange).Value

            ' Dates go to row 1 right of column C, only when the range built from column C is a
            ' single cell; any larger range leaves the dates as they are and writes only the
            ' closes.
            If dCurrentRows = 1 And dCurrentCols = 1 Then

                numCurRow = 2

                ' fromDateToRange returns Object, so the cast to Object(,) is needed; a Nothing DT
                ' makes it return Nothing, which the cast passes on unchanged.
                objDT = CType(fromDateToRange(DT), Object(,))
                ' strRange is "C1" in this branch, so the date block is anchored at C1 with an
                ' empty title and the StyleTableExcel style, unlike the closes, which get
                ' IndexTableStillNone.
                WriteTableToSheet(strRange, String.Empty, TransposeDataSheet, objDT, Nothing, False, StyleTableExcel)

                objCL = fromDoubleToRange(CL)
                WriteTableToSheet(TransposeDataCell, Ticker, TransposeDataSheet, objCL, TransposeDataFormat, False, velranoEnums.IndexTableStil.IndexTableStillNone)
            Else

                ' Closes are written in both branches with the same arguments, so only the date
                ' write depends on what column C holds.
                objCL = fromDoubleToRange(CL)
                WriteTableToSheet(TransposeDataCell, Ticker, TransposeDataSheet, objCL, TransposeDataFormat, False, velranoEnums.IndexTableStil.IndexTableStillNone)
            End If

            rngCurCell = Nothing

            bReturn = True
        Catch ex As Exception
        End Try

        TransposeData = bReturn
    End Function
    ''' <summary>
    ''' Copies rowdata into a one-row Object(,) with zero-based indices. For rowdata {1.5, 2.5,
    ''' 3.5}, UBound is 2 and the result is data(0,0)=1.5, data(0,1)=2.5 and data(0,2)=3.5. A
    ''' Nothing rowdata makes UBound throw, which is caught, so Nothing is returned.
    ''' </summary>
    Private Shared Function fromDoubleToRange(ByRef rowdata() As Double) As Object(,)
        fromDoubleToRange = Nothing
        Try
            Dim data(,) As Object
            Dim j As Integer
            ' An empty array has UBound -1, which gives a 1-by-0 array that is returned with no
            ' cells.
            ReDim data(0, UBound(rowdata))
            j = 0

            For Each C As Double In rowdata
                data(0, j) = C
                j = j + 1
            Next
            fromDoubleToRange = data
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Same copy as fromDoubleToRange but for DateTime values, each stored boxed in its own column
    ''' of row 0; the declared return type is Object, so callers cast the result to Object(,).
    ''' </summary>
    Private Shared Function fromDateToRange(ByRef HistoricalDates() As DateTime) As Object
        fromDateToRange = Nothing

        Try
            Dim data(,) As Object
            Dim j As Integer
            ReDim data(0, UBound(HistoricalDates))
            j = 0

            For Each C As DateTime In HistoricalDates
                data(0, j) = C
                j = j + 1
            Next
            fromDateToRange = data
        Catch ex As Exception

        End Try
    End Function

#End Region

End Class
