Option Strict On
Option Explicit On


Namespace My

    ''' <summary>
    ''' The settings of the test client (user scope, saved by My.Settings.Save): the address of the
    ''' web service, the proxy, the last basket file, the addresses used before and the log pane.
    ''' The defaults are in app.config.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8080/GWSDTA.asmx")>  _
        Public Property ws_add() As String
            Get
                Return CType(Me("ws_add"), String)
            End Get
            Set(ByVal value As String)
                Me("ws_add") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseProxy() As Boolean
            Get
                Return CType(Me("UseProxy"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UseProxy") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Proxy_url() As String
            Get
                Return CType(Me("Proxy_url"), String)
            End Get
            Set(ByVal value As String)
                Me("Proxy_url") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Proxy_user() As String
            Get
                Return CType(Me("Proxy_user"), String)
            End Get
            Set(ByVal value As String)
                Me("Proxy_user") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Proxy_pass() As String
            Get
                Return CType(Me("Proxy_pass"), String)
            End Get
            Set(ByVal value As String)
                Me("Proxy_pass") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DefaultSaveFileBasket() As String
            Get
                Return CType(Me("DefaultSaveFileBasket"), String)
            End Get
            Set(ByVal value As String)
                Me("DefaultSaveFileBasket") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()>  _
        Public Property UrlHistory() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("UrlHistory"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("UrlHistory") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ShowLog() As Boolean
            Get
                Return CType(Me("ShowLog"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ShowLog") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.GUIDTATestContractor.My.MySettings
            Get
                Return Global.GUIDTATestContractor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
