' Defines a COM-visible browser module whose only toolbar item is set up in InitializeComponent.
' The COM registration and unregistration hooks pass straight to shared helpers on the base class.
' Both constructors run InitializeComponent, so the toolbar exists whichever one the host calls.
' Two read-only properties cast the base class's browser and document objects to their interop
' types.
Imports ObroVik.IE

<System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.Guid("09C98478-3B7A-45F3-A309-5229E3635487")> _
Public Class IEModule
    Inherits ObroVik.IE.ADXIEModule

#Region " Add-in Express automatic code "
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub RegisterIEModule(ByVal t As Type)
        ObroVik.IE.ADXIEModule.RegisterIEModuleInternal(t)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub UnregisterIEModule(ByVal t As Type)
        ObroVik.IE.ADXIEModule.UnregisterIEModuleInternal(t)
    End Sub

    ''' <summary>
    ''' The toolbar item is created with the components container, so the container owns it.
    ''' </summary>
    Friend WithEvents ZalviTorToolbar As ObroVik.IE.ADXIEToolBarItem
    Private components As System.ComponentModel.IContainer
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ZalviTorToolbar = New ObroVik.IE.ADXIEToolBarItem(Me.components)
        '
        'ZalviTorToolbar
        '
        Me.ZalviTorToolbar.LoadAtStartup = True
        Me.ZalviTorToolbar.MenuText = "ZalviTor"
        Me.ZalviTorToolbar.Position = ObroVik.IE.ADXIEToolBarPosition.tbpAny
        Me.ZalviTorToolbar.ToolBarType = "zalvitor.ToolBar"
        '
        'ieModule
        '
        Me.ModuleName = "zalvitor"
        Me.ToolBars.Add(Me.ZalviTorToolbar)

    End Sub
    ''' <summary>
    ''' If components is still Nothing, a new container is created here, so callers never get
    ''' Nothing.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        GetContainer = components
    End Function
#End Region

    Public Sub New()
        MyBase.New()
        'This call is required for the Add-in Express Add-in.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The module adds itself to the given container before building its own components; a Nothing
    ''' container throws at container.Add.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)
        'This call is required for the Add-in Express Add-in.
        container.Add(Me)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A Nothing IEObj gives Nothing. An object that does not support the WebBrowser interface
    ''' makes CType throw InvalidCastException.
    ''' </summary>
    Public ReadOnly Property IEApp() As Interop.SHDocVw.WebBrowser
        Get
            IEApp = CType(Me.IEObj, Interop.SHDocVw.WebBrowser)
        End Get
    End Property
    Public ReadOnly Property HTMLDocument() As mshtml.HTMLDocument
        Get
            HTMLDocument = CType(Me.HTMLDocumentObj, mshtml.HTMLDocument)
        End Get
    End Property

    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class IECustomContextMenuCommands
        Inherits ADXIEModule.ADXIEContextMenuCommandDispatcher
    End Class

    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class IECustomCommands
        Inherits ADXIEModule.ADXIECommandDispatcher
    End Class

End Class
