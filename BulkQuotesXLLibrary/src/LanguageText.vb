''' <summary>
''' The add-in's text lookup. The files ask for a text under several names; each takes a message
''' number and the text to use when the current interface language has none, and each reaches
''' MlRuntime.MlRuntime.GetMsg.
''' </summary>
Friend Module LanguageText

    Friend Function GetText(ByVal number As Integer, Optional ByVal defaultText As String = "") As String
        Return MlRuntime.MlRuntime.GetMsg(number, defaultText)
    End Function

    Friend Function ml_string(ByVal number As Integer, Optional ByVal defaultText As String = "") As String
        Return MlRuntime.MlRuntime.GetMsg(number, defaultText)
    End Function

    Friend Function GetLanguageText(ByVal number As Integer, Optional ByVal defaultText As String = "") As String
        Return MlRuntime.MlRuntime.GetMsg(number, defaultText)
    End Function

End Module

Friend NotInheritable Class MlTranslator
    Friend Shared Function TranslateMessage(ByVal number As Integer, Optional ByVal defaultText As String = "") As String
        Return MlRuntime.MlRuntime.GetMsg(number, defaultText)
    End Function
End Class

Friend NotInheritable Class MyML
    Friend Shared Function Manager(ByVal number As Integer, Optional ByVal defaultText As String = "") As String
        Return MlRuntime.MlRuntime.GetMsg(number, defaultText)
    End Function
End Class

Friend NotInheritable Class rh
    Friend Shared Function getResStr(ByVal number As rInfo, Optional ByVal defaultText As String = "") As String
        Return MlRuntime.MlRuntime.GetMsg(number, defaultText)
    End Function
End Class

''' <summary>
''' Message numbers of the calendar's texts. OK is the number DataFieldsForm's OK button reads;
''' GENERAL, the calendar's caption, takes 1, a number no other caller uses.
''' </summary>
Friend Enum rInfo
    GENERAL = 1
    OK = 8
End Enum
