Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>The SQL Server database of the screens: a SQL login, since Mono cannot use Integrated Security.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=127.0.0.1,1433;Initial Catalog=Jn63Krt;User ID=jn63krt;Password=jn63krt")>
        Public ReadOnly Property ConnectionString() As String
            Get
                Return CType(Me("ConnectionString"), String)
            End Get
        End Property

        ''' <summary>Priority's WINRUN program, which runs the interface that loads GENERALLOAD.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("stubs/Priority/winrun")>
        Public ReadOnly Property PriorityWinrun() As String
            Get
                Return CType(Me("PriorityWinrun"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Jn63Krt.My.MySettings
            Get
                Return Global.Jn63Krt.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
