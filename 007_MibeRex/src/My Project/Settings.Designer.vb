Namespace My

    ''' <summary>
    ''' The program's settings: the e-mail entries EmailSetup keeps, and ScheduleFolder, the folder of
    ''' Appts.sch and the preparers' settings files (relative to the program's folder unless rooted).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property


        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property emailusesmtp() As Boolean
            Get
                Return CType(Me("emailusesmtp"), Boolean)
            End Get
            Set(value As Boolean)
                Me("emailusesmtp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property emailserver() As String
            Get
                Return CType(Me("emailserver"), String)
            End Get
            Set(value As String)
                Me("emailserver") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("25")>
        Public Property emailport() As Integer
            Get
                Return CType(Me("emailport"), Integer)
            End Get
            Set(value As Integer)
                Me("emailport") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property emailusername() As String
            Get
                Return CType(Me("emailusername"), String)
            End Get
            Set(value As String)
                Me("emailusername") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property emailpassword() As String
            Get
                Return CType(Me("emailpassword"), String)
            End Get
            Set(value As String)
                Me("emailpassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property emailfromName() As String
            Get
                Return CType(Me("emailfromName"), String)
            End Get
            Set(value As String)
                Me("emailfromName") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("..\schedule\")>
        Public ReadOnly Property ScheduleFolder() As String
            Get
                Return CType(Me("ScheduleFolder"), String)
            End Get
        End Property

        ''' <summary>The tax program's name index of its returns (the client list); relative to the program's folder unless rooted.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("..\DBF\name_ndx")>
        Public ReadOnly Property NameIndexFile() As String
            Get
                Return CType(Me("NameIndexFile"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.MibeRex.My.MySettings
            Get
                Return Global.MibeRex.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
