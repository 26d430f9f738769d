' Turns semicolon-separated field requests and delimited data strings into arrays through
' cSheetExcelBulkQuotes, then passes them on to transpose, chart or lag routines.
' Macro_VectorTranspose prepares one array per requested field, then hands the date array and one
' value array to TransposeData. ProverkakeyTool_StockChart forwards chart options along with a
' worksheet looked up by name. LagSeries prepares a series from text and shifts it through its
' array overload. Two small mappers turn a format name into an export enum and a stored setting
' into a chart type name. Each method that uses Try returns False or Nothing on an exception
' instead of raising it.
Imports System.Math


Partial Public Class cRumMacros

#Region "Objects"
    '################################################################################
    '#                               Objects Declaration                            #
    '################################################################################
#End Region

#Region "Properties"
    '################################################################################
    '#                               Objects Properties                             #
    '################################################################################
#End Region

#Region "Methods"
    '################################################################################
    '#                               Objects Methods                                #
    '################################################################################
    Private Shared Function Macro_VectorTranspose(ByRef psDataFieldName As String, ByRef psDirectory As String, ByRef psListFiles As String, ByRef psStocks As String, ByRef psQuotesDate As String, ByRef psFields As String, ByRef psFiles As String, ByRef psClose As String, ByRef psHigh As String, ByRef psLow As String, ByRef psOpen As String, ByRef psDayOfTheWeek As String, ByRef psVolume As String, ByRef psInterest As String, ByRef pdrOrder As velranoEnums.Order) As Boolean

        ' Stays False unless execution reaches the assignment after the transpose, so any Exit Try
        ' or caught exception reports failure.
        Dim lbRetVal As Boolean = False
        Try
            Dim ladtDate() As DateTime = Nothing
            Dim ladtOpen() As Double = Nothing
            Dim ladtClose() As Double = Nothing
            Dim ladtHigh() As Double = Nothing
            Dim ladtLow() As Double = Nothing
            Dim ladtDayWeek() As Integer = Nothing
            Dim ladtVolume() As Double = Nothing
            Dim ladtOpenInterest() As Double = Nothing
            Dim lasData() As String
            ' Field names are compared in upper case and names not listed are ignored, so
            ' "date;Close" prepares ladtDate and ladtClose.
            lasData = psFields.Split(";"c)
            Dim lsData As String
            For Each lsData In lasData
                Select Case lsData.ToUpper
                    Case "DATE"
                        ' A failed date preparation ends the whole call with False; the date array
                        ' is built from psFiles.
                        If Not cSheetExcelBulkQuotes.PrepareDataDate(ladtDate, psDataFieldName, psFiles, pdrOrder) Then
                            Exit Try
                        End If
                    Case "CLOSE"
                        cSheetExcelBulkQuotes.PrepareData(ladtClose, psDataFieldName, psClose, pdrOrder)
                    Case "OPEN"
                        cSheetExcelBulkQuotes.PrepareData(ladtOpen, psDataFieldName, psOpen, pdrOrder)
                    Case "HIGH"
                        cSheetExcelBulkQuotes.PrepareData(ladtHigh, psDataFieldName, psHigh, pdrOrder)
                    Case "LOW"
                        cSheetExcelBulkQuotes.PrepareData(ladtLow, psDataFieldName, psLow, pdrOrder)
                    Case "INTEREST"
                        cSheetExcelBulkQuotes.PrepareData(ladtOpenInterest, psDataFieldName, psInterest, pdrOrder)
                    Case "VOLUME"
                        cSheetExcelBulkQuotes.PrepareData(ladtVolume, psDataFieldName, psVolume, pdrOrder)
                End Select
            Next
            ' Only one value series is transposed, picked by the fixed priority Open, Close, High,
            ' Low, Interest, Volume whatever the order in psFields. For example,
            ' "Date;Volume;Close" transposes Close. ladtDate is passed as it stands, which is
            ' Nothing if DATE was not requested.
            If ladtOpen IsNot Nothing Then
                If Not cSheetExcelBulkQuotes.TransposeData(psDirectory, psListFiles, psStocks, psQuotesDate, ladtDate, ladtOpen) Then
                    Exit Try
                End If
            ElseIf ladtClose IsNot Nothing Then
                If Not cSheetExcelBulkQuotes.TransposeData(psDirectory, psListFiles, psStocks, psQuotesDate, ladtDate, ladtClose) Then
                    Exit Try
                End If
            ElseIf ladtHigh IsNot Nothing Then
                If Not cSheetExcelBulkQuotes.TransposeData(psDirectory, psListFiles, psStocks, psQuotesDate, ladtDate, ladtHigh) Then
                    Exit Try
                End If
            ElseIf ladtLow IsNot Nothing Then
                If Not cSheetExcelBulkQuotes.TransposeData(psDirectory, psListFiles, psStocks, psQuotesDate, ladtDate, ladtLow) Then
                    Exit Try
                End If
            ElseIf ladtOpenInterest IsNot Nothing Then
                If Not cSheetExcelBulkQuotes.TransposeData(psDirectory, psListFiles, psStocks, psQuotesDate, ladtDate, ladtOpenInterest) Then
                    Exit Try
                End If
            ElseIf ladtVolume IsNot Nothing Then
                If Not cSheetExcelBulkQuotes.TransposeData(psDirectory, psListFiles, psStocks, psQuotesDate, ladtDate, ladtVolume) Then
                    Exit Try
                End If
            Else
                ' With no value array prepared there is nothing to transpose, so the call returns
                ' False.
                Exit Try
            End If

            lbRetVal = True
        Catch ex As Exception

        End Try
        Return lbRetVal

    End Function

    ''' <summary>
    ''' Matching is on the upper-cased name, so "metastock(d)" gives Metastock_d; any name not
    ''' listed gives None.
    ''' </summary>
    Private Shared Function GetDataFormatExportData(ByVal psTypeData As String) As velranoEnums.typeDataFormatExportData

        Dim lee As velranoEnums.typeDataFormatExportData

        Select Case psTypeData.ToUpper
            Case "ASCII"
                lee = velranoEnums.typeDataFormatExportData.ASCII

            Case "SC_4"
                lee = velranoEnums.typeDataFormatExportData.SC_4

            Case "METASTOCK"
                lee = velranoEnums.typeDataFormatExportData.Metastock

            Case "METASTOCK(D)"
                lee = velranoEnums.typeDataFormatExportData.Metastock_d

            Case "METASTOCK(DB)"
                lee = velranoEnums.typeDataFormatExportData.Metastock_db

            Case "METASTOCK(M)"
                lee = velranoEnums.typeDataFormatExportData.Metastock_m

            Case "METASTOCK(R)"
                lee = velranoEnums.typeDataFormatExportData.Metastock_r

            Case "TAB SEPARATED VALUES"
                lee = velranoEnums.typeDataFormatExportData.tsv

            Case "COMMA SEPARATED VALUES"
                lee = velranoEnums.typeDataFormatExportData.CSV

            Case "QUICKEN"
                lee = velranoEnums.typeDataFormatExportData.Quicken

            Case "EXCEL"
                lee = velranoEnums.typeDataFormatExportData.Excel

            Case "WALMASTER"
                lee = velranoEnums.typeDataFormatExportData.Walmaster

            Case Else
                lee = velranoEnums.typeDataFormatExportData.None
        End Select

        Return lee
    End Function

    ''' <summary>
    ''' Returns True only when StockChart returns True; an exception from the sheet lookup or the
    ''' chart call is caught and gives False.
    ''' </summary>
    Private Shared Function ProverkakeyTool_StockChart(ByRef psDummy As String, ByRef psQuotes As String, ByRef psFields As String,
                                             ByRef psTypeChart As String, ByRef psFilesList As String,
                                             ByRef pdTopScale As Double, ByRef pdBottomScale As Double,
                                             ByRef psYFields As String, ByRef psY2Fields As String,
                                             ByRef psZFields As String, ByRef psAxisTitles As String,
                                             ByRef psMainTitle As String, ByRef psPlotLines As String,
                                             ByRef psNumLines As String, ByRef psZAxisTitle As String,
                                             ByRef psSortOrder As String) As Boolean
        Dim lbRetVal As Boolean = False
        Try
            ' The worksheet is found by the name in psDummy in the shared Excel instance, and an
            ' unknown name throws into the Catch. CLng rounds the scales half to even, so 2.5
            ' becomes 2 and 3.5 becomes 4.
            If cSheetExcelBulkQuotes.StockChart(psQuotes, psFields,
                                                8, psFilesList, CLng(pdTopScale), CLng(pdBottomScale),
                                                 CType(MyExcelProperties.MyExcel.Worksheets(psDummy), Microsoft.Office.Interop.Excel.Worksheet), psYFields, psY2Fields, psZFields, psAxisTitles, psMainTitle, psPlotLines, psNumLines, psZAxisTitle, psSortOrder) Then
                lbRetVal = True
            End If
        Catch ex As Exception

        End Try
        Return lbRetVal

    End Function

    ''' <summary>
    ''' Maps the stored TypeChart setting 0, 1 or 2 to its chart name.
    ''' </summary>
    Private Shared Function ProverkaStringDefaultChart() As String


        Select Case My.Settings.TypeChart
            Case 0
                Return "LINES"
            Case 1
                Return "CANDLESTICK"
            Case 2
                Return "BARS"
        End Select

        ' Any other setting value falls back to the same result as 0.
        Return "LINES"
    End Function


    ''' <summary>
    ''' Prepares a numeric series from psData with the given order, then lags it. Returns Nothing if
    ''' PrepareData reports failure or anything throws.
    ''' </summary>
    Private Shared Function LagSeries(ByRef psDummy As String, ByRef psData As String, ByRef pdNumPeriods As Integer, ByRef pdrOrder As velranoEnums.Order) As Double()
        Dim lrRetVal() As Double = Nothing
        Try
            Dim logarray() As Double = Nothing
            Dim lrArray() As Double = Nothing
            If cSheetExcelBulkQuotes.PrepareData(logarray, psDummy, psData, pdrOrder) Then
                ' The Integer period count widens to Long, which selects the array overload below.
                lrArray = LagSeries(logarray, pdNumPeriods)
                lrRetVal = lrArray
            End If
        Catch ex As Exception
        End Try


        Return lrRetVal
    End Function

    ''' <summary>
    ''' Shifts the series later by pdNumPeriods and fills the first positions with 0, keeping the
    ''' length. For example, {5,6,7,8} lagged by 2 gives {0,0,5,6}. A lag of 0 copies the values,
    ''' and a lag at or above the length gives all zeros.
    ''' </summary>
    Private Shared Function LagSeries(ByVal pdArray() As Double, ByVal pdNumPeriods As Long) As Double()

        Dim ldCount As Long
        Dim lrRetVal() As Double = Nothing

        ' The result array gets the same upper bound as the input, so index i of the result lines
        ' up with index i of the input.
        Dim ldUbound As Long = UBound(pdArray)
        ReDim lrRetVal(ldUbound)


        For ldCount = 0 To ldUbound

            If ldCount < pdNumPeriods Then
                lrRetVal(ldCount) = 0
            Else
                ' Takes the value pdNumPeriods positions earlier, so index 3 with a lag of 2 reads
                ' input index 1.
                lrRetVal(ldCount) = pdArray(ldCount - pdNumPeriods)
            End If

        Next ldCount

        Return lrRetVal

    End Function


#End Region


End Class
