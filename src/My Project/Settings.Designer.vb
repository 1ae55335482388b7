Namespace My
    ''' <summary>
    ''' User-scoped settings, saved on exit through My.Application.Shutdown.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
        Private Shared addedHandler As Boolean
        Private Shared addedHandlerLockObject As New Object

        Private Shared Sub AutoSaveSettings(ByVal sender As Object, ByVal e As EventArgs)
            If My.Application.SaveMySettingsOnExit Then My.Settings.Save()
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                SyncLock addedHandlerLockObject
                    If Not addedHandler Then
                        AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                        addedHandler = True
                    End If
                End SyncLock
                Return defaultInstance
            End Get
        End Property

        ''' <summary>Points per section in the send window.</summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("1048576")> _
        Public Property SendSectionLength() As Long
            Get
                Return CType(Me("SendSectionLength"), Long)
            End Get
            Set(ByVal value As Long)
                Me("SendSectionLength") = value
            End Set
        End Property

        ''' <summary>Horizontal length offered for a new wave.</summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("20000")> _
        Public Property StartupHLength() As Integer
            Get
                Return CType(Me("StartupHLength"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("StartupHLength") = value
            End Set
        End Property

        ''' <summary>Measured GPIB transfer time in milliseconds per 1,000 bytes.</summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("2.4")> _
        Public Property GPIBmsPerKB() As Double
            Get
                Return CType(Me("GPIBmsPerKB"), Double)
            End Get
            Set(ByVal value As Double)
                Me("GPIBmsPerKB") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.AFGArb.My.MySettings
            Get
                Return Global.AFGArb.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
