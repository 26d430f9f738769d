Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("en")>  _
        Public Property Language() As Global.System.Globalization.CultureInfo
            Get
                Return CType(Me("Language"),Global.System.Globalization.CultureInfo)
            End Get
            Set
                Me("Language") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("366, 295")>  _
        Public Property SettingsForm() As Global.System.Drawing.Size
            Get
                Return CType(Me("SettingsForm"),Global.System.Drawing.Size)
            End Get
            Set
                Me("SettingsForm") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property SettingsPosition() As Global.System.Drawing.Point
            Get
                Return CType(Me("SettingsPosition"),Global.System.Drawing.Point)
            End Get
            Set
                Me("SettingsPosition") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property BulkQuotesDecimalPlaces() As Integer
            Get
                Return CType(Me("BulkQuotesDecimalPlaces"),Integer)
            End Get
            Set
                Me("BulkQuotesDecimalPlaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property CheckBoxNumberFormating() As Boolean
            Get
                Return CType(Me("CheckBoxNumberFormating"),Boolean)
            End Get
            Set
                Me("CheckBoxNumberFormating") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property CheckBoxNull() As Boolean
            Get
                Return CType(Me("CheckBoxNull"),Boolean)
            End Get
            Set
                Me("CheckBoxNull") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("BulkQuotesXL_Settings")>  _
        Public Property SettingSheetName() As String
            Get
                Return CType(Me("SettingSheetName"),String)
            End Get
            Set
                Me("SettingSheetName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property CheckBoxTableStyle() As Boolean
            Get
                Return CType(Me("CheckBoxTableStyle"),Boolean)
            End Get
            Set
                Me("CheckBoxTableStyle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property TableStyleIndex() As Integer
            Get
                Return CType(Me("TableStyleIndex"),Integer)
            End Get
            Set
                Me("TableStyleIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ComboBoxViewOptions() As Integer
            Get
                Return CType(Me("ComboBoxViewOptions"),Integer)
            End Get
            Set
                Me("ComboBoxViewOptions") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property BackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("BackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("BackColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property SelectiveDownloadFormPostion() As Global.System.Drawing.Point
            Get
                Return CType(Me("SelectiveDownloadFormPostion"),Global.System.Drawing.Point)
            End Get
            Set
                Me("SelectiveDownloadFormPostion") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("402, 245")>  _
        Public Property SelectiveDownloadFormSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("SelectiveDownloadFormSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("SelectiveDownloadFormSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Open")>  _
        Public Property HeadersOpen() As String
            Get
                Return CType(Me("HeadersOpen"),String)
            End Get
            Set
                Me("HeadersOpen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("High")>  _
        Public Property HeadersHigh() As String
            Get
                Return CType(Me("HeadersHigh"),String)
            End Get
            Set
                Me("HeadersHigh") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Low")>  _
        Public Property HeadersLow() As String
            Get
                Return CType(Me("HeadersLow"),String)
            End Get
            Set
                Me("HeadersLow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Close")>  _
        Public Property HeadersClose() As String
            Get
                Return CType(Me("HeadersClose"),String)
            End Get
            Set
                Me("HeadersClose") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Volume")>  _
        Public Property HeadersVolume() As String
            Get
                Return CType(Me("HeadersVolume"),String)
            End Get
            Set
                Me("HeadersVolume") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Open Int.")>  _
        Public Property HeadersOpenInterest() As String
            Get
                Return CType(Me("HeadersOpenInterest"),String)
            End Get
            Set
                Me("HeadersOpenInterest") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Adj.Close")>  _
        Public Property HeadersAdjClose() As String
            Get
                Return CType(Me("HeadersAdjClose"),String)
            End Get
            Set
                Me("HeadersAdjClose") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("436, 427")>  _
        Public Property ManagerFormSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("ManagerFormSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("ManagerFormSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property ManagerFormPostion() As Global.System.Drawing.Point
            Get
                Return CType(Me("ManagerFormPostion"),Global.System.Drawing.Point)
            End Get
            Set
                Me("ManagerFormPostion") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ComboBoxSourceOfDataIndex() As Integer
            Get
                Return CType(Me("ComboBoxSourceOfDataIndex"),Integer)
            End Get
            Set
                Me("ComboBoxSourceOfDataIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ComboBoxPeriodicityIndex() As Integer
            Get
                Return CType(Me("ComboBoxPeriodicityIndex"),Integer)
            End Get
            Set
                Me("ComboBoxPeriodicityIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ComboBoxDataDirectionIndex() As Integer
            Get
                Return CType(Me("ComboBoxDataDirectionIndex"),Integer)
            End Get
            Set
                Me("ComboBoxDataDirectionIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ListBoxCategory() As Integer
            Get
                Return CType(Me("ListBoxCategory"),Integer)
            End Get
            Set
                Me("ListBoxCategory") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property SelectedIndexFunction() As Integer
            Get
                Return CType(Me("SelectedIndexFunction"),Integer)
            End Get
            Set
                Me("SelectedIndexFunction") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("492, 338")>  _
        Public Property AutoRunFormSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("AutoRunFormSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("AutoRunFormSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Date")>  _
        Public Property HeadersDate() As String
            Get
                Return CType(Me("HeadersDate"),String)
            End Get
            Set
                Me("HeadersDate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property TypeChart() As Integer
            Get
                Return CType(Me("TypeChart"),Integer)
            End Get
            Set
                Me("TypeChart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ChartStyle() As Integer
            Get
                Return CType(Me("ChartStyle"),Integer)
            End Get
            Set
                Me("ChartStyle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ChartSize() As Integer
            Get
                Return CType(Me("ChartSize"),Integer)
            End Get
            Set
                Me("ChartSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RadioButtonExponential() As Boolean
            Get
                Return CType(Me("RadioButtonExponential"),Boolean)
            End Get
            Set
                Me("RadioButtonExponential") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RadioButtonLinear() As Boolean
            Get
                Return CType(Me("RadioButtonLinear"),Boolean)
            End Get
            Set
                Me("RadioButtonLinear") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RadioButtonLogarithmic() As Boolean
            Get
                Return CType(Me("RadioButtonLogarithmic"),Boolean)
            End Get
            Set
                Me("RadioButtonLogarithmic") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RadioButtonPolynomial() As Boolean
            Get
                Return CType(Me("RadioButtonPolynomial"),Boolean)
            End Get
            Set
                Me("RadioButtonPolynomial") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RadioButtonPower() As Boolean
            Get
                Return CType(Me("RadioButtonPower"),Boolean)
            End Get
            Set
                Me("RadioButtonPower") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property RadioButtonMovingAverage() As Boolean
            Get
                Return CType(Me("RadioButtonMovingAverage"),Boolean)
            End Get
            Set
                Me("RadioButtonMovingAverage") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property NumericUpDownOrder() As Integer
            Get
                Return CType(Me("NumericUpDownOrder"),Integer)
            End Get
            Set
                Me("NumericUpDownOrder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("14")>  _
        Public Property NumericUpDownPeriod() As Integer
            Get
                Return CType(Me("NumericUpDownPeriod"),Integer)
            End Get
            Set
                Me("NumericUpDownPeriod") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property NumericUpDownForward() As Integer
            Get
                Return CType(Me("NumericUpDownForward"),Integer)
            End Get
            Set
                Me("NumericUpDownForward") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Dividends")>  _
        Public Property HeadersDividend() As String
            Get
                Return CType(Me("HeadersDividend"),String)
            End Get
            Set
                Me("HeadersDividend") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property CheckBoxAddTrendline() As Boolean
            Get
                Return CType(Me("CheckBoxAddTrendline"),Boolean)
            End Get
            Set
                Me("CheckBoxAddTrendline") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ShowVolume() As Boolean
            Get
                Return CType(Me("ShowVolume"),Boolean)
            End Get
            Set
                Me("ShowVolume") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("A1")>  _
        Public Property RefEditDataBeginning() As String
            Get
                Return CType(Me("RefEditDataBeginning"),String)
            End Get
            Set
                Me("RefEditDataBeginning") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CheckBoxAutomatically() As Boolean
            Get
                Return CType(Me("CheckBoxAutomatically"),Boolean)
            End Get
            Set
                Me("CheckBoxAutomatically") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute(",")>  _
        Public Property myDataFieldsSeparator() As String
            Get
                Return CType(Me("myDataFieldsSeparator"),String)
            End Get
            Set
                Me("myDataFieldsSeparator") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.BulkQuotesXLLibrary.My.MySettings
            Get
                Return Global.BulkQuotesXLLibrary.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
