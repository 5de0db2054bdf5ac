Option Strict On
Option Explicit On


Namespace My

    ''' <summary>
    ''' Application-scoped settings. An add-in is loaded by the browser, whose own .config is read,
    ''' so every value is compiled in as its default; a host .config section
    ''' applicationSettings/zalvitor.My.MySettings overrides it.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ZalviTor")>  _
        Public ReadOnly Property UKMsgBoxTitle() As String
            Get
                Return CType(Me("UKMsgBoxTitle"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HKEY_CURRENT_USER\Software\Zalvitor")>  _
        Public ReadOnly Property RegisterZalviTorPath() As String
            Get
                Return CType(Me("RegisterZalviTorPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ProductKey")>  _
        Public ReadOnly Property RegisterProductKey() As String
            Get
                Return CType(Me("RegisterProductKey"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Status")>  _
        Public ReadOnly Property RegisterStatus() As String
            Get
                Return CType(Me("RegisterStatus"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ProxyEnable")>  _
        Public ReadOnly Property RegisterEnabled() As String
            Get
                Return CType(Me("RegisterEnabled"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ProxyServer")>  _
        Public ReadOnly Property RegisterProxy() As String
            Get
                Return CType(Me("RegisterProxy"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("OurProxy")>  _
        Public ReadOnly Property RegisterOurProxy() As String
            Get
                Return CType(Me("RegisterOurProxy"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Internet Settings")>  _
        Public ReadOnly Property RegisterInternetExplorerPath() As String
            Get
                Return CType(Me("RegisterInternetExplorerPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("bookmarks.xml")>  _
        Public ReadOnly Property BookmarksXmlFileName() As String
            Get
                Return CType(Me("BookmarksXmlFileName"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public ReadOnly Property BookmarksPanelMaxSize() As Integer
            Get
                Return CType(Me("BookmarksPanelMaxSize"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1.0")>  _
        Public ReadOnly Property ZalviTorVersion() As String
            Get
                Return CType(Me("ZalviTorVersion"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.tv-toolbar.example/buy")>  _
        Public ReadOnly Property ZalviTorBuyNowUrl() As String
            Get
                Return CType(Me("ZalviTorBuyNowUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8765/services/zalvitor.php")>  _
        Public ReadOnly Property zalvitor_ws_zalvitor() As String
            Get
                Return CType(Me("zalvitor_ws_zalvitor"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.zalvitor.My.MySettings
            Get
                Return Global.zalvitor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
