Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        'The program's data folder (ProPath): dbase\, Custom\, Import\, quabeRix.mdb, Plan.mdb.
        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("data")> _
        Public Property ProPath() As String
            Get
                Return CType(Me("ProPath"), String)
            End Get
            Set(ByVal value As String)
                Me("ProPath") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global._peldeRen.My.MySettings
            Get
                Return Global._peldeRen.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
