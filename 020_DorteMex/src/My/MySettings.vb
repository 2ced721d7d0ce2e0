Option Strict On
Option Explicit On

Namespace My

    ''' <summary>The user's settings: the e-mail address results are sent to.</summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' One synchronized (thread-safe) wrapper instance is created once and shared by every
        ''' caller.
        ''' </summary>
        Private Shared ReadOnly defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' User-scoped, so each user keeps a separate address; it is an empty string until one is
        ''' saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property emailAddress() As String
            Get
                Return CType(Me("emailAddress"), String)
            End Get
            Set
                Me("emailAddress") = Value
            End Set
        End Property

        ''' <summary>
        ''' The stored default text "False" is converted to a Boolean, so the getter returns False
        ''' before the user changes it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property sendEmail() As Boolean
            Get
                Return CType(Me("sendEmail"), Boolean)
            End Get
            Set
                Me("sendEmail") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        ''' <summary>
        ''' HideModuleName lets callers write My.Settings without naming this module.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.DorteMex.My.MySettings
            Get
                Return Global.DorteMex.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
