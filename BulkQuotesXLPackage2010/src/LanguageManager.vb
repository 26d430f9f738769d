''' <summary>
''' Applies an interface language: the culture of the current UI and of the localisation lookup.
''' Open forms re-label themselves on MlRuntime's LanguageChanged event.
''' </summary>
Public NotInheritable Class LanguageManager
    Public Shared Sub ChangeInterfaceLanguage(ByVal culture As System.Globalization.CultureInfo)
        ' A drop-down item without a culture folder carries no culture; the current language stays.
        If culture Is Nothing Then Exit Sub
        MlRuntime.MlRuntime.ChangeLanguage(culture)
    End Sub
End Class
