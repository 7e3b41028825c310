Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings without the module name; the property always
    ''' returns the one shared MySettings.Default instance.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.SK2146.My.MySettings
            Get
                Return Global.SK2146.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
