' Exports price columns from an Excel worksheet to a file in one of several formats, and has
' helpers that find or write a symbol row in a two-column table and delete a file. ExportData
' makes sure the destination folder exists, asks ObrabotkaActiveWorkBookWorkSheet for the address
' of each column, reads those ranges into arrays, and hands them to the writer chosen by the
' format. All workbook access goes through MyExcelProperties.MyExcel, with Option Strict Off
' allowing its late-bound calls. The functions catch every exception and report failure through
' their return values instead of raising it.
Option Strict Off
Option Explicit On


Imports System.IO
Imports System.Threading.Thread
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Imports System.Text


Partial Public Class cSheetExcelBulkQuotes
    ''' <summary>
    ''' Returns the array row whose column 1 matches nameSumbol and whose column 2 matches
    ''' nameNasdaqend. If no row matches, it returns the row just past the end of the array.
    ''' </summary>
    Private Shared Function FindTickerRow(ByRef SumbolRng(,) As Object, ByRef nameSumbol As String, ByRef nameNasdaqend As String) As Integer
        Const cRowAddressNameSumbol As Integer = 2
        ' Starts at 2, so an exception before the scan finishes (for example UBound on a Nothing
        ' array) makes the function return 2.
        Dim cRowAddressNameNasdaqend As Integer = cRowAddressNameSumbol

        Dim i As Integer
        Dim flag As Boolean

        Try

            flag = False
            cRowAddressNameNasdaqend = 2
            ' Walks only the first dimension. Column 1 holds the symbol and column 2 holds
            ' nameNasdaqend.
            For i = LBound(SumbolRng, 1) To UBound(SumbolRng, 1)
                ' Empty worksheet cells come back as Nothing, so a row is compared only when both
                ' of its cells have values.
                If SumbolRng(i, 1) IsNot Nothing And SumbolRng(i, 2) IsNot Nothing Then
                    ' CompareMethod.Text ignores case, so "msft" matches "MSFT". With Option
                    ' Strict Off, cells that hold numbers are converted to strings for the
                    ' comparison.
                    If StrComp(SumbolRng(i, 1), nameSumbol, CompareMethod.Text) = 0 And _
                       StrComp(SumbolRng(i, 2), nameNasdaqend, CompareMethod.Text) = 0 Then
                        cRowAddressNameNasdaqend = i
                        flag = True
                        Exit For
                    End If
                End If
            Next i
            ' For a 1-based array with rows 1 to 5 and no match, this gives 5 - 1 + 2 = 6, the
            ' first row after the data.
            If flag = False Then cRowAddressNameNasdaqend = UBound(SumbolRng) - LBound(SumbolRng) + cRowAddressNameSumbol
        Catch ex As Exception

        End Try
        Return cRowAddressNameNasdaqend
    End Function


    ''' <summary>
    ''' Cell addresses are worked out from the SheetSource range but written on sheetDestination.
    ''' For SheetSource "B5:D10", the symbol goes to B5, nameNasdaqend to C5, both with D5's formats.
    ''' </summary>
    Private Shared Sub AppendTicker(ByRef sheetDestination As String, ByRef SheetSource As String, ByVal nameSumbol As String, ByVal nameNasdaqend As String)
        Dim sDestination As String
        Dim cCellSource As String

        Const cColAddressDestination As Integer = 1
        Const cRowAddressCopyDestination As Integer = 1

        ' Address(False, False) returns a relative address such as "D5", with no $ signs and no
        ' sheet name. That lets an address computed from SheetSource be reused on
        ' sheetDestination.
        With MyExcelProperties.MyExcel

            'Find Name_Asset
            cCellSource = .Range(SheetSource).Cells(cRowAddressCopyDestination, 3).Address(False, False)
            'Next Line !!
            sDestination = .Range(SheetSource).Cells(cRowAddressCopyDestination, cColAddressDestination).Address(False, False)
            'Paste Name_Asset !!
            With .Worksheets(sheetDestination)
                ' The symbol goes into the first column of the SheetSource range, on the
                ' destination sheet.
                .Range(sDestination).Value2 = nameSumbol
                ' The copied cell's formats are what PasteSpecial below applies.
                .Range(cCellSource).Copy()
                .Range(sDestination).PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            End With

            ' Clearing CutCopyMode ends Excel's copy mode, so the next paste does not reuse this
            ' copy.
            .Application.CutCopyMode = False

            'Find Name_Asset
            sDestination = .Range(SheetSource).Cells(cRowAddressCopyDestination, 2).Address(False, False)
            'Paste Name_Asset !!
            With .Worksheets(sheetDestination)
                .Range(sDestination).Value2 = nameNasdaqend
                ' The copy is repeated because setting CutCopyMode to False above discarded the
                ' earlier one.
                .Range(cCellSource).Copy()
                .Range(sDestination).PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            End With
            .Application.CutCopyMode = False
        End With

    End Sub


    ''' <summary>
    ''' Returns True only when the folder exists or was created, the ranges were read, and the
    ''' chosen writer reported success. Any exception or writer failure leaves the result False.
    ''' </summary>
    Public Shared Function ExportData( _
            ByVal SheetName As String, _
            ByVal Ticker As String, _
            ByVal StartAddressOutput As String, _
            ByVal typeDataFormat As velranoEnums.typeDataFormatExportData, _
            ByVal DestinationPath As String, _
            ByVal Periodicity As String _
                                      ) As Boolean
        '/////////////////////////////////////////////////
        'Main function Exports sheet-template in ASCII file
        '/////////////////////////////////////////////////
        Dim Export As Boolean = False
        Dim strD, strC, strO, strH, strL, strV, strOI, strCA, strAux1, strAux2 As String
        Dim dirD, dirC, dirO, dirH, dirL, dirV, dirOI, dirCA, dirAux As Object(,)
        Dim RowCount As Integer
        Dim sDirectory As String
        Dim buff As String
        Dim intUbound As Integer
        Dim sFSO As String

        Try

            ' When the destination folder is missing, the path is rebuilt one segment at a time
            ' and each missing level is created.
            If Not (My.Computer.FileSystem.DirectoryExists(DestinationPath)) Then
                '/////////////////////////////////
                'Create folder (if not exist ) !
                '/////////////////////////////////
                buff = DestinationPath
                Dim File() As String = buff.Split("\"c)

                ' The first segment, normally the drive such as "C:", must already exist.
                ' Otherwise nothing is created and the export fails.
                sDirectory = File(0)

                If (My.Computer.FileSystem.DirectoryExists(sDirectory)) Then
                    Dim CreateDirectory As String
                    CreateDirectory = Nothing
                    For Each item As String In File
                        ' For "C:\Data\Quotes" the loop checks "C:\", then "C:\Data\", then
                        ' "C:\Data\Quotes\", and creates whichever of them are missing.
                        CreateDirectory = CreateDirectory + item + "\"
                        If (Not My.Computer.FileSystem.DirectoryExists(CreateDirectory)) Then
                            '===========================================
                            My.Computer.FileSystem.CreateDirectory(CreateDirectory)
                            '===========================================
                        End If
                        If (My.Computer.FileSystem.DirectoryExists(CreateDirectory)) Then Continue For
                        ' A level that still does not exist after CreateDirectory stops the
                        ' export, and the function returns False.
                        Exit Try
                    Next
                Else
                    Exit Try
                End If
            End If

            ' All addresses and arrays start as Nothing. Any address still Nothing after the call
            ' below is treated as an absent column and skipped.
            strD = Nothing : strO = Nothing : strH = Nothing
            strL = Nothing : strC = Nothing : strV = Nothing
            strOI = Nothing : strCA = Nothing
            strAux1 = Nothing : strAux2 = Nothing
            dirD = Nothing : dirO = Nothing : dirH = Nothing
            dirL = Nothing : dirC = Nothing : dirV = Nothing
            dirOI = Nothing : dirCA = Nothing : dirAux = Nothing

            ' The call takes CA before OI, unlike the order used everywhere else here, so its
            ' arguments must stay in this order.
            ObrabotkaActiveWorkBookWorkSheet( _
                                            SheetName, _
                                            StartAddressOutput, _
                                            strD, strO, strH, strL, strC, strV, _
                                            strCA, strOI, strAux1, strAux2 _
                                            )
            ' intUbound becomes the shortest column length and is passed to every writer as the
            ' row count.
            intUbound = 0
            RowCount = 0
            With MyExcelProperties.MyExcel
                With .Worksheets(SheetName)
                    If Not strD Is Nothing Then
                        With .Range(strD)
                            ' Value of a multi-cell range is a 1-based two-dimensional array. A
                            ' single cell returns a scalar, which cannot be assigned to Object(,),
                            ' so the export returns False.
                            dirD = .Value
                            ' The date column sets the starting count. If D has 100 rows and C has
                            ' 98, intUbound ends at 98. Without a date column intUbound stays 0,
                            ' because no later count is less than 0.
                            RowCount = UBound(dirD) - LBound(dirD) + 1
                            intUbound = RowCount
                        End With
                    End If ' Export D

                    If Not strO Is Nothing Then
                        With .Range(strO)
                            ' Value2 returns dates as serial numbers, while Value, used for the
                            ' date column, returns Date values. The writers therefore receive dirD
                            ' as real dates.
                            dirO = .Value2
                            RowCount = UBound(dirO) - LBound(dirO) + 1
                            ' Keeping the minimum means writers index only rows that every present
                            ' column has.
                            If RowCount < intUbound Then intUbound = RowCount
                        End With
                    End If ' Export O

                    If Not strH Is Nothing Then
                        With .Range(strH)
                            dirH = .Value2
                            RowCount = UBound(dirH) - LBound(dirH) + 1
                            If RowCount < intUbound Then intUbound = RowCount
                        End With
                    End If ' Export H

                    If Not strL Is Nothing Then
                        With .Range(strL)
                            dirL = .Value2
                            RowCount = UBound(dirL) - LBound(dirL) + 1
                            If RowCount < intUbound Then intUbound = RowCount
                        End With
                    End If ' Export L

                    If Not strC Is Nothing Then
                        With .Range(strC)
                            dirC = .Value2
                            RowCount = UBound(dirC) - LBound(dirC) + 1
                            If RowCount < intUbound Then intUbound = RowCount
                        End With
                    End If ' Export C

                    If Not strV Is Nothing Then
                        With .Range(strV)
                            dirV = .Value2
                            RowCount = UBound(dirV) - LBound(dirV) + 1
                            If RowCount < intUbound Then intUbound = RowCount
                        End With
                    End If ' Export V

                    If Not strOI Is Nothing Then
                        With .Range(strOI)
                            dirOI = .Value2
                            RowCount = UBound(dirOI) - LBound(dirOI) + 1
                            If RowCount < intUbound Then intUbound = RowCount
                        End With
                    End If ' Export OI

                    If Not strCA Is Nothing Then
                        With .Range(strCA)
                            dirCA = .Value2
                            RowCount = UBound(dirCA) - LBound(dirCA) + 1
                            If RowCount < intUbound Then intUbound = RowCount
                        End With
                    End If ' Export CA

                End With
            End With

            sFSO = Nothing

            ' Every file name is the path, a backslash, the upper-cased ticker, the first letter
            ' of the upper-cased periodicity, and a format extension. For ticker "msft",
            ' periodicity "daily" and ASCII, that is "MSFT.D.asc".
            Select Case typeDataFormat
                Case velranoEnums.typeDataFormatExportData.ASCII
                    ' A writer that returns False jumps out through Exit Try, skipping the success
                    ' flag.
                    sFSO = DestinationPath & "\" & Ticker.ToUpper() & "." & Left(Periodicity.ToUpper(), 1) & ".asc"
                    ' exportdati is overloaded. The number and types of the arguments pick which
                    ' writer runs, so changing the argument list can switch the file format.
                    If Not exportdati(Ticker, intUbound, sFSO, _
                                dirD, dirO, dirH, dirL, dirC, dirV) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.SC_4
                    sFSO = DestinationPath & "\" & Ticker.ToUpper() &
                                                        "." & Left(Periodicity.ToUpper(), 1) & ".sc4"
                    If Not exportdatitxt(Ticker, intUbound, sFSO, _
                                dirD, dirO, dirH, dirL, dirC, dirV) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.Metastock
                    Dim i As String = Left(Periodicity.ToUpper(), 1)

                    sFSO = DestinationPath & "\" & _
                                Ticker.ToUpper() & "." & i & ".txt"
                    ' The Metastock text writer also gets the periodicity letter and the CA
                    ' column.
                    If Not exportdati(Ticker, intUbound, sFSO, i, dirD, dirO, dirH, dirL, dirC, dirV, dirCA) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.Metastock_m
                    Dim i As String = Left(Periodicity.ToUpper(), 1)

                    sFSO = DestinationPath & "\" & _
                                Ticker.ToUpper() & "." & i & ".m"
                    ' Metastock_m uses the exportdaticsv overload that takes the ticker, which is
                    ' not the same overload as the CSV case.
                    If Not exportdaticsv(Ticker, intUbound, sFSO, _
                                dirD, dirO, dirH, dirL, dirC, dirV) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.Metastock_d
                    Dim i As String = Left(Periodicity.ToUpper(), 1)

                    sFSO = DestinationPath & "\" & _
                                Ticker.ToUpper() & "." & i & ".dat"
                    ' Metastock_d and Metastock_r build the same ".dat" file name. They differ
                    ' only in which overload writes it.
                    If Not exportdati(Ticker, intUbound, sFSO, i, dirD, dirO, dirH, dirL, dirC, dirV) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.Metastock_r
                    Dim i As String = Left(Periodicity.ToUpper(), 1)

                    sFSO = DestinationPath & "\" & Ticker.ToUpper() & _
                                "." & i & ".dat"
                    ' Only the dates and closes are passed for Metastock_r.
                    If Not exportdati(intUbound, sFSO, dirD, dirC) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.tsv
                    Dim i As String = Left(Periodicity.ToUpper(), 1)
                    sFSO = DestinationPath & "\" & Ticker.ToUpper() & _
                                                            "." & i & ".tsv"
                    ' The tsv writer takes no ticker and gets six columns.
                    If Not exportdati(intUbound, sFSO, _
                                                    dirD, dirO, dirH, dirL, dirC, dirV) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.CSV
                    Dim I0 As String = Left(Periodicity.ToUpper(), 1)
                    sFSO = DestinationPath & "\" & Ticker.ToUpper() & _
                                                            "." & I0 & ".csv"
                    If Not exportdaticsv(intUbound, sFSO, _
                                                  dirD, dirO, dirH, dirL, dirC, dirV) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.Quicken
                    Dim i As String = Left(Periodicity.ToUpper(), 1)
                    sFSO = DestinationPath & "\" & Ticker.ToUpper() & _
                                                            "." & i & ".csv"
                    ' Quicken gets only the dates and closes, and its file name is the same as the
                    ' one the CSV case builds.
                    If Not TraceBulkQuotesTableData(Ticker, intUbound, sFSO, dirD, dirC) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.Excel
                    Dim i As String = Left(Periodicity.ToUpper(), 1)
                    sFSO = DestinationPath & "\" & Ticker.ToUpper() & _
                                            "." & i & ".xls"
                    If Not TraceBulkQuotesTableData(Ticker, intUbound, sFSO, _
                                                dirD, dirO, dirH, dirL, dirC, dirV, dirCA) Then Exit Try
                Case velranoEnums.typeDataFormatExportData.Walmaster
                    Dim i As String = Left(Periodicity.ToUpper(), 1)
                    sFSO = DestinationPath & "\" & Ticker.ToUpper() & _
                                            "." & i & ".wef"
                    ' Walmaster uses the Plain writer with all seven columns including CA.
                    If Not TraceBulkQuotesTableDataPlain(Ticker, intUbound, sFSO, _
                    dirD, dirO, dirH, dirL, dirC, dirV, dirCA) Then Exit Try

                Case velranoEnums.typeDataFormatExportData.Metastock_db
                    Dim period As String = Left(Periodicity.ToUpper(), 1)
                    sFSO = DestinationPath & "\" & Ticker.ToUpper() & _
                                            "." & period & ".daily"

                    ' Metastock_db passes the periodicity letter before the columns, which selects
                    ' a different TraceBulkQuotesTableDataPlain overload than Walmaster.
                    If Not TraceBulkQuotesTableDataPlain(Ticker, intUbound, sFSO, period, _
                    dirD, dirO, dirH, dirL, dirC, dirV, dirCA) Then Exit Try
            End Select

            ' Reached only when no Exit Try fired and no exception was thrown.
            Export = True
        Catch ex As Exception

        Finally
        End Try

        ' The empty Catch turns any exception, such as a wrong sheet name or a single-cell range,
        ' into a False result.
        Return Export
    End Function

#Region "Delete Ticker file"

    ''' <summary>
    ''' Deletes the file at the path given in SumbolName. Returns True when the file no longer
    ''' exists afterwards, including when it never existed.
    ''' </summary>
    Private Shared Function reset_archivio( _
           ByRef SumbolName As String _
                                      ) As Boolean
        '/////////////////////////////////////////////////
        'Delete file
        '/////////////////////////////////////////////////
        Dim Delete As Boolean = False
        Try
            If (My.Computer.FileSystem.FileExists(SumbolName)) Then
                My.Computer.FileSystem.DeleteFile(SumbolName)
            End If

            ' Checking again after the delete makes the result depend on the file really being
            ' gone.
            If (My.Computer.FileSystem.FileExists(SumbolName)) Then Exit Try

            ' An exception during deletion, such as a file that is in use or access being denied,
            ' skips this line and returns False.
            Delete = True
        Catch ex As Exception
        Finally
        End Try

        Return Delete
    End Function
#End Region

End Class
