Namespace My
    ''' <summary>My.Settings: the add-in's saved settings (language and its drop-down position).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.BulkQuotesXLPackage2010.MySettings
            Get
                Return Global.BulkQuotesXLPackage2010.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
