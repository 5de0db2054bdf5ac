Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Threading
Imports Microsoft.Win32
Imports ObroVik.IE

''' <summary>
''' Runs the web-service stand-in once for all ZalviTor tests, from a copy in a temp folder (its
''' outbox lands there), and points the add-on's service setting at it as a host .config would.
''' </summary>
Public NotInheritable Class ServiceRun
    Implements IDisposable

    Public ReadOnly Folder As String = TempFolder()
    Private ReadOnly server As Process

    Public Sub New()
        Dim script As String = Path.Combine(Folder, "zalvitor_service.py")
        File.Copy(Path.Combine(RepoRoot(), "stubs", "zalvitor-service", "zalvitor_service.py"), script)
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        server = Process.Start(New ProcessStartInfo("python3", """" & script & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        server.StandardOutput.ReadLine()   ' printed once it listens
        zalvitor.My.MySettings.Default("zalvitor_ws_zalvitor") = "http://127.0.0.1:" & port & "/services/zalvitor.php"
    End Sub

    Public ReadOnly Property Outbox As String
        Get
            Dim file As String = Path.Combine(Folder, "outbox.txt")
            Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
        End Get
    End Property

    Public Shared Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "zalvitor-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Private Shared Function RepoRoot() As String
        Dim dir As String = Path.GetDirectoryName(GetType(ServiceRun).Assembly.Location)
        While Not Directory.Exists(Path.Combine(dir, "stubs", "zalvitor-service"))
            dir = Path.GetDirectoryName(dir)
        End While
        Return dir
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub
End Class

<CollectionDefinition("ZalviTor")>
Public Class ZalviTorCollection
    Implements ICollectionFixture(Of ServiceRun)
End Class

''' <summary>
''' The toolbar as the framework shows it: the browser stand-in's site goes to the module and then,
''' on the same thread, to the toolbar, IE takes the toolbar's window, and ShowDW(True) raises
''' OnBeforeShow. The add-on's registry key starts empty, and the favourites file is kept in a temp
''' folder instead of beside the runner.
''' </summary>
Friend NotInheritable Class ShownToolBar
    Implements IDisposable

    Public ReadOnly Browser As New Global.SHDocVw.WebBrowserClass
    Public ReadOnly Bar As zalvitor.ToolBar
    Public ReadOnly Folder As String = ServiceRun.TempFolder()
    ''' <summary>The addresses the add-on asked the browser to open (its BeforeNavigate2 events).</summary>
    Public ReadOnly Navigations As New List(Of String)

    Public Sub New(Optional favourites As String = Nothing)
        ClearRegistry()
        If favourites IsNot Nothing Then File.WriteAllText(FavouritesFile, favourites)
        Dim point As IConnectionPoint = Nothing
        DirectCast(Browser, IConnectionPointContainer).FindConnectionPoint(GetType(IBeforeNavigate).GUID, point)
        point.Advise(New NavigationRecorder(Navigations), 0)
        Dim site As New IEHost.BandSite(Browser)
        DirectCast(New zalvitor.IEModule(), IObjectWithSite).SetSite(site)
        Bar = New zalvitor.ToolBar()
        GetType(zalvitor.ToolBar).GetField("toolbarPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Bar, Folder)
        DirectCast(Bar, IObjectWithSite).SetSite(site)
        Dim window As IntPtr
        DirectCast(Bar, IDeskBand).GetWindow(window)
        DirectCast(Bar, IDeskBand).ShowDW(True)
    End Sub

    Public ReadOnly Property FavouritesFile As String
        Get
            Return Path.Combine(Folder, zalvitor.My.MySettings.Default.BookmarksXmlFileName)
        End Get
    End Property

    ''' <summary>Opens a page of the given title in the browser.</summary>
    Public Sub Open(ByVal title As String)
        Dim page As String = Path.Combine(Folder, "page.html")
        File.WriteAllText(page, "<html><head><title>" & title & "</title></head><body></body></html>")
        Browser.Navigate(New Uri(page).AbsoluteUri)
    End Sub

    Public Shared Sub ClearRegistry()
        Dim settings = zalvitor.My.MySettings.Default
        Registry.CurrentUser.DeleteSubKeyTree(settings.RegisterZalviTorPath.Substring("HKEY_CURRENT_USER\".Length), False)
        Using ie As RegistryKey = Registry.CurrentUser.CreateSubKey(settings.RegisterInternetExplorerPath.Substring("HKEY_CURRENT_USER\".Length))
            ie.DeleteValue(settings.RegisterEnabled, False)
            ie.DeleteValue(settings.RegisterProxy, False)
        End Using
    End Sub

    ''' <summary>
    ''' Asks the window manager to make form the active window, as a user's click in it does (the
    ''' dialogs' handlers read Form.ActiveForm), waits until it is, then clicks its control.
    ''' </summary>
    Public Shared Sub Click(ByVal form As Form, ByVal name As String)
        form.Activate()
        WaitFor(Function() Form.ActiveForm Is form)
        Dim button As Object = form.Controls(name)
        button.PerformClick()
    End Sub

    ''' <summary>Raises a control event that has no PerformClick (OnClick of a picture, OnDoubleClick of a list, OnTick of a timer).</summary>
    Public Shared Sub Raise(ByVal target As Object, ByVal method As String)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
    End Sub

    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Date.Now.AddSeconds(30)
        While Not condition() AndAlso Date.Now < deadline
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
        Bar.Dispose()
        ClearRegistry()
        Directory.Delete(Folder, True)
    End Sub

End Class

''' <summary>The browser's DWebBrowserEvents2 as far as the tests listen: BeforeNavigate2.</summary>
<ComImport, Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
Public Interface IBeforeNavigate
    <DispId(250)> Sub BeforeNavigate2(ByVal pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object, ByRef Cancel As Boolean)
End Interface

Friend NotInheritable Class NavigationRecorder
    Implements IBeforeNavigate
    Private ReadOnly urls As List(Of String)

    Public Sub New(ByVal urls As List(Of String))
        Me.urls = urls
    End Sub

    Public Sub BeforeNavigate2(ByVal pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object, ByRef Cancel As Boolean) Implements IBeforeNavigate.BeforeNavigate2
        urls.Add(URL)
    End Sub
End Class

''' <summary>
''' Answers every message box shown while it lives (on any thread) with OK and keeps its text,
''' as a user's click can: once the window manager has made the box the active window.
''' </summary>
Friend NotInheritable Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private WithEvents timer As New System.Windows.Forms.Timer With {.Interval = 50, .Enabled = True}

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Tag Is Nothing AndAlso f Is Form.ActiveForm).ToList()
            box.Tag = Texts
            SyncLock Texts
                Texts.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
            End SyncLock
            box.BeginInvoke(New Action(Sub() box.DialogResult = DialogResult.OK))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
