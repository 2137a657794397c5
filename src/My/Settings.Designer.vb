Namespace My

    ''' <summary>
    ''' The program's application settings (paths may hold the {AppEXE}, {MyDocuments} and
    ''' {ApplicationData} placeholders that UTIL_GetAbsolutePath expands).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("{ApplicationData}\EvdeTra\Settings.xml")> _
        Public ReadOnly Property IniPath() As String
            Get
                Return CType(Me("IniPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("{ApplicationData}\EvdeTra\Library.dat")> _
        Public ReadOnly Property LibraryPath() As String
            Get
                Return CType(Me("LibraryPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("{MyDocuments}\EvdeTra")> _
        Public ReadOnly Property DefaultProjectPath() As String
            Get
                Return CType(Me("DefaultProjectPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("{MyDocuments}\EvdeTra\Audio")> _
        Public ReadOnly Property DefaultProjectAudioPath() As String
            Get
                Return CType(Me("DefaultProjectAudioPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("{ApplicationData}\EvdeTra\Presets")> _
        Public ReadOnly Property GlobalPresetsPath() As String
            Get
                Return CType(Me("GlobalPresetsPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("{AppEXE}\EQ")> _
        Public ReadOnly Property EQPresetsPath() As String
            Get
                Return CType(Me("EQPresetsPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("{AppEXE}")> _
        Public ReadOnly Property DllPath() As String
            Get
                Return CType(Me("DllPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("SoundTest.wav")> _
        Public ReadOnly Property SoundTestAudioFile() As String
            Get
                Return CType(Me("SoundTestAudioFile"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.EvdeTra.My.MySettings
            Get
                Return Global.EvdeTra.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
