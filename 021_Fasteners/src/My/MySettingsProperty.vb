' Exposes the settings object as a read-only My.Settings property, and HideModuleName lets callers
' leave out the module name.
Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As MySettings
            Get
                ' No instance is created here, because every read hands back MySettings.Default.
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
