' Stands in for the maker's update check (AboutLibrary.AutoUpdate). It never contacts the address
' the add-in names in URLHomeVersion: the version file is read from the location in the
' environment variable ABOUTLIB_VERSION_URL (a local path, a file:// URL or an http URL on this
' machine); without it the check fails.

Namespace AboutLibrary

    Public Class AutoUpdate

        Private Const VersionLocationVariable As String = "ABOUTLIB_VERSION_URL"

        Public Property URLHomeVersion As String
        Public Property URLHomeDownload As String
        Public Property URLHomeNews As String
        Public Property NameProduct As String
        Public Property HKEYCU As String
        Public Property KeyReestr As String

        ''' <summary>
        ''' Compares the calling add-in's version with the one in the version file. Unless shown (the
        ''' user asked for the check), it runs only when automatically is on. A newer version is
        ''' always reported; "up to date" and a failed check only when shown. The automatic-check
        ''' choice is handed back in automatically, unchanged.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Sub RunAutoupdate(ByRef automatically As Boolean, ByVal shown As Boolean)
            If Not shown AndAlso Not automatically Then Exit Sub
            Dim current As Version = Assembly.GetCallingAssembly().GetName().Version
            Dim latest As Version
            Try
                latest = New Version(ReadVersionFile(Environment.GetEnvironmentVariable(VersionLocationVariable)).Trim())
            Catch ex As Exception
                If shown Then
                    MsgBox("Could not check for a new version of " & NameProduct & ": " & ex.Message, MsgBoxStyle.Exclamation, NameProduct)
                End If
                Exit Sub
            End Try
            If latest > current Then
                MsgBox("A new version of " & NameProduct & " is available: " & latest.ToString() & vbCrLf &
                       "Download it from " & URLHomeDownload, MsgBoxStyle.Information, NameProduct)
            ElseIf shown Then
                MsgBox(NameProduct & " is up to date (version " & current.ToString() & ").", MsgBoxStyle.Information, NameProduct)
            End If
        End Sub

        Private Shared Function ReadVersionFile(ByVal location As String) As String
            If String.IsNullOrEmpty(location) Then
                Throw New InvalidOperationException("no version file location is set (" & VersionLocationVariable & ").")
            End If
            Dim address As Uri = Nothing
            If Not Uri.TryCreate(location, UriKind.Absolute, address) Then
                Return File.ReadAllText(location)
            End If
            If address.IsFile Then
                Return File.ReadAllText(address.LocalPath)
            End If
            If Not address.IsLoopback Then
                Throw New InvalidOperationException("the version file is not on this machine: " & location)
            End If
            Using client As New WebClient
                Return client.DownloadString(address)
            End Using
        End Function
    End Class

End Namespace
