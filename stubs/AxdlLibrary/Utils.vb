' Stands in for the maker's quote loader (AxdlLibrary), which reads local CSV files here: its number helper.

Namespace AxdlLibrary

    Public Class Utils

        ''' <summary>
        ''' The number written in value with a point as the decimal separator ("14.0" gives 14);
        ''' 0 when value holds no number (blank, or "null" as quote files mark a missing value).
        ''' </summary>
        Public Shared Function ToNumber(ByVal value As String) As Decimal
            Dim result As Decimal
            Decimal.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, result)
            Return result
        End Function

    End Class

End Namespace
