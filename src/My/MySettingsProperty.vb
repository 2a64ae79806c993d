Namespace My

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings without naming MySettingsProperty.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.ResetRegKeys.My.MySettings
            Get
                ' Hands out the shared MySettings.Default rather than building an instance.
                Return Global.ResetRegKeys.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
