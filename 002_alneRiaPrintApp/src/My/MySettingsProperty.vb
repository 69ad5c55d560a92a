Namespace My

    ''' <summary>
    ''' The attribute lets callers write Settings instead of MySettingsProperty.Settings.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        ''' <summary>
        ''' Each read returns MySettings.Default, and this module keeps no settings object of its
        ''' own.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.alneRia.PrintApp.My.MySettings
            Get
                Return Global.alneRia.PrintApp.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
