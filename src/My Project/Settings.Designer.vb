Namespace My

    'User-scoped settings of Settings.settings; My.Application saves them on exit.
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Private Shared addedHandler As Boolean
        Private Shared addedHandlerLockObject As New Object

        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("なし")> _
        Public Property MirrorType() As String
            Get
                Return CType(Me("MirrorType"), String)
            End Get
            Set(ByVal value As String)
                Me("MirrorType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property RenkeiEnd() As Boolean
            Get
                Return CType(Me("RenkeiEnd"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("RenkeiEnd") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property OptionExpand() As Boolean
            Get
                Return CType(Me("OptionExpand"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("OptionExpand") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("215, 145")> _
        Public Property MainSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("MainSize"), Global.System.Drawing.Size)
            End Get
            Set(ByVal value As Global.System.Drawing.Size)
                Me("MainSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("100, 100")> _
        Public Property MainLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("MainLocation"), Global.System.Drawing.Point)
            End Get
            Set(ByVal value As Global.System.Drawing.Point)
                Me("MainLocation") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.PD_CellRotateTrim.My.MySettings
            Get
                Return Global.PD_CellRotateTrim.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
