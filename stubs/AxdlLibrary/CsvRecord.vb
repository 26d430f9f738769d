' Stands in for the maker's quote loader (AxdlLibrary), which reads local CSV files here: one line of such a file.

Namespace AxdlLibrary

    ''' <summary>
    ''' A comma-separated line read under its header line; columns are found by their header name
    ''' (letter case ignored), and a column the file lacks reads as blank.
    ''' </summary>
    Friend Class CsvRecord
        Private ReadOnly mHeader() As String
        Private ReadOnly mValues() As String

        Friend Sub New(ByVal header As String, ByVal line As String)
            mHeader = header.Split(","c)
            mValues = line.Split(","c)
        End Sub

        ''' <summary>
        ''' Every line after lines(headerIndex), each read under that header.
        ''' </summary>
        Friend Shared Function Table(ByVal lines() As String, ByVal headerIndex As Integer) As List(Of CsvRecord)
            Dim records As New List(Of CsvRecord)
            For i As Integer = headerIndex + 1 To lines.Length - 1
                records.Add(New CsvRecord(lines(headerIndex), lines(i)))
            Next
            Return records
        End Function

        Friend Function Text(ByVal name As String) As String
            Dim index As Integer = Array.FindIndex(mHeader, Function(column) String.Equals(column.Trim(), name, StringComparison.OrdinalIgnoreCase))
            If index < 0 OrElse index >= mValues.Length Then Return String.Empty
            Return mValues(index).Trim()
        End Function

        Friend Function Number(ByVal name As String) As Decimal
            Return Utils.ToNumber(Text(name))
        End Function

        ''' <summary>
        ''' The date in the column, written as yyyy-MM-dd (any invariant-culture date is taken).
        ''' </summary>
        Friend Function Day(ByVal name As String) As Date
            Return Date.Parse(Text(name), CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
