Partial Public Class cSheetExcelBulkQuotes

    ''' <summary>
    ''' Writes a downloaded table on SheetName, adding the sheet when the workbook has none of that
    ''' name: Section at TargetCell and Data (row 0 its headers) from the cell below, so the headers
    ''' are on the block's second row and the first quote on its third, where CreateSummary and
    ''' TickerHeader read them; a 2-row table written at "A1" fills A1:A3. Formats holds one number
    ''' format per column, in column order. NameColumns are the columns where a side of the table starts (the call and
    ''' put names); a side runs to the next name column or the table's end, and in a row where its
    ''' name is empty the side is unfilled space. Colors holds two Excel colour indexes per side:
    ''' the font of its filled cells, then the fill of its unfilled cells. HideColumns are hidden.
    ''' AutoFit fits the table's columns to their contents. Formats and the lists may be Nothing.
    ''' </summary>
    Public Shared Sub ViewArrayToSheetExcel(ByVal SheetName As String, ByVal Data As Object(,), ByVal TargetCell As String, ByVal Section As String,
                                            ByVal Formats As ArrayList, ByVal NameColumns As List(Of Integer), ByVal Colors As List(Of Integer),
                                            ByVal HideColumns As List(Of Integer), ByVal AutoFit As Boolean)
        Try
            WriteDownloadTable(SheetName, Data, TargetCell, Section, AutoFit)
            FormatTableColumns(SheetName, Data, TargetCell, Formats, NameColumns, Colors, HideColumns)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes an option table as ViewArrayToSheetExcel does (fitting its columns, colouring no
    ''' side). DateRows and EndRows, both Nothing for a table without groups, pair up: the k-th
    ''' group has its expiration-date header on table row DateRows(k) (row 0 holds the column
    ''' headers) and its options on the rows after it up to EndRows(k). Each header row is set in
    ''' bold and its options are grouped under it.
    ''' </summary>
    Public Shared Sub ViewOptionClassicToSheetExcel(ByVal SheetName As String, ByVal Data As Object(,), ByVal TargetCell As String, ByVal Section As String,
                                                    ByVal Formats As ArrayList, ByVal NameColumns As List(Of Integer), ByVal HideColumns As List(Of Integer),
                                                    ByVal DateRows As List(Of Integer), ByVal EndRows As List(Of Integer))
        Dim k As Integer

        Try
            WriteDownloadTable(SheetName, Data, TargetCell, Section, True)
            FormatTableColumns(SheetName, Data, TargetCell, Formats, NameColumns, Nothing, HideColumns)
            If Not DateRows Is Nothing Then
                With MyExcelProperties.MyExcel.Worksheets(SheetName).Range(TargetCell).Cells(2, 1)
                    For k = 0 To DateRows.Count - 1
                        ' Table row n is the range's row n + 1.
                        .Cells(DateRows(k) + 1, 1).Resize(1, UBound(Data, 2) + 1).Font.Bold = True
                        If EndRows(k) > DateRows(k) Then
                            .Cells(DateRows(k) + 2, 1).Resize(EndRows(k) - DateRows(k), 1).EntireRow.Group()
                        End If
                    Next
                End With
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes Section and Data as ViewArrayToSheetExcel describes; AutoFit fits the table's columns.
    ''' A table without columns (no field selected) writes only Section.
    ''' </summary>
    Private Shared Sub WriteDownloadTable(ByVal SheetName As String, ByVal Data As Object(,), ByVal TargetCell As String, ByVal Section As String, ByVal AutoFit As Boolean)
        If SheetName <> String.Empty Then AddSheetIfMissing(SheetName)
        With MyExcelProperties.MyExcel.Worksheets(SheetName)
            If Not Section Is Nothing Then .Range(TargetCell).Value = Section
            If UBound(Data, 2) < 0 Then Exit Sub
            With .Range(TargetCell).Cells(2, 1).Resize(UBound(Data, 1) + 1, UBound(Data, 2) + 1)
                .Value = Data
                If AutoFit Then .Columns.AutoFit()
            End With
        End With
    End Sub

    ''' <summary>
    ''' Applies the number formats, side colours and hidden columns described at
    ''' ViewArrayToSheetExcel to the table that WriteDownloadTable wrote for TargetCell.
    ''' </summary>
    Private Shared Sub FormatTableColumns(ByVal SheetName As String, ByVal Data As Object(,), ByVal TargetCell As String, ByVal Formats As ArrayList,
                                          ByVal NameColumns As List(Of Integer), ByVal Colors As List(Of Integer), ByVal HideColumns As List(Of Integer))
        Dim rowCount, colCount, j, k, sideEnd, i As Integer

        rowCount = UBound(Data, 1) + 1
        colCount = UBound(Data, 2) + 1

        With MyExcelProperties.MyExcel.Worksheets(SheetName).Range(TargetCell).Cells(2, 1)
            If Not Formats Is Nothing Then
                For j = 0 To Formats.Count - 1
                    .Cells(1, j + 1).Resize(rowCount, 1).NumberFormat = Formats(j)
                Next
            End If

            If Not NameColumns Is Nothing And Not Colors Is Nothing Then
                For k = 0 To NameColumns.Count - 1
                    If k + 1 < NameColumns.Count Then
                        sideEnd = NameColumns(k + 1) - 1
                    Else
                        sideEnd = colCount - 1
                    End If
                    For i = 1 To rowCount - 1
                        With .Cells(i + 1, NameColumns(k) + 1).Resize(1, sideEnd - NameColumns(k) + 1)
                            If CStr(Data(i, NameColumns(k))) = String.Empty Then
                                .Interior.ColorIndex = Colors(2 * k + 1)
                            Else
                                .Font.ColorIndex = Colors(2 * k)
                            End If
                        End With
                    Next
                Next
            End If

            If Not HideColumns Is Nothing Then
                For Each j In HideColumns
                    .Cells(1, j + 1).EntireColumn.Hidden = True
                Next
            End If
        End With
    End Sub

End Class
