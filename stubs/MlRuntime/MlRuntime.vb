' Stands in for the maker's multi-language runtime (MlRuntime.MlRuntime): the add-in's one text
' lookup. The texts of a language are in <folder of this assembly>/<culture name>/MlRuntime.txt,
' one "number=text" line each (UTF-8).

Namespace MlRuntime

    Public Class MlRuntime

        Private Shared ReadOnly _texts As New Dictionary(Of String, Dictionary(Of Integer, String))

        ''' <summary>
        ''' Raised after the interface language has changed, so open forms reload their texts.
        ''' </summary>
        Public Shared Event LanguageChanged()

        ''' <summary>
        ''' The current interface language's text for number: the culture's own file first, then its
        ''' neutral culture's; defaultText when neither has the number.
        ''' </summary>
        Public Shared Function GetMsg(ByVal number As Integer, Optional ByVal defaultText As String = "") As String
            Dim culture As CultureInfo = Thread.CurrentThread.CurrentUICulture
            Dim text As String = Nothing
            Do While culture.Name <> String.Empty
                If TextsOf(culture.Name).TryGetValue(number, text) Then Return text
                culture = culture.Parent
            Loop
            Return defaultText
        End Function

        ''' <summary>
        ''' Makes culture the interface language of this thread and of new threads, then raises
        ''' LanguageChanged.
        ''' </summary>
        Public Shared Sub ChangeLanguage(ByVal culture As CultureInfo)
            Thread.CurrentThread.CurrentUICulture = culture
            CultureInfo.DefaultThreadCurrentUICulture = culture
            RaiseEvent LanguageChanged()
        End Sub

        ''' <summary>
        ''' The texts of one culture, read once; a culture without a file has none.
        ''' </summary>
        Private Shared Function TextsOf(ByVal cultureName As String) As Dictionary(Of Integer, String)
            SyncLock _texts
                Dim texts As Dictionary(Of Integer, String) = Nothing
                If Not _texts.TryGetValue(cultureName, texts) Then
                    texts = New Dictionary(Of Integer, String)
                    Dim folder As String = Path.GetDirectoryName(GetType(MlRuntime).Assembly.Location)
                    Dim file As String = Path.Combine(folder, cultureName, "MlRuntime.txt")
                    If System.IO.File.Exists(file) Then
                        For Each line As String In System.IO.File.ReadAllLines(file, Text.Encoding.UTF8)
                            Dim pos As Integer = line.IndexOf("="c)
                            Dim number As Integer
                            If pos > 0 AndAlso Integer.TryParse(line.Substring(0, pos).Trim(), number) Then
                                texts(number) = line.Substring(pos + 1)
                            End If
                        Next
                    End If
                    _texts.Add(cultureName, texts)
                End If
                Return texts
            End SyncLock
        End Function
    End Class

End Namespace
