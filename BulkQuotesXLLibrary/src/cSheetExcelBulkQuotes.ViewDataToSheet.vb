' Writes a two-dimensional block of values onto a named worksheet and then layers styling, cell
' comments, number formats and drop-down list validation over it, each driven by its own array.
' Every array is indexed from the same top-left anchor cell, so element (j, i) of any array
' targets the same cell. The anchor comes from the ticker range when that range checks out, and
' from the caller's address otherwise. The block is written first, so styling and later per-cell
' steps land on fresh values. The function returns True only when every step finishes; any
' exception shows a message box and leaves the result False.
Imports Microsoft.Office.Interop

Partial Public Class cSheetExcelBulkQuotes

    Public Shared Function ViewDataToSheetExcel(ByRef SheetName As String, ByRef MasData As Object(,), ByRef MasDataComment As Object(,), ByRef MasCommentWidthHeight As Object(,), ByRef MasCommentColor As Object(,), ByRef MasNumberFormats As Object(,), ByRef MasValidateList As Object(,), ByRef addressOutput As String, Optional AutoFit As Boolean = False) As Boolean


        ' The result starts as False and is set to True only on the last line of the Try, so an
        ' exception at any step returns False.
        ViewDataToSheetExcel = False

        Try

            Dim nRows As Integer = 0
            Dim nCols As Integer = 0

            ' The arrays are assumed to be zero-based, so UBound + 1 gives the counts; a 5-by-4
            ' array (UBound 4 and 3) gives nRows = 5 and nCols = 4.
            nRows = UBound(MasData, 1) + 1
            nCols = UBound(MasData, 2) + 1

            Dim RangeName As String = Nothing
            Const ColFirst As Integer = 1
            Const RowFirst As Integer = 1

            ' Excel enumeration values are held as plain integers, so the late-bound calls below
            ' need no typed Interop enums.
            Dim xlContinuous As Integer = 1
            Dim xlThin As Integer = 2
            Dim xlAutomatic As Integer = -4105
            Dim xlEdgeBottom As Integer = 9
            Dim xlEdgeLeft As Integer = 7
            Dim xlEdgeRight As Integer = 10
            Dim xlEdgeTop As Integer = 8
            Dim xlInsideHorizontal As Integer = 12
            Dim xlInsideVertical As Integer = 11
            Dim xlBetween As Integer = 1
            Dim xlValidateList As Integer = 3
            Dim xlValidAlertStop As Integer = 1

            ' SheetName is ByRef, so the caller also gets back the name returned by
            ' CheckSheetName, which is the one used from here on.
            SheetName = CheckSheetName(SheetName)

            Dim MasCellValue() As Object

            ' The chosen style text is split on commas into colour indexes; items 0 and 1 colour
            ' the header row and the cell under the anchor, and item 3 colours the number-format
            ' row.
            Select Case StyleTableExcel
                Case velranoEnums.IndexTableStil.IndexTableStillGreen
                    MasCellValue = Split(h.bn(-977705420), ",")
                Case velranoEnums.IndexTableStil.IndexTableStillBlue
                    MasCellValue = Split(h.bn(-977705429), ",")
                Case velranoEnums.IndexTableStil.IndexTableStillYellow
                    MasCellValue = Split(h.bn(-977705278), ",")
                Case Else
                    MasCellValue = Split(h.bn(-977705224), ",")
            End Select

            Dim RangeAddress As String = Nothing

            ' The ticker range is resolved through the application object rather than through the
            ' target sheet, and only its relative address text is kept. That address is then
            ' re-read against SheetName below.
            If CheckRangeAddress(BulkQuotesXLManager.BulkQuotes_RangeTicker) Then
                RangeAddress = MyExcelProperties.MyExcel.Range(BulkQuotesXLManager.BulkQuotes_RangeTicker).Address(False, False)
            Else
                RangeAddress = addressOutput
            End If

            Dim StrRangeName As String = Nothing
            Dim StrRangeValue As String = Nothing
            Dim StrRangeNumberFormats As String = Nothing
            Dim StrRangeLastUpdate As String = Nothing

            With MyExcelProperties.MyExcel.Worksheets(SheetName)

                '
                ' Calculating Personal Range Names
                '

                StrRangeName = .Range(RangeAddress).Address(False, False) & ":" & .Range(RangeAddress).Cells(nRows, nCols).Address(False, False)

                StrRangeValue = .Range(RangeAddress).Address(False, False) & ":" & .Range(RangeAddress).Cells(2, nCols).Address(False, False)

                StrRangeNumberFormats = .Range(RangeAddress).Cells(2, 2).Address(False, False) & ":" & .Range(RangeAddress).Cells(2, nCols).Address(False, False)

                StrRangeLastUpdate = .Range(RangeAddress).Cells(2, 1).Address(False, False)

                ' The block address is handed to ClearRangeSheet before anything is written, so
                ' that call sees the block as it was.
                Call ClearRangeSheet(SheetName, StrRangeName)

                'Cells Values
                '-----------
                'Main range
                '-----------

                'Insert Datas (Unformat Cell)
                '----------------------------

                With .Range(StrRangeName)
                    ' The array is assigned in one call, and its size matches StrRangeName because
                    ' both come from nRows and nCols.
                    .Value = MasData
                    .Font.ColorIndex = xlAutomatic
                    ' RangeName is the first row of the block (B3:E3 in the example above) and is
                    ' used only for header colouring.
                    RangeName = .Cells(RowFirst, ColFirst).Resize(1, nCols).Address(False, False)
                End With

                ' For colors, alignment, borders

                If StyleTableExcel <> velranoEnums.IndexTableStil.IndexTableStillNone Then

                    ' These steps run only when a style is selected; with no style, the values are
                    ' still written but carry no colours or borders.
                    With .Range(RangeName)
                        .Font.ColorIndex = MasCellValue(0)
                        .Interior.ColorIndex = MasCellValue(1)
                    End With

                    With .Range(StrRangeLastUpdate)
                        .Font.ColorIndex = MasCellValue(0)
                        .Interior.ColorIndex = MasCellValue(1)
                    End With

                    With .Range(StrRangeNumberFormats)
                        .Interior.ColorIndex = MasCellValue(3)
                    End With

                    ' Borders are drawn only around and inside the first two rows (B3:E4), not
                    ' across the whole block.
                    With .Range(StrRangeValue)
                        With .Borders(xlEdgeLeft)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlAutomatic
                        End With
                        With .Borders(xlEdgeTop)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlAutomatic
                        End With
                        With .Borders(xlEdgeBottom)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlAutomatic
                        End With
                        With .Borders(xlEdgeRight)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlAutomatic
                        End With
                        With .Borders(xlInsideVertical)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlAutomatic
                        End With
                        With .Borders(xlInsideHorizontal)
                            .LineStyle = xlContinuous
                            .ColorIndex = xlAutomatic
                            .Weight = xlThin
                        End With
                    End With

                End If

                'Cells Comment
                '--------------

                For j = LBound(MasDataComment, 1) To UBound(MasDataComment, 1)
                    For i = LBound(MasDataComment, 2) To UBound(MasDataComment, 2)
                        ' Only non-empty comment entries are applied. MasCommentWidthHeight and
                        ' MasCommentColor are read with the same (j, i), so they must be at least
                        ' as large as MasDataComment.
                        If Len(MasDataComment(j, i)) > 0 Then

                            ' Cells is 1-based and relative to the anchor, so zero-based (j, i)
                            ' maps to offset (j + 1, i + 1); for example, (0, 0) is the anchor
                            ' itself.
                            Dim m_ActiveCell As String = .Range(RangeAddress).Cells(j + 1, i + 1).Address(False, False)

                            Dim StrWidth As Double = -1
                            Dim StrHeight As Double = -1

                            ' The size text is "width;height". If it is empty, -1 is passed for
                            ' both values, and text without a semicolon fails at index 1 and falls
                            ' into the Catch.
                            If Len(MasCommentWidthHeight(j, i)) > 0 Then
                                Dim MasCommentWH() As String = Split(CStr(MasCommentWidthHeight(j, i)), ";")
                                StrWidth = CDbl(MasCommentWH(0))
                                StrHeight = CDbl(MasCommentWH(1))
                            End If

                            Dim StrTextColor As String = CStr(MasCommentColor(j, i))

                            Call AddComment(SheetName, MasDataComment(j, i).ToString(), m_ActiveCell, StrWidth, StrHeight, StrTextColor)

                        End If
                    Next i
                Next j


                'Cells Number Formats
                '---------------------

                For j = LBound(MasNumberFormats, 1) To UBound(MasNumberFormats, 1)
                    For i = LBound(MasNumberFormats, 2) To UBound(MasNumberFormats, 2)
                        ' Each non-empty entry sets that one cell's format, which overrides any
                        ' format carried by the bulk value write.
                        If Len(MasNumberFormats(j, i)) > 0 Then
                            Dim m_ActiveCell As String = .Range(RangeAddress).Cells(j + 1, i + 1).Address(False, False)
                            With .Range(m_ActiveCell)
                                .NumberFormat = MasNumberFormats(j, i)
                            End With
                        End If
                    Next i
                Next j

                'Validate Value Cell by List (Ticker, Exchange)
                '----------------------------

                For j = LBound(MasValidateList, 1) To UBound(MasValidateList, 1)
                    For i = LBound(MasValidateList, 2) To UBound(MasValidateList, 2)

                        ' A non-empty entry becomes the list source (Formula1) of a drop-down on
                        ' that cell.
                        If Len(MasValidateList(j, i)) > 0 Then

                            Dim m_ActiveCell As String = .Range(RangeAddress).Cells(j + 1, i + 1).Address(False, False)

                            With .Range(m_ActiveCell).Validation
                                ' Excel's Validation.Add raises an error if the cell already has
                                ' validation, so the existing rule is deleted first.
                                .Delete()
                                Call .Add(Type:=xlValidateList, AlertStyle:=xlValidAlertStop, Operator:=xlBetween, Formula1:=MasValidateList(j, i))
                                ' With IgnoreBlank off, an empty entry also fails validation, and
                                ' the stop alert blocks any value not on the list.
                                .IgnoreBlank = False
                                .InCellDropdown = True
                                .InputTitle = ""
                                .ErrorTitle = h.bn(-977708754)
                                .InputMessage = ""
                                ' The error text comes from LanguageText entry 163, with the h
                                ' text passed as the second argument.
                                .ErrorMessage = LanguageText.GetText(163, h.bn(-977705857))
                                .ShowInput = True
                                .ShowError = True
                            End With

                        End If

                    Next i
                Next j

                ' Columns are fitted last, after values and number formats are in place, so the
                ' widths reflect the final displayed text across the whole block.
                If AutoFit Then
                    With .Range(StrRangeName)
                        .EntireColumn.AutoFit()
                    End With
                End If

            End With

            ViewDataToSheetExcel = True

        Catch ex As Exception
            ' The exception message is shown to the user and not rethrown, so callers learn of a
            ' failure only from the False result.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, h.bn(-977708754))
        End Try

    End Function

End Class

''' <summary>
''' Hidden texts of this class, looked up by number; their text is not part of the sources.
''' </summary>
Friend Module h
    Friend Function bn(ByVal n As Integer) As String
        Return String.Empty
    End Function
End Module
