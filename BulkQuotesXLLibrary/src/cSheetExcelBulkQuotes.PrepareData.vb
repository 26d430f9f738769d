' Moves data between worksheet ranges and .NET arrays in both directions. The PrepareData family
' reads the first column of a checked range address into a zero-based array, in sheet order or
' reversed, and puts a default value in blank cells. PrepareDataHLOCV builds on PrepareData,
' loading up to five price or volume columns into one matrix. ReturnAddressRngToCell and
' ReturnColumnAddress build an address that runs from below a header down to the sheet's last used
' row. ConvertOutputData and PrintOutput go the other way: they reshape results into a column and
' write them with title, number format, colours and filters.
Imports BulkQuotesXLLibrary.velranoEnums
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class cSheetExcelBulkQuotes

    Public Shared Function PrepareData(ByRef mData() As Double, ByRef SheetName As String, ByRef Address As String, ByRef Order As velranoEnums.Order) As Boolean
        PrepareData = False
        Try
            If CheckRangeAddress(Address) Then
                Dim MySheet As Excel.Range = MyExcel.Worksheets(SheetName).Range(Address)
                Dim lRows As Integer
                lRows = MySheet.Rows.Count
                ReDim mData(lRows - 1)
                Dim myValues As Object
                ' A multi-cell Range.Value is a 1-based two-dimensional array, which is why the
                ' loop reads row i + 1, column 1.
                myValues = MySheet.Value
                Dim i As Integer, j As Integer
                If Order = velranoEnums.Order.Ascending Then
                    For i = 0 To lRows - 1
                        If myValues(i + 1, 1) IsNot Nothing Then
                            mData(i) = Convert.ToDouble(myValues(i + 1, 1))
                        Else
                            mData(i) = 0.0
                        End If
                    Next
                    PrepareData = True
                ElseIf Order = velranoEnums.Order.Descending Then
                    ' j walks from the last sheet row upward, so for three rows mData(0) gets row
                    ' 3, mData(1) gets row 2 and mData(2) gets row 1.
                    j = lRows
                    For i = 0 To lRows - 1
                        If myValues(j, 1) IsNot Nothing Then
                            mData(i) = Convert.ToDouble(myValues(j, 1))
                        Else
                            mData(i) = 0.0
                        End If
                        j -= 1
                    Next
                    PrepareData = True
                End If
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same flow as PrepareData, except blank cells become Today, the current date at midnight.
    ''' Convert.ToDateTime throws on a plain numeric cell value, so such a cell makes the function
    ''' return False.
    ''' </summary>
    Public Shared Function PrepareDataDate(ByRef mData() As DateTime, ByRef SheetName As String, ByRef Address As String, ByRef Order As velranoEnums.Order) As Boolean
        PrepareDataDate = False
        Try
            If CheckRangeAddress(Address) Then
                Dim MySheet As Excel.Range = MyExcel.Worksheets(SheetName).Range(Address)
                Dim lRows As Integer
                lRows = MySheet.Rows.Count
                ReDim mData(lRows - 1)
                Dim myValues As Object
                myValues = MySheet.Value
                Dim i As Integer, j As Integer
                If Order = velranoEnums.Order.Ascending Then
                    For i = 0 To lRows - 1
                        If myValues(i + 1, 1) IsNot Nothing Then
                            mData(i) = Convert.ToDateTime(myValues(i + 1, 1))
                        Else
                            mData(i) = Today
                        End If
                    Next
                    PrepareDataDate = True
                ElseIf Order = velranoEnums.Order.Descending Then
                    j = lRows
                    For i = 0 To lRows - 1
                        If myValues(j, 1) IsNot Nothing Then
                            mData(i) = Convert.ToDateTime(myValues(j, 1))
                        Else
                            mData(i) = Today
                        End If
                        j -= 1
                    Next
                    PrepareDataDate = True
                End If
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same flow as PrepareData, but Convert.ToInt32 rounds Double cell values to the nearest
    ''' integer, with ties going to even: 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Public Shared Function PrepareDataInteger(ByRef mData() As Int32, ByRef SheetName As String, ByRef Address As String, ByRef Order As velranoEnums.Order) As Boolean
        PrepareDataInteger = False
        Try
            If CheckRangeAddress(Address) Then
                Dim MySheet As Excel.Range = MyExcel.Worksheets(SheetName).Range(Address)
                Dim lRows As Integer
                lRows = MySheet.Rows.Count
                ReDim mData(lRows - 1)
                Dim myValues As Object
                myValues = MySheet.Value
                Dim i As Integer, j As Integer
                If Order = velranoEnums.Order.Ascending Then
                    For i = 0 To lRows - 1
                        If myValues(i + 1, 1) IsNot Nothing Then
                            mData(i) = Convert.ToInt32(myValues(i + 1, 1))
                        Else
                            mData(i) = 0
                        End If
                    Next
                    PrepareDataInteger = True
                ElseIf Order = velranoEnums.Order.Descending Then
                    j = lRows
                    For i = 0 To lRows - 1
                        If myValues(j, 1) IsNot Nothing Then
                            mData(i) = Convert.ToInt32(myValues(j, 1))
                        Else
                            mData(i) = 0
                        End If
                        j -= 1
                    Next
                    PrepareDataInteger = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Each supplied address is loaded in turn, and the first failed load returns False. UBoundV
    ''' comes from the last column loaded, so every supplied column must have the same length. A
    ''' shorter column makes the copy loop throw, and the function then returns False.
    ''' </summary>
    Public Shared Function PrepareDataHLOCV(ByRef HLOCV(,) As Double, ByRef SheetName As String, Optional AddressOpen As String = Nothing, Optional AddressHigh As String = Nothing, Optional AddressLow As String = Nothing, Optional AddressClose As String = Nothing, Optional AddressVolume As String = Nothing, Optional Order As velranoEnums.Order = velranoEnums.Order.Ascending) As Boolean
        PrepareDataHLOCV = False
        Dim UBoundV As Integer
        Dim OpenPrice(), HighPrice(), LowPrice(), ClosePrice(), Volume() As Double
        Try
            OpenPrice = Nothing : HighPrice = Nothing : LowPrice = Nothing : ClosePrice = Nothing : Volume = Nothing

            If AddressOpen IsNot Nothing Then
                If PrepareData(OpenPrice, SheetName, AddressOpen, Order) = False Then Return False
                UBoundV = UBound(OpenPrice)
            End If
            If AddressHigh IsNot Nothing Then
                If PrepareData(HighPrice, SheetName, AddressHigh, Order) = False Then Return False
                UBoundV = UBound(HighPrice)
            End If
            If AddressLow IsNot Nothing Then
                If PrepareData(LowPrice, SheetName, AddressLow, Order) = False Then Return False
                UBoundV = UBound(LowPrice)
            End If
            If AddressClose IsNot Nothing Then
                If PrepareData(ClosePrice, SheetName, AddressClose, Order) = False Then Return False
                UBoundV = UBound(ClosePrice)
            End If
            If AddressVolume IsNot Nothing Then
                If PrepareData(Volume, SheetName, AddressVolume, Order) = False Then Return False
                UBoundV = UBound(Volume)
            End If

            ' The matrix rows are ordered High, Low, Open, Close, Volume, which differs from the
            ' parameter order. Rows for omitted columns stay 0. With no addresses at all, UBoundV
            ' stays 0 and the result is a 5×1 matrix of zeros, with True returned.
            ReDim HLOCV(4, UBoundV)

            For i As Integer = 0 To UBoundV
                If HighPrice IsNot Nothing Then HLOCV(0, i) = HighPrice(i)
                If LowPrice IsNot Nothing Then HLOCV(1, i) = LowPrice(i)
                If OpenPrice IsNot Nothing Then HLOCV(2, i) = OpenPrice(i)
                If ClosePrice IsNot Nothing Then HLOCV(3, i) = ClosePrice(i)
                If Volume IsNot Nothing Then HLOCV(4, i) = Volume(i)
            Next

            PrepareDataHLOCV = True
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Starts at the second cell of Address's first column to skip a header, and extends to the
    ''' sheet's last used row. For example, "B1:B10" on a sheet whose last cell is G41 gives start
    ''' "B2", end "B41" and a row count of 40. Cells(40, 1) counted from B2 is B41, so the result is
    ''' "B2:B41". Any exception returns Nothing.
    ''' </summary>
    Public Shared Function ReturnAddressRngToCell(ByRef SheetName As String, ByRef Address As String) As String
        ReturnAddressRngToCell = Nothing
        Try
            Dim ConstantOfRow As Int32
            Dim myRng As Object
            Dim ColumnName, rangeName As String
            ColumnName = Nothing : rangeName = Nothing
            myRng = MyExcel.Worksheets(SheetName)
            ColumnName = myRng.Range(Address).Cells(2, 1).Address(False, False)
            rangeName = ReturnColumnAddress(SheetName, ColumnName)
            ConstantOfRow = myRng.Range(ColumnName & ":" & rangeName).Rows.Count
            ReturnAddressRngToCell = ColumnName & ":" & myRng.Range(ColumnName).Cells(ConstantOfRow, 1).Address(False, False)
            myRng = Nothing
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the cell of ColumnName's column on the sheet's last used row. For example, "K2" on a
    ''' sheet whose last cell is G41 gives "K41".
    ''' </summary>
    Private Shared Function ReturnColumnAddress(ByRef SheetName As String, ByRef ColumnName As String) As String
        ' xlCellTypeLastCell gives the lower-right corner of the used range, so the row may lie
        ' below the last value in this particular column.
        With MyExcel.Worksheets(SheetName)
            Return .Cells(.Range(ColumnName).SpecialCells(XlCellType.xlCellTypeLastCell).Row, .Range(ColumnName).Column).Address(False, False)
        End With
    End Function

    ''' <summary>
    ''' Reshapes the array into an (n, 1) column array, the shape a vertical range accepts on write.
    ''' Descending reverses it, so {1, 2, 3} comes out as rows 3, 2, 1. Input of Nothing returns
    ''' Nothing. Filling ConvertData(i, 0) with i starting at LBound assumes a zero-based mData.
    ''' </summary>
    Public Shared Function ConvertOutputData(ByRef mData() As Double, ByRef Order As velranoEnums.Order) As Object
        ConvertOutputData = Nothing
        If mData IsNot Nothing Then
            Dim UBData As Int32 = UBound(mData)
            Dim ConvertData(UBound(mData), 0) As Double
            If Order = velranoEnums.Order.Ascending Then
                For i As Int32 = LBound(mData) To UBound(mData)
                    ConvertData(i, 0) = mData(i)
                Next
            Else
                For i As Int32 = LBound(mData) To UBound(mData)
                    ConvertData(UBData, 0) = mData(i)
                    UBData -= 1
                Next
            End If
            ConvertOutputData = ConvertData
        End If
    End Function

    ''' <summary>
    ''' Writes column 0 of Output down from the top-left cell of AddressOutput and puts Title in the
    ''' cell above it. The decimal places and the blanking of lag zeros come from My.Settings.
    ''' </summary>
    Public Shared Sub PrintOutput(ByRef Output(,) As Double, ByRef SheetName As String, AddressOutput As String, Title As String, ByRef TabStyle As IndexTableStil, ByRef BackColor As Integer, Optional FormatConditions As Boolean = False, Optional TypeFunctionsTA As velranoEnums.EnumTypeFunctionsTA = velranoEnums.EnumTypeFunctionsTA.Values, Optional minAlertFunctions As Double = 0, Optional maxAlertFunctions As Double = 0, Optional CountLagNull As Int32 = 0, Optional Order As velranoEnums.Order = velranoEnums.Order.Ascending)
        Dim cNumberFormat As String = "#,##0."
        ' With two decimal places this gives "#,##0.00". With zero it stays "#,##0.".
        cNumberFormat &= New String("0"c, My.Settings.BulkQuotesDecimalPlaces)
        Dim BeginPrintDate As String
        Dim EndPrintDate As String
        Dim mRngTitle As Excel.Range
        Dim mCol As Excel.Range
        Dim mArray(,) As Object
        Dim i As Int32
        Dim LastRow As Int32
        Dim CheckBoxChecked As Boolean

        mCol = MyExcel.Worksheets(SheetName).Range(AddressOutput).Cells(1)
        LastRow = mCol.Cells(1).Row

        CheckBoxChecked = My.Settings.CheckBoxNull
        mArray = Nothing

        ReDim mArray(UBound(Output) - LBound(Output) + 1, 1 - 1)
        For i = LBound(Output) To UBound(Output)
            ' When CheckBoxNull is set, a zero is shown blank only inside the first CountLagNull
            ' positions of the series. With CountLagNull 3 and Ascending, zeros at i = 0 to 2 are
            ' blanked while a zero at i = 5 is kept. With Descending and UBound 9, the lag rows
            ' sit at the bottom, so zeros at i = 7 to 9 are blanked.
            If CheckBoxChecked Then
                If Output(i, 0) = 0 Then
                    'exception if there are lagnext in values
                    If Order = velranoEnums.Order.Ascending Then
                        If CountLagNull > i Then
                            mArray(i, 0) = String.Empty
                        Else
                            mArray(i, 0) = Output(i, 0)
                        End If
                    Else
                        If CountLagNull > UBound(Output) - i Then
                            mArray(i, 0) = String.Empty
                        Else
                            mArray(i, 0) = Output(i, 0)
                        End If
                    End If
                Else
                    mArray(i, 0) = Output(i, 0)
                End If
            Else
                mArray(i, 0) = Output(i, 0)
            End If
        Next

        BeginPrintDate = mCol.Cells(1, 1).Address(False, False)
        ' The end cell is counted from the first output cell, so the range spans exactly as many
        ' cells as Output has rows.
        EndPrintDate = mCol.Cells(UBound(Output) - LBound(Output) + 1, 1).Address(False, False)
        mRngTitle = MyExcel.Worksheets(SheetName).Range(BeginPrintDate & ":" & EndPrintDate)

        ' Alert and BillWilliamsProfitunity output pass through ConvertMatrixData before writing.
        ' Only Alert passes the min and max thresholds along.
        If TypeFunctionsTA = velranoEnums.EnumTypeFunctionsTA.Alert Then
            ConvertMatrixData(mArray, minAlertFunctions, maxAlertFunctions, False)
        ElseIf TypeFunctionsTA = velranoEnums.EnumTypeFunctionsTA.BillWilliamsProfitunity Then
            ConvertMatrixData(mArray, False)
        End If
        ' Cells(0) of a single cell is the cell directly above it, so the title is written only
        ' when the output starts below row 1.
        If LastRow > 1 Then
            With mCol.Cells(0)
                .Value = Title
                Select Case TabStyle
                    Case IndexTableStil.IndexTableStillBlue
                        .Interior.ColorIndex = 23
                        .Font.ColorIndex = 2
                    Case IndexTableStil.IndexTableStillGreen
                        .Interior.ColorIndex = 50
                        .Font.ColorIndex = 2
                    Case IndexTableStil.IndexTableStillYellow
                        .Interior.ColorIndex = 16
                        .Font.ColorIndex = 2
                End Select
            End With
        End If
        With mRngTitle
            .Value = mArray
            ' The number format applies only to plain values. The font colour is derived from
            ' BackColor for every type.
            If TypeFunctionsTA = velranoEnums.EnumTypeFunctionsTA.Values Then .NumberFormat = cNumberFormat
            .Font.ColorIndex = ReturnFontColor(BackColor)
        End With

        ' The follow-up formatting depends on the output type: optional conditional formats for
        ' values, and an AutoFilter for alerts and Profitunity.
        If TypeFunctionsTA = velranoEnums.EnumTypeFunctionsTA.Values Then
            If FormatConditions Then
                FormatConditionsRange(mRngTitle)
            End If
        ElseIf TypeFunctionsTA = velranoEnums.EnumTypeFunctionsTA.Alert Then
            SetAutoFilterAlert(mRngTitle)
        ElseIf TypeFunctionsTA = velranoEnums.EnumTypeFunctionsTA.BillWilliamsProfitunity Then
            SetAutoFilterProfitunity(mRngTitle)
        End If
        mRngTitle = Nothing
    End Sub

End Class
