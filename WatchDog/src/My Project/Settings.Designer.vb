Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                ' Mono writes a setting still at its default as an empty value, which would replace the
                ' default on the next start; a value set again is written as it is.
                For Each p As Global.System.Configuration.SettingsProperty In My.Settings.Properties
                    My.Settings(p.Name) = My.Settings(p.Name)
                Next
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
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8088/buy")> _
        Public Property BuySMSURL() As String
            Get
                Return CType(Me("BuySMSURL"), String)
            End Get
            Set(ByVal value As String)
                Me("BuySMSURL") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property DBPath() As String
            Get
                Return CType(Me("DBPath"), String)
            End Get
            Set(ByVal value As String)
                Me("DBPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property EmailErrorInformed() As Boolean
            Get
                Return CType(Me("EmailErrorInformed"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("EmailErrorInformed") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("{URL} is down since {DATE}: {STATUS}")> _
        Public Property EmailServerDown() As String
            Get
                Return CType(Me("EmailServerDown"), String)
            End Get
            Set(ByVal value As String)
                Me("EmailServerDown") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("{URL} is up again since {DATE}: {STATUS}")> _
        Public Property EmailServerUp() As String
            Get
                Return CType(Me("EmailServerUp"), String)
            End Get
            Set(ByVal value As String)
                Me("EmailServerUp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property FromAddress() As String
            Get
                Return CType(Me("FromAddress"), String)
            End Get
            Set(ByVal value As String)
                Me("FromAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("README.md")> _
        Public Property HelpURL() As String
            Get
                Return CType(Me("HelpURL"), String)
            End Get
            Set(ByVal value As String)
                Me("HelpURL") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Language() As String
            Get
                Return CType(Me("Language"), String)
            End Get
            Set(ByVal value As String)
                Me("Language") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("600")> _
        Public Property MainFormHeight() As Integer
            Get
                Return CType(Me("MainFormHeight"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainFormHeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property MainFormLeft() As Integer
            Get
                Return CType(Me("MainFormLeft"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainFormLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property MainFormState() As Integer
            Get
                Return CType(Me("MainFormState"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainFormState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property MainFormTop() As Integer
            Get
                Return CType(Me("MainFormTop"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainFormTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("800")> _
        Public Property MainFormWidth() As Integer
            Get
                Return CType(Me("MainFormWidth"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainFormWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property ShowChart() As Boolean
            Get
                Return CType(Me("ShowChart"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ShowChart") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8088/")> _
        Public Property SMSAPIUrl() As String
            Get
                Return CType(Me("SMSAPIUrl"), String)
            End Get
            Set(ByVal value As String)
                Me("SMSAPIUrl") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property SMTPAuth() As Boolean
            Get
                Return CType(Me("SMTPAuth"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SMTPAuth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property SMTPPassword() As String
            Get
                Return CType(Me("SMTPPassword"), String)
            End Get
            Set(ByVal value As String)
                Me("SMTPPassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property SMTPServerName() As String
            Get
                Return CType(Me("SMTPServerName"), String)
            End Get
            Set(ByVal value As String)
                Me("SMTPServerName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("25")> _
        Public Property SMTPServerPort() As UInt32
            Get
                Return CType(Me("SMTPServerPort"), UInt32)
            End Get
            Set(ByVal value As UInt32)
                Me("SMTPServerPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property SMTPUser() As String
            Get
                Return CType(Me("SMTPUser"), String)
            End Get
            Set(ByVal value As String)
                Me("SMTPUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property TestEmailAddress() As String
            Get
                Return CType(Me("TestEmailAddress"), String)
            End Get
            Set(ByVal value As String)
                Me("TestEmailAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Office2007Blue")> _
        Public Property VisualStyle() As Global.C1.Win.C1Ribbon.VisualStyle
            Get
                Return CType(Me("VisualStyle"), Global.C1.Win.C1Ribbon.VisualStyle)
            End Get
            Set(ByVal value As Global.C1.Win.C1Ribbon.VisualStyle)
                Me("VisualStyle") = value
            End Set
        End Property

    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.WatchDog.My.MySettings
            Get
                Return Global.WatchDog.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
