' Helpers for a partial class that drive the Excel instance held in MyExcel. A shared property
' maps the saved table-style setting to a style value, and AddComment attaches a hidden comment to
' a cell, sizes it and sets its line weights. CheckSheetExists looks up a worksheet by name in the
' active workbook. CheckSheetName uses CheckString to strip forbidden characters, then creates the
' sheet if no sheet has that name. Errors are shown in a message box titled HeaderMsgBox, except
' in CheckSheetExists, which hides them and returns False.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Partial Public Class cSheetExcelBulkQuotes

   Private mDirectionOfData As velranoEnums.TypeDirectionOfData
   Private Shared mChartExcel As Microsoft.Office.Interop.Excel.Chart
   ' Title of the message boxes that report an error caught here.
   Private Const HeaderMsgBox As String = BulkQuotesXLManager.TitleProject

#Region "Properti"
   Public Shared ReadOnly Property StyleTableExcel() As velranoEnums.IndexTableStil
      Get
         ' Setting values 0 to 2 pick a colour style; 3 and every other value, negatives included,
         ' give no style.
         Select Case My.Settings.TableStyleIndex
            Case 0
               Return velranoEnums.IndexTableStil.IndexTableStillBlue
            Case 1
               Return velranoEnums.IndexTableStil.IndexTableStillGreen
            Case 2
               Return velranoEnums.IndexTableStil.IndexTableStillYellow
            Case 3
               Return velranoEnums.IndexTableStil.IndexTableStillNone
            Case Else
               Return velranoEnums.IndexTableStil.IndexTableStillNone
         End Select
      End Get
   End Property
   Public Property DirectionOfData() As velranoEnums.TypeDirectionOfData
      Get
         Return mDirectionOfData
      End Get
      Set(ByVal value As velranoEnums.TypeDirectionOfData)
         mDirectionOfData = value
      End Set
   End Property
#End Region
#Region "Method Konstruksi"
   Private Shared Sub AddComment(ByRef ATabsheet As String, ByRef AText As String, _
                                       ByRef ARange As String, _
                                       ByRef AWidth As Double, ByRef AHigh As Double, _
                                       ByRef AListLine As String)
      Try
         Dim oRng As Excel.Range
         Dim arrstr() As String
         Dim line As String
         Dim Row, Col, WidthLine As Int32
         Dim extract() As String


         oRng = CType(MyExcel.Worksheets(ATabsheet).range(ARange), _
                      Excel.Range)
         With oRng
            .AddComment()
            With .Comment
               .Visible = False
               .Text(AText)
               ' Both sizes must be above -1, so passing -1 for either keeps Excel's default
               ' comment size.
               If AWidth > -1 And AHigh > -1 Then
                  With .Shape
                     .Width = CSng(AWidth)
                     .Height = CSng(AHigh)
                  End With
               End If
               ' Each CRLF-separated line of AListLine is read as "row;column;width", and blank
               ' lines are skipped; for example "3;2;1" sets the line weight of the cell at row 3,
               ' column 2.
               If Len(AListLine) > 0 Then
                  With .Shape.OLEFormat.Object
                     .Line.Weight = False
                     arrstr = Split(AListLine, vbCrLf)
                     For Each line In arrstr
                        If Len(line.Trim) > 0 Then
                           extract = Split(line, ";")
                           ' A non-numeric field or a line with fewer than three fields throws
                           ' here, and the outer Catch reports it, so later lines are not
                           ' processed.
                           Row = CInt(extract(0))
                           Col = CInt(extract(1))
                           WidthLine = CInt(extract(2))
                           ' Entries whose row or column is 0 or less are parsed but change
                           ' nothing.
                           If Row > 0 And Col > 0 Then
                              With .Cells(RowIndex:=Row, ColumnIndex:=Col).Line
                                 .Weight = True
                              End With
                           End If
                        End If
                     Next
                  End With
               Else
                  .Shape.OLEFormat.Object.Line.Weight = True
               End If
            End With
         End With
      Catch ex As Exception
         MsgBox(ex.Message, MsgBoxStyle.OkOnly, HeaderMsgBox)
      End Try
   End Sub
   Public Shared Function CheckSheetExists(ByRef SheetName As String) As Boolean
      ' The result stays False when no name matches, and also when any exception occurs, because
      ' the Catch is empty.
      CheckSheetExists = False
      Try
         Dim Sht As Excel.Sheets
         Dim lrg As Int32
         Sht = MyExcel.ActiveWorkbook.Worksheets
         For lrg = 1 To Sht.Count
            ' CompareMethod.Text makes the match case-insensitive, so "Data" matches "DATA";
            ' worksheet indexes start at 1.
            If StrComp(Sht.Item(lrg).name.ToString, SheetName, CompareMethod.Text) = 0 Then
               Return True
            End If
         Next
         Sht = Nothing
      Catch ex As Exception
      End Try
   End Function



   Private Shared Function CheckSheetName(ByRef ASheetName As String) As String
      ' The cleaned name is returned even when no sheet is created; for example "Q1/Sales" becomes
      ' "Q1Sales". If nothing remains after cleaning, the lookup and creation are skipped.
      Dim sName As String = CStr(CheckString(ASheetName, "@#$%^&|<>\\/:?*.[]()'=!"))
      CheckSheetName = sName
      Try
         Dim res As Boolean = False
         If Len(sName) > 0 Then
            Dim Sht As Excel.Sheets
            Dim lrg As Int32
            Sht = MyExcel.ActiveWorkbook.Worksheets
            For lrg = 1 To Sht.Count
               If StrComp(Sht.Item(lrg).name.ToString, sName, CompareMethod.Text) = 0 Then
                  res = True : Exit For
               End If
            Next
            If Not res Then
               ' A new worksheet is added and named only when no existing sheet matched the
               ' cleaned name.
               Sht.Add().Name = sName
            End If
            Sht = Nothing
         End If
      Catch ex As Exception
         MsgBox(ex.Message, MsgBoxStyle.OkOnly, HeaderMsgBox)
      End Try
   End Function
   Private Shared Function CheckString(ByVal AString As String, ByVal AChars As String) As Object
      Dim lrg As Int32
      ' Each character of AChars is removed everywhere in AString, one character per pass; for
      ' example "a.b(c)" with ".()" gives "abc".
      For lrg = 1 To Len(AChars)
         AString = Replace(AString, Mid(AChars, lrg, 1), "")
      Next
      CheckString = AString
   End Function
#End Region
End Class
