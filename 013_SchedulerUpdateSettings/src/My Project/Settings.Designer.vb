Namespace My

    ''' <summary>
    ''' TaxAppFolder: the start of the year folders, "&lt;TaxAppFolder&gt;NN\schedule\" (c:\taxapp on
    ''' Windows). Set it in SchedulerUpdateSettings.exe.config.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("c:\taxapp")>
        Public ReadOnly Property TaxAppFolder() As String
            Get
                Return CType(Me("TaxAppFolder"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.SchedulerUpdateSettings.My.MySettings
            Get
                Return Global.SchedulerUpdateSettings.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
