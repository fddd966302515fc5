Namespace My

    ' The user's settings, kept between runs and saved when the program ends.
    Partial Friend NotInheritable Class MySettings
        Inherits System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)
        Private Shared addedHandler As Boolean

        Private Shared Sub AutoSaveSettings(sender As Object, e As EventArgs)
            My.Settings.Save()
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                    addedHandler = True
                End If
                Return defaultInstance
            End Get
        End Property

        ' The folder of the last saved log file.
        <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("")> _
        Public Property ReportsPath() As String
            Get
                Return CType(Me("ReportsPath"), String)
            End Get
            Set(value As String)
                Me("ReportsPath") = value
            End Set
        End Property

    End Class

    <HideModuleName()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Terminal.My.MySettings
            Get
                Return Global.Terminal.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
