' Validates and fills in a two-dimensional array of values taken from the settings sheet's ticker
' range, then strips its first two rows. The row at LBound+1 acts as the default row: the column
' checks accept a blank cell below it only when that row has a value, and ModificationMas copies
' its values into blank cells. Each check scans one column, selects the offending cell through
' ShowMessagesForMasValues and then throws BulkQuotesXLFunParametersNotValidException, except
' CheckTickers, which returns False. A check returns False without a message when the argument is
' not an array or the column lies outside its bounds. Checks and ModificationMas must run before
' DeleteTitleAndDefaultFromMas, because after it the row indices no longer map to sheet cells.
Option Explicit On

Imports BulkQuotesXLLibrary.MyExcelProperties
Imports BulkQuotesXLLibrary.velranoEnums

Partial Public Class cSheetExcelBulkQuotes

    ''' <summary>
    ''' Writes a status message into the status-message cell of one row of the ticker range, then
    ''' leaves the selection on that row's ticker cell; cellsRow is a 1-based row offset within that
    ''' range.
    ''' </summary>
    Public Shared Sub OutputMessageToRngExcel( _
            ByRef Message As String, _
            ByRef cellsRow As Integer, _
            Optional ByRef ErrorMSG As Boolean = False)
        ' Any failure, such as a missing sheet or an out-of-range row, is swallowed, so the caller
        ' gets no sign that nothing was written.
        Try
            Dim mySheetName As String = My.Settings.SettingSheetName

            With MyExcel.Worksheets(mySheetName)
                .Activate()
                .Range(BulkQuotesXLManager.BulkQuotes_RangeTicker).Select()
                ' Cells counts from the range's top-left cell, and Address(False, False) turns the
                ' result into a relative address such as one usable in the following Range call.
                Dim MyRange As String = .Range(BulkQuotesXLManager.BulkQuotes_RangeTicker).Cells(cellsRow, ColumnNameTable.ColumnLastStatusMessage).Address(False, False)
                With .Range(MyRange)
                    .Value = Message
                    If ErrorMSG Then
                        ' Error rows get ColorIndex 3; other writes set it to 0, so a row flagged
                        ' on an earlier run is reset once a normal message is written.
                        .Interior.ColorIndex = 3
                    Else
                        .Interior.ColorIndex = 0
                    End If
                End With

                ' Reselecting the ticker cell leaves the user positioned on the row that was just
                ' reported.
                MyRange = .Range(BulkQuotesXLManager.BulkQuotes_RangeTicker).Cells(cellsRow, ColumnNameTable.ColumnTicker).Address(False, False)
                .Range(MyRange).Select()
            End With

        Catch ex As Exception
            ' Do Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Selects the settings-sheet cell of the bad value (row and column of the sheet array, counted
    ''' from the ticker range) and reports it in a message box.
    ''' </summary>
    Private Shared Sub ShowMessagesForMasValues(ByVal row As Integer, ByVal column As Integer)
        With MyExcel.Worksheets(My.Settings.SettingSheetName)
            .Activate()
            With .Range(BulkQuotesXLManager.BulkQuotes_RangeTicker).Cells(row, column)
                .Select()
                MsgBox(BulkQuotesXLManager.TextErrorDataValue & " " & .Address(False, False), MsgBoxStyle.Critical, BulkQuotesXLManager.TitleProject)
            End With
        End With
    End Sub

    ''' <summary>
    ''' Requires a non-blank ticker in every data row. The default row gets no fallback here, so on
    ''' the first bad cell it reports and returns False rather than throwing.
    ''' </summary>
    Public Shared Function CheckTickers(ByRef MasValues(,) As Object) As Boolean
        Dim IndxColumn As Integer = ColumnNameTable.ColumnTicker
        Dim IndxRow As Integer = 2
        CheckTickers = False
        If IsArray(MasValues) Then
            If LBound(MasValues, 2) <= IndxColumn And IndxColumn <= UBound(MasValues, 2) Then
                ' Starting at LBound+2 skips the first two rows, so neither the title row nor the
                ' default row needs a ticker.
                For i = LBound(MasValues, 1) + IndxRow To UBound(MasValues, 1)
                    If MasValues(i, IndxColumn) Is Nothing Then
                        ShowMessagesForMasValues(i, IndxColumn)
                        Exit Function
                    End If
                    ' A cell holding only spaces counts as missing, the same as Nothing.
                    If Len(Trim(MasValues(i, IndxColumn))) = 0 Then
                        ShowMessagesForMasValues(i, IndxColumn)
                        Exit Function
                    End If
                Next
                ' Reached only when every data row has a ticker; an array with no rows past the
                ' first two also passes.
                CheckTickers = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Validates the data-beginning column, including the default row, then enforces the blank-cell
    ''' rule against that default row.
    ''' </summary>
    Public Shared Function CheckDataBeginning(ByRef MasValues(,) As Object) As Boolean
        Dim IndxColumn As Integer = ColumnNameTable.ColumnDataBeginning
        Dim IndxRow As Integer = 1
        CheckDataBeginning = False
        If IsArray(MasValues) Then
            If LBound(MasValues, 2) <= IndxColumn And IndxColumn <= UBound(MasValues, 2) Then
                For i = LBound(MasValues, 1) + IndxRow To UBound(MasValues, 1)
                    If Not MasValues(i, IndxColumn) Is Nothing Then
                        If Len(Trim(MasValues(i, IndxColumn))) <> 0 Then
                            ' Each non-blank value for which ErrorRange returns True is reported
                            ' and aborts the whole check with an exception.
                            If ErrorRange(MasValues(i, IndxColumn)) Then
                                ShowMessagesForMasValues(i, IndxColumn)
                                Throw New BulkQuotesXLFunParametersNotValidException()
                            End If
                        End If
                    End If
                Next

                Dim LastKnownSymbol As Integer
                ' LastKnownSymbol is never advanced, so every later row is compared with the
                ' default row only.
                LastKnownSymbol = LBound(MasValues, 1) + IndxRow

                For i = LBound(MasValues, 1) + IndxRow + 1 To UBound(MasValues, 1)
                    ' Example: with a blank default cell, the first later row that is also blank
                    ' fails, and the message points at the default row. If the default cell is
                    ' filled, any later row may be blank.
                    If Trim(MasValues(i, IndxColumn)) = String.Empty And Trim(MasValues(LastKnownSymbol, IndxColumn)) = String.Empty Then
                        ShowMessagesForMasValues(LastKnownSymbol, IndxColumn)
                        Throw New BulkQuotesXLFunParametersNotValidException()
                    End If
                Next
                CheckDataBeginning = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Each cell in the data-fields column may list several field names. Every name must appear in
    ''' the allowed list, and blank cells follow the same default-row rule as the other checks.
    ''' </summary>
    Public Shared Function CheckDataFields(ByRef MasValues(,) As Object) As Boolean
        Const IndxColumn As Integer = ColumnNameTable.ColumnDataFields
        Dim IndxRow As Integer = 1
        ' The allowed names come from one string split on the Excel list separator, and the
        ' comparison below does not trim them.
        Dim spl() As String = Strings.Split(BulkQuotesXLManager.DataFields, BulkQuotesXLManager.myExcelListSeparator)
        Dim BufDataFields As String = Nothing
        CheckDataFields = False
        If IsArray(MasValues) Then
            If LBound(MasValues, 2) <= IndxColumn And IndxColumn <= UBound(MasValues, 2) Then
                For i = LBound(MasValues, 1) + IndxRow To UBound(MasValues, 1)
                    If Not MasValues(i, IndxColumn) Is Nothing Then
                        If Len(Trim(MasValues(i, IndxColumn))) <> 0 Then
                            Dim bExit As Boolean = False
                            ' Example: with allowed names Open and Close and ";" as the cell
                            ' separator, "open; Close" passes and "Open;Volume" fails. A trailing
                            ' separator yields an empty component, which fails unless an allowed
                            ' name is empty.
                            For Each myComponent As String In Strings.Split(MasValues(i, IndxColumn), My.Settings.myDataFieldsSeparator)
                                bExit = False
                                BufDataFields = Trim(myComponent)
                                For Each FieldName As String In spl
                                    ' CompareMethod.Text makes the match case-insensitive.
                                    If StrComp(FieldName, BufDataFields, CompareMethod.Text) = 0 Then
                                        bExit = True
                                        Exit For
                                    End If
                                Next
                                If Not bExit Then
                                    ShowMessagesForMasValues(i, IndxColumn)
                                    Throw New BulkQuotesXLFunParametersNotValidException()
                                End If
                            Next
                        End If
                    End If
                Next

                Dim LastKnownSymbol As Integer
                LastKnownSymbol = LBound(MasValues, 1) + IndxRow

                For i = LBound(MasValues, 1) + IndxRow + 1 To UBound(MasValues, 1)
                    If Trim(MasValues(i, IndxColumn)) = String.Empty And Trim(MasValues(LastKnownSymbol, IndxColumn)) = String.Empty Then
                        ShowMessagesForMasValues(LastKnownSymbol, IndxColumn)
                        Throw New BulkQuotesXLFunParametersNotValidException()
                    End If
                Next
                CheckDataFields = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks one column against a list of allowed values and applies the same blank-cell rule,
    ''' using the row at LBound+ShiftRow as the default row. With ShiftRow left at 0 this includes
    ''' the first row of the array.
    ''' </summary>
    Public Shared Function CheckCorrectnesTableFields( _
            ByRef MasValues(,) As Object, _
            ByRef NumberColunm As Integer, _
            ByRef StandardValues As String, _
            Optional ByRef ShiftRow As Integer = 0) As Boolean
        Dim mSpl() As String
        mSpl = Strings.Split(StandardValues, BulkQuotesXLManager.myExcelListSeparator)
        CheckCorrectnesTableFields = False
        If IsArray(MasValues) Then
            If LBound(MasValues, 2) <= NumberColunm And NumberColunm <= UBound(MasValues, 2) Then
                For i = LBound(MasValues, 1) + ShiftRow To UBound(MasValues, 1)
                    If Not MasValues(i, NumberColunm) Is Nothing Then
                        If Len(Trim(MasValues(i, NumberColunm))) <> 0 Then
                            Dim bExit As Boolean
                            bExit = False
                            For Each myComponent As String In mSpl
                                ' Unlike CheckDataFields, the whole cell is compared as one
                                ' untrimmed value, so a value with a stray leading or trailing
                                ' space fails the check even though the blank test trims it.
                                If StrComp(myComponent, MasValues(i, NumberColunm), CompareMethod.Text) = 0 Then
                                    bExit = True
                                    Exit For
                                End If
                            Next

                            If Not bExit Then
                                ShowMessagesForMasValues(i, NumberColunm)
                                Throw New BulkQuotesXLFunParametersNotValidException()
                            End If
                        End If
                    End If
                Next

                Dim LastKnownSymbol As Integer
                LastKnownSymbol = LBound(MasValues, 1) + ShiftRow

                ' The blank rule counts from the row after LBound+ShiftRow, with that row as the
                ' fixed reference.
                For i = LBound(MasValues, 1) + ShiftRow + 1 To UBound(MasValues, 1)
                    If Trim(MasValues(i, NumberColunm)) = String.Empty And Trim(MasValues(LastKnownSymbol, NumberColunm)) = String.Empty Then
                        ShowMessagesForMasValues(LastKnownSymbol, NumberColunm)
                        Throw New BulkQuotesXLFunParametersNotValidException()
                    End If
                Next
                CheckCorrectnesTableFields = True
            End If
        End If
    End Function

    ''' <summary>
    ''' For each row from the default row down, takes the start and end dates, falling back to the
    ''' default row when a cell is blank or Nothing. It rejects a missing date and a start later
    ''' than the end.
    ''' </summary>
    Public Shared Function CheckStartEndDate(ByRef MasValues(,) As Object) As Boolean
        Dim IndxRowAdjust As Integer = 1
        CheckStartEndDate = False
        If IsArray(MasValues) Then
            If LBound(MasValues, 2) <= ColumnNameTable.ColumnStartDate And ColumnNameTable.ColumnStartDate <= UBound(MasValues, 2) And
                (LBound(MasValues, 2) <= ColumnNameTable.ColumnEndDate And ColumnNameTable.ColumnEndDate <= UBound(MasValues, 2)) Then
                Dim StartDate, EndDate As DateTime
                For i = LBound(MasValues, 1) + IndxRowAdjust To UBound(MasValues, 1)
                    If Not MasValues(i, ColumnNameTable.ColumnStartDate) Is Nothing Then
                        If Len(Trim(MasValues(i, ColumnNameTable.ColumnStartDate))) = 0 Then
                            ' CType throws if a cell is not convertible to DateTime; that
                            ' exception is not caught here and passes to the caller.
                            StartDate = CType(MasValues(LBound(MasValues, 1) + IndxRowAdjust, ColumnNameTable.ColumnStartDate), DateTime)
                        Else
                            StartDate = CType(MasValues(i, ColumnNameTable.ColumnStartDate), DateTime)
                        End If
                    Else
                        StartDate = CType(MasValues(LBound(MasValues, 1) + IndxRowAdjust, ColumnNameTable.ColumnStartDate), DateTime)
                    End If

                    If Not MasValues(i, ColumnNameTable.ColumnEndDate) Is Nothing Then
                        If Len(Trim(MasValues(i, ColumnNameTable.ColumnEndDate))) = 0 Then
                            EndDate = CType(MasValues(LBound(MasValues, 1) + IndxRowAdjust, ColumnNameTable.ColumnEndDate), DateTime)
                        Else
                            EndDate = CType(MasValues(i, ColumnNameTable.ColumnEndDate), DateTime)
                        End If
                    Else
                        EndDate = CType(MasValues(LBound(MasValues, 1) + IndxRowAdjust, ColumnNameTable.ColumnEndDate), DateTime)
                    End If

                    ' A cell that is Nothing converts to the default DateTime, which equals
                    ' CDate(Nothing). A missing default-row date is therefore reported at the
                    ' first row checked, the default row itself.
                    If StartDate = CDate(Nothing) Then
                        ShowMessagesForMasValues(i, ColumnNameTable.ColumnStartDate)
                        Throw New BulkQuotesXLFunParametersNotValidException()
                    End If

                    If EndDate = CDate(Nothing) Then
                        ShowMessagesForMasValues(i, ColumnNameTable.ColumnEndDate)
                        Throw New BulkQuotesXLFunParametersNotValidException()
                    End If

                    ' Example: a start one day after its end is reported at the start-date cell.
                    ' Equal dates pass.
                    If StartDate > EndDate Then
                        ShowMessagesForMasValues(i, ColumnNameTable.ColumnStartDate)
                        Throw New BulkQuotesXLFunParametersNotValidException()
                    End If

                Next


                Dim LastKnownSymbol As Integer
                LastKnownSymbol = LBound(MasValues, 1) + IndxRowAdjust


                Const IndxColumn As Integer = ColumnNameTable.ColumnStartDate
                ' This pass applies the blank-cell rule to the start-date column only. The
                ' end-date column is not checked here.
                For i = LBound(MasValues, 1) + IndxRowAdjust + 1 To UBound(MasValues, 1)
                    If Trim(MasValues(i, IndxColumn)) = String.Empty And Trim(MasValues(LastKnownSymbol, IndxColumn)) = String.Empty Then
                        ShowMessagesForMasValues(LastKnownSymbol, IndxColumn)
                        Throw New BulkQuotesXLFunParametersNotValidException()
                    End If

                    If Trim(MasValues(i, IndxColumn)) = String.Empty And Trim(MasValues(LastKnownSymbol, IndxColumn)) = String.Empty Then
                        ShowMessagesForMasValues(LastKnownSymbol, IndxColumn)
                        Throw New BulkQuotesXLFunParametersNotValidException()
                    End If

                Next
                CheckStartEndDate = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Expands every data row below the default row into a complete row. It returns False when
    ''' anything throws, including a data-location column outside the array's bounds.
    ''' </summary>
    Public Shared Function ModificationMas(ByRef MasValues(,) As Object) As Boolean
        ModificationMas = False
        Try
            Dim RepeatField As String = Nothing
            Dim LastKnownStartQuotesArray As Integer
            If IsArray(MasValues) Then
                LastKnownStartQuotesArray = LBound(MasValues, 1) + 1
                ' RepeatField is read once from the default row and decides, for all rows, how the
                ' data-location column is filled.
                RepeatField = MasValues(LBound(MasValues, 1) + 1, ColumnNameTable.ColumnDataLocation)
                For i = LBound(MasValues, 1) + 2 To UBound(MasValues, 1)
                    ' Columns start at LBound+1, so the first column of each row is never filled
                    ' from the default row.
                    For j = LBound(MasValues, 2) + 1 To UBound(MasValues, 2)
                        If Len(Trim(MasValues(i, j))) = 0 Then
                            If j = ColumnNameTable.ColumnDataLocation Then
                                ' The data location is never kept as typed. When the default row's
                                ' location equals ContinueSeries (case-insensitive), each row takes
                                ' its own ticker; otherwise it takes the default row's value. This
                                ' applies to blank and filled cells alike.
                                If StrComp(RepeatField, My.Resources.ContinueSeries, CompareMethod.Text) = 0 Then
                                    MasValues(i, j) = MasValues(i, ColumnNameTable.ColumnTicker)
                                Else
                                    MasValues(i, j) = MasValues(LastKnownStartQuotesArray, j)
                                End If
                            Else
                                ' Example: if the default row holds a value in some column and a
                                ' later row leaves it blank, the later row gets that value.
                                MasValues(i, j) = MasValues(LastKnownStartQuotesArray, j)
                            End If
                        Else
                            If j = ColumnNameTable.ColumnDataLocation Then
                                If StrComp(RepeatField, My.Resources.ContinueSeries, CompareMethod.Text) = 0 Then
                                    MasValues(i, j) = MasValues(i, ColumnNameTable.ColumnTicker)
                                Else
                                    MasValues(i, j) = MasValues(LastKnownStartQuotesArray, j)
                                End If
                            Else
                                ' Filled cells outside the data-location column keep what the user
                                ' typed.
                                MasValues(i, j) = MasValues(i, j)
                            End If
                        End If
                    Next
                    ' The status-message column receives the row's index in this array. With fewer
                    ' columns this throws, the catch swallows it and the function returns False.
                    MasValues(i, ColumnNameTable.ColumnLastStatusMessage) = i
                Next
                ModificationMas = True
            End If
        Catch ex As Exception
            ' Do Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a new zero-based array holding every row except the first two, with all columns
    ''' kept, or Nothing if building it throws. Because the return type is undeclared, the caller
    ''' receives it as Object.
    ''' </summary>
    Public Shared Function DeleteTitleAndDefaultFromMas(ByRef MasValues(,) As Object)
        DeleteTitleAndDefaultFromMas = Nothing
        Try
            ' Example: a 1..5 by 1..8 array gives NewMAS(0 To 2, 0 To 7), with rows 3 to 5 copied.
            Dim NewMAS(UBound(MasValues, 1) - (LBound(MasValues, 1) + 2), UBound(MasValues, 2) - LBound(MasValues, 2)) As Object
            Dim i, k As Integer
            i = LBound(MasValues, 1) + 2
            For n = LBound(NewMAS, 1) To UBound(NewMAS, 1)
                k = LBound(MasValues, 2)
                For j = LBound(NewMAS, 2) To UBound(NewMAS, 2)
                    ' i and k walk the source from row LBound+2 and column LBound, while n and j
                    ' walk the zero-based target.
                    NewMAS(n, j) = MasValues(i, k)
                    k = k + 1
                Next j
                i = i + 1
            Next n
            DeleteTitleAndDefaultFromMas = NewMAS
        Catch ex As Exception
            ' Do Nothing
        End Try
    End Function

End Class
