Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' My.Settings: the settings designer's module, which MySettings.Designer.vb reads (it defines no settings).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.GeneratePDFtoStorageCommon.My.MySettings
            Get
                Return Global.GeneratePDFtoStorageCommon.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
