Namespace My

    ' The settings MainForm reads and writes by name through My.Settings.Item; user-scoped, so
    ' My.Application saves them at shutdown. The window position is nullable: nothing stored reads
    ' as Nothing, which MainForm_Load treats as missing.
    Partial Friend NotInheritable Class MySettings
        Inherits System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly [Default] As New MySettings()

        <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("")> _
        Public ReadOnly Property target() As String
            Get
                Return CStr(Me("target"))
            End Get
        End Property

        <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("")> _
        Public ReadOnly Property mode() As String
            Get
                Return CStr(Me("mode"))
            End Get
        End Property

        <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("")> _
        Public ReadOnly Property params_custom() As String
            Get
                Return CStr(Me("params_custom"))
            End Get
        End Property

        <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("False")> _
        Public ReadOnly Property topmost() As Boolean
            Get
                Return CBool(Me("topmost"))
            End Get
        End Property

        <System.Configuration.UserScopedSetting()> _
        Public ReadOnly Property window_left() As Integer?
            Get
                Return CType(Me("window_left"), Integer?)
            End Get
        End Property

        <System.Configuration.UserScopedSetting()> _
        Public ReadOnly Property window_top() As Integer?
            Get
                Return CType(Me("window_top"), Integer?)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
