''' <summary>
''' Turns the text arguments a worksheet passes in into request settings, through three independent
''' shared functions with no shared state. Each one normalises letter case first, so "yahoo" and
''' "Yahoo" match alike. The server name picks the web request type and whether adjusted values are
''' wanted, and the periodicity letter is then translated for the chosen server type.
''' </summary>
Public Class cFieldsSheet

#Region "DLL methods"

    Public Shared Function DecodeServerNameToTypeWebRequest(ByRef ServerName As String) As velranoEnums.TypeWebRequest
        ' ***********************************************************************************
        ' Revision History:
        ' 09/04/2011: - call INET function with quote name as it appears in worsheet
        '               adjust function follows tht name, thus adjustement by call is uselsess
        ' Both new calls
        ' ***********************************************************************************
        Dim tmp As String
        ' misspelling does not count (fix 090411)
        tmp = UCase(ServerName)
        ' Several aliases map to one type, e.g. "yahooDividendServer" becomes
        ' "YAHOODIVIDENDSERVER" and gives WebYahooServerDividends.
        Select Case tmp
            Case "YAHOO", "YAHOOSERVER", "YAHOOADJUSTICLOSEM"
                DecodeServerNameToTypeWebRequest = velranoEnums.TypeWebRequest.WebYahooServer
            Case "YAHOODIVIDENDS", "YAHOODIVIDENDSERVER"
                DecodeServerNameToTypeWebRequest = velranoEnums.TypeWebRequest.WebYahooServerDividends
            Case "YAHOOOPTIONS"
                DecodeServerNameToTypeWebRequest = velranoEnums.TypeWebRequest.WebYahooServerOptions
            Case "PIFIN"
                DecodeServerNameToTypeWebRequest = velranoEnums.TypeWebRequest.WebPiFinServer
            Case "GOOGLE"
                DecodeServerNameToTypeWebRequest = velranoEnums.TypeWebRequest.WebGoogleServer
            Case "CBOEOPTIONS"
                DecodeServerNameToTypeWebRequest = velranoEnums.TypeWebRequest.WebCboeServerOptions
            Case Else
                ' Any name not listed above, including an empty string, raises this exception
                ' rather than returning a default type.
                Throw New BulkQuotesXLFunParametersNotValidException()
        End Select

    End Function

    Public Shared Function DecodeAdjustValues(ByRef ServerName As String) As Boolean

        Dim tmp As String
        ' misspelling does not count (fix 090411)
        tmp = UCase(ServerName)
        ' Starts as False, so every name other than "YAHOOADJUSTICLOSEM", listed below or not,
        ' returns False; the empty cases only document names that are known.
        DecodeAdjustValues = False
        Select Case tmp
            Case "YAHOO"
            Case "YAHOOADJUSTICLOSEM"
                DecodeAdjustValues = True
            Case "YAHOODIVIDENDS", "YAHOODIVIDENDSERVER"
            Case "YAHOOOPTIONS"
            Case "PIFIN"
            Case "GOOGLE"
            Case "QUOTIDYENONE"
        End Select
    End Function

    Public Shared Function DecodePeriodicity(ByRef Periodicity As String, ByRef ServerWebType As velranoEnums.TypeWebRequest) As String

        ' No value is assigned for a letter other than d, w or m, or for a server type other than
        ' Yahoo or Google, so the function then returns Nothing.
        Select Case LCase(Periodicity)
            Case "d"
                Select Case ServerWebType
                    Case velranoEnums.TypeWebRequest.WebYahooServer
                        DecodePeriodicity = "d"
                    Case velranoEnums.TypeWebRequest.WebGoogleServer
                        DecodePeriodicity = "d"
                End Select
            Case "w"
                Select Case ServerWebType
                    Case velranoEnums.TypeWebRequest.WebYahooServer
                        ' Yahoo takes upper-case "W" and "M", while daily stays lower-case "d".
                        DecodePeriodicity = "W"
                    Case velranoEnums.TypeWebRequest.WebGoogleServer
                        DecodePeriodicity = "w"
                End Select
            Case "m"
                Select Case ServerWebType
                    Case velranoEnums.TypeWebRequest.WebYahooServer
                        DecodePeriodicity = "M"
                    Case velranoEnums.TypeWebRequest.WebGoogleServer
                        ' Monthly requests to Google come back as daily: "m" with WebGoogleServer
                        ' yields "d".
                        DecodePeriodicity = "d"
                End Select
        End Select
    End Function

#End Region

End Class
