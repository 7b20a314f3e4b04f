Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user's settings, kept per user by the settings provider and written by Save.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property BackupOnApply() As Boolean
            Get
                Return CType(Me("BackupOnApply"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("BackupOnApply") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property DisableDirectSkin() As Boolean
            Get
                Return CType(Me("DisableDirectSkin"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DisableDirectSkin") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Sound_Packager.My.MySettings
            Get
                Return Global.Sound_Packager.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
