Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports Microsoft.Win32

''' <summary>
''' Every class in this collection shares one ServiceRun, created before the first test and disposed
''' after the last, and the tests in it do not run in parallel, which they need because the registry
''' keys, the settings and the open forms are shared.
''' </summary>
<Collection("ZalviTor")>
Public Class ZalviTorTests
    ''' <summary>
    ''' Injected by xUnit from the collection fixture; tests use it to read what the service wrote
    ''' to its outbox.
    ''' </summary>
    Private ReadOnly service As ServiceRun

    Public Sub New(ByVal service As ServiceRun)
        Me.service = service
    End Sub

    Private Shared Function MenuTexts(ByVal menu As ToolStripMenuItem) As String()
        ' Separators take part too, with empty text, which is why the expected menu has "" between
        ' the commands and the titles.
        Return menu.DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub ShowingTheToolbarSetsClockStatusAndDefaultFavourites()
        Using tb As New ShownToolBar()
            ' "Europe/London" is an IANA zone id; the clock may have been set in the minute before
            ' this read, so both that minute and the current one are accepted.
            Dim london As Date = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(Date.UtcNow, "Europe/London")
            Assert.Contains(tb.Bar.UKTime.Text, {london.AddMinutes(-1).ToString("HH:mm"), london.ToString("HH:mm")})
            Assert.True(tb.Bar.statusOff.Visible)
            Assert.False(tb.Bar.statusOn.Visible)
            Assert.Equal("Start", tb.Bar.StartStop.Text)
            Dim titles As String() = {"BBC", "ITV", "Channel 4", "Five", "Sky"}
            ' With no favourites file given, showing the toolbar writes the five defaults, and the
            ' panel buttons and the menu follow the file's order.
            Assert.Equal(titles, XDocument.Load(tb.FavouritesFile).Root.Elements("book").Select(Function(b) b.Element("title").Value))
            Assert.Equal(titles, {tb.Bar.Book1, tb.Bar.Book2, tb.Bar.Book3, tb.Bar.Book4, tb.Bar.Book5}.Where(Function(b) b.Visible).Select(Function(b) b.Text))
            Assert.Equal({"Add favorite", "Edit favorites", ""}.Concat(titles), MenuTexts(tb.Bar.BookmarksMenuItem))
            ' Each menu fits its strip; one that does not is neither drawn nor opened by a click.
            For Each menu As ToolStripMenuItem In {tb.Bar.BookmarksMenuItem, tb.Bar.HighlightsMenuItem, tb.Bar.SettingsToolStripMenuItem1}
                ' Main placement means the item sits on the strip itself and not in the overflow
                ' menu.
                Assert.Equal(ToolStripItemPlacement.Main, menu.Placement)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub PanelButtonAndFavouritesEntryNavigateTheBrowser()
        Using tb As New ShownToolBar()
            tb.Bar.Book2.PerformClick()
            ' The suffix of the menu item's name is the 1-based position of the favourite, so _5
            ' is the fifth default and _6 below is the first one added.
            tb.Bar.BookmarksMenuItem.DropDownItems("BookmarksMenuItemList_5").PerformClick()
            ' Navigations holds the BeforeNavigate2 addresses in order, so this checks both
            ' targets and their sequence.
            Assert.Equal({"http://www.itv.com/CatchUp/", "http://www.sky.com/"}, tb.Navigations)
        End Using
    End Sub

    <Fact>
    Public Sub FavouritesAreAddedFromThePageListedChangedAndRemoved()
        Using tb As New ShownToolBar(), boxes As New MessageBoxes()
            tb.Open("Quiz night")
            tb.Bar.AddBookmarksMenuItem.PerformClick()
            Dim add As Form = tb.Bar.addBookDialog
            ' The add dialog is filled from the page just opened, its title and the browser's
            ' current address.
            Assert.Equal({"Quiz night", tb.Browser.LocationURL}, {add.Controls("title").Text, add.Controls("url").Text})
            Assert.False(add.Controls("main").Enabled)   ' the five main favourites fill the panel
            ShownToolBar.Click(add, "add")
            Assert.Equal("Quiz night", tb.Bar.BookmarksMenuItem.DropDownItems("BookmarksMenuItemList_6").Text)

            tb.Bar.EditBookmarksMenuItem.PerformClick()
            Dim list As ListView = tb.Bar.bookmarksList.Controls("bookmarksListItems")
            ' Row 5 is the sixth favourite, the one just added; SubItems(3) below is its title
            ' column.
            list.Items(5).Selected = True
            ShownToolBar.Raise(list, "OnDoubleClick")
            Dim edit As Form = tb.Bar.editBookDialog
            Assert.False(edit.Controls("main").Enabled)
            edit.Controls("title").Text = "Quiz"
            ShownToolBar.Click(edit, "change")
            Assert.Equal("Quiz", list.Items(5).SubItems(3).Text)
            Assert.Equal("Quiz", tb.Bar.BookmarksMenuItem.DropDownItems("BookmarksMenuItemList_6").Text)

            list.Items(5).Selected = True
            ShownToolBar.Raise(list, "OnDoubleClick")
            ShownToolBar.Click(tb.Bar.editBookDialog, "delete")
            ' MessageBoxes answers the confirmation with OK, so the removal goes ahead.
            Assert.Equal({"Want to remove this favorite?"}, boxes.Texts)
            ' The removal reaches all three places: the list, the file and the menu.
            Assert.Equal(5, list.Items.Count)
            Assert.Equal(5, XDocument.Load(tb.FavouritesFile).Root.Elements("book").Count())
            Assert.Null(tb.Bar.BookmarksMenuItem.DropDownItems("BookmarksMenuItemList_6"))
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutLicenceOpensTheWelcomeAndTheLoginIsRefused()
        Using tb As New ShownToolBar(), boxes As New MessageBoxes()
            Dim changedOffTheToolbarsThread As Boolean
            ' The flag accumulates with Or, so a single visibility change made off the toolbar's
            ' thread is enough to fail the last check.
            AddHandler tb.Bar.loading.VisibleChanged, Sub() changedOffTheToolbarsThread = changedOffTheToolbarsThread Or tb.Bar.InvokeRequired
            tb.Bar.StartStop.PerformClick()
            Dim welcome As Form = tb.Bar.startDialog
            Assert.Equal("ZalviTor - Start", welcome.Text)
            ShownToolBar.Click(welcome, "checkTrialVersion")
            ShownToolBar.Click(welcome, "okButton")
            ' The login answer arrives from another thread, so events are pumped for up to 30 s
            ' until a box has been answered and the loading image is hidden.
            ShownToolBar.WaitFor(Function() boxes.Texts.Count > 0 AndAlso Not tb.Bar.loading.Visible)
            ' No licence loader runs here, so the identity check fails before the service is asked.
            Assert.Equal({"Cannot connect to server or your session has expired."}, boxes.Texts)
            Assert.Equal("Start", tb.Bar.StartStop.Text)
            Assert.True(tb.Bar.StartStop.Enabled)
            Assert.False(changedOffTheToolbarsThread)
            ' A refused login leaves the licence state untouched: status 0 and no serial.
            Assert.Equal(0, zalvitor.security.getStatus())
            Assert.Equal("", zalvitor.security.getSerial())
        End Using
    End Sub

    <Fact>
    Public Sub LicenceAndRestoreEntriesActInTheStartState()
        Using tb As New ShownToolBar(), boxes As New MessageBoxes()
            tb.Bar.ChangeSerial.PerformClick()
            ' The spaces around the key show that saving trims it, giving "1234".
            tb.Bar.serialDialog.Controls("serialKey").Text = " 1234 "
            ShownToolBar.Click(tb.Bar.serialDialog, "save")
            Assert.Equal("1234", zalvitor.security.getSerial())

            tb.Bar.RemoveLicenseFromThisPCToolStripMenuItem.PerformClick()
            Assert.Equal("", zalvitor.security.getSerial())

            ' The browser still holds the add-in's proxy from a session that ended badly.
            SetProxies(1, Ours, Ours)
            tb.Bar.RestoreSystemToolStripMenuItem.PerformClick()
            ' Restore then turns the proxy off and empties the server.
            Assert.Equal({0, ""}, {Registry.GetValue(IEKey, Settings.RegisterEnabled, Nothing), Registry.GetValue(IEKey, Settings.RegisterProxy, Nothing)})
            ' Removing the licence asks first, and restoring reports its result, giving exactly
            ' these two boxes in order.
            Assert.Equal({"Want to remove this license from this PC?", "Your connection was restored."}, boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub TellAFriendChecksTheFormAndSendsTheMail()
        Using tb As New ShownToolBar(), boxes As New MessageBoxes()
            tb.Bar.SendToFriend.PerformClick()
            Dim dialog As Form = tb.Bar.sendFriendDialog
            ' The first send, with every field empty, reports each missing field in turn, which is
            ' three boxes; the second gets only the format error for "bob"; the third sends.
            ShownToolBar.Click(dialog, "send")
            dialog.Controls("fromname").Text = "Ann"
            dialog.Controls("toname").Text = "Bob"
            dialog.Controls("tomail").Text = "bob"
            ShownToolBar.Click(dialog, "send")
            dialog.Controls("tomail").Text = "bob@example.com"
            ShownToolBar.Click(dialog, "send")
            Assert.Equal({"Your name is required.", "Your friend's name is required", "Your friend's e-mail is required.", "Wrong e-mail format.", "Mail was sent to your friend."}, boxes.Texts)
            ' The service writes what it sends to its outbox, so the recipient header shows the
            ' mail really went out.
            Assert.Contains("To: Bob <bob@example.com>", service.Outbox)
            Assert.False(dialog.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub BuyNowLogoAboutAndTheClockMinute()
        Using tb As New ShownToolBar(), boxes As New MessageBoxes()
            tb.Bar.BuyNowToolStripMenuItem.PerformClick()
            ShownToolBar.Raise(tb.Bar.Logo, "OnClick")
            ' The Buy Now entry and a click on the logo navigate in that order.
            Assert.Equal({Settings.ZalviTorBuyNowUrl, "http://www.tv-toolbar.example"}, tb.Navigations)
            tb.Bar.AboutZalviTor.PerformClick()
            Assert.Equal({"About ZalviTor" & vbCrLf & vbCrLf & "Version " & Settings.ZalviTorVersion}, boxes.Texts)
            tb.Bar.UKTime.Text = "14:05"
            ShownToolBar.Raise(tb.Bar.UKHour, "OnTick")
            ' A tick of the clock timer adds one minute to the shown time, turning 14:05 into
            ' 14:06.
            Assert.Equal("14:06", tb.Bar.UKTime.Text)
        End Using
    End Sub

    ' The rules beneath the jobs.

    Private Shared ReadOnly Settings As zalvitor.My.MySettings = zalvitor.My.MySettings.Default
    ''' <summary>
    ''' Both keys are full paths beginning with HKEY_CURRENT_USER\, the form Registry.GetValue and
    ''' SetValue accept.
    ''' </summary>
    Private Shared ReadOnly IEKey As String = Settings.RegisterInternetExplorerPath
    Private Shared ReadOnly OwnKey As String = Settings.RegisterZalviTorPath
    ''' <summary>
    ''' Ours is the proxy the add-in sets, User one the user had, and Other a third that neither of
    ''' them set.
    ''' </summary>
    Private Const Ours As String = "proxy.example:3128", User As String = "user.example:8080", Other As String = "other.example:80"

    ''' <summary>The browser's current proxy, the user's one saved by the add-in, and the one the add-in set.</summary>
    Private Shared Sub SetProxies(ByVal status As Integer, ByVal current As String, ByVal saved As String)
        ' The browser's proxy is always left enabled, so each row only varies which server it
        ' holds.
        Registry.SetValue(IEKey, Settings.RegisterEnabled, 1)
        Registry.SetValue(IEKey, Settings.RegisterProxy, current)
        Registry.SetValue(OwnKey, Settings.RegisterStatus, status)
        Registry.SetValue(OwnKey, Settings.RegisterEnabled, 1)
        Registry.SetValue(OwnKey, Settings.RegisterProxy, saved)
        ' The add-in's own proxy is always recorded as Ours, which is how a row's current or saved
        ' value is recognised as the add-in's.
        Registry.SetValue(OwnKey, Settings.RegisterOurProxy, Ours)
    End Sub

    ''' <summary>
    ''' With status 0 the browser gets the saved proxy back, or is turned off and emptied when the
    ''' saved one is Ours; with status 1 and the browser on Ours nothing changes, while any other
    ''' browser proxy is kept and the status drops to 0.
    ''' </summary>
    <Theory>
    <InlineData(0, Ours, Ours, 0, "", 0)>
    <InlineData(0, Ours, User, 1, User, 0)>
    <InlineData(0, Other, Ours, 0, "", 0)>
    <InlineData(0, Other, User, 1, User, 0)>
    <InlineData(0, User, User, 1, User, 0)>
    <InlineData(1, Other, Ours, 1, Other, 0)>
    <InlineData(1, Ours, User, 1, Ours, 1)>
    Public Sub ProxySettingsStatusBringsTheBrowserProxyInLine(ByVal status As Integer, ByVal current As String, ByVal saved As String, ByVal enable As Integer, ByVal server As String, ByVal newStatus As Integer)
        ' No toolbar is built in this theory, so it clears the keys itself before and after every
        ' row.
        ShownToolBar.ClearRegistry()
        SetProxies(status, current, saved)
        Assert.True(zalvitor.security.proxySettingsStatus())
        Assert.Equal({enable, server, newStatus}, {Registry.GetValue(IEKey, Settings.RegisterEnabled, Nothing), Registry.GetValue(IEKey, Settings.RegisterProxy, Nothing), Registry.GetValue(OwnKey, Settings.RegisterStatus, Nothing)})
        ShownToolBar.ClearRegistry()
    End Sub

    <Fact>
    Public Sub FavouritesAreReadAndWrittenByChildPosition()
        ' Child 0 is the key, 1 "main", 2 the title and 3 the address; only main "1" takes a panel button.
        Using tb As New ShownToolBar("<bookmarks><book><key>3</key><main>0</main><title>Three</title><url>http://three.example/</url></book>" &
                                     "<book><key>9</key><main>1</main><title>Nine</title><url>http://nine.example/</url></book></bookmarks>")
            ' Only the second book has main 1, so it alone takes a panel button, which is Book1,
            ' even though it comes second in the file.
            Assert.Equal({"Nine"}, {tb.Bar.Book1, tb.Bar.Book2}.Where(Function(b) b.Visible).Select(Function(b) b.Text))
            ' The menu lists every favourite in file order after the two commands and the
            ' separator.
            Assert.Equal({"Three", "Nine"}, MenuTexts(tb.Bar.BookmarksMenuItem).Skip(3))
            tb.Bar.Book1.PerformClick()
            Assert.Equal({"http://nine.example/"}, tb.Navigations)

            tb.Open("Page")
            tb.Bar.AddBookmarksMenuItem.PerformClick()
            ShownToolBar.Click(tb.Bar.addBookDialog, "add")
            Dim added As XElement = XDocument.Load(tb.FavouritesFile).Root.Elements().Last()
            Assert.Equal({"key", "main", "title", "url"}, added.Elements().Select(Function(e) e.Name.LocalName))
            ' The new key is one above the highest key (9, so 10) and not the number of books, and
            ' main is 0 because the box was not ticked.
            Assert.Equal({"10", "0", "Page"}, added.Elements().Take(3).Select(Function(e) e.Value))
        End Using
    End Sub

    <Theory>
    <InlineData("ann.lee@mail.example.com", True)>
    <InlineData("ann@[127.0.0.1]", True)>
    <InlineData("ann@example.museum", False)>
    <InlineData("ann.example.com", False)>
    Public Sub IsEmailChecksTheAddressForm(ByVal address As String, ByVal valid As Boolean)
        Using bar As New zalvitor.ToolBar()
            ' The rows pin which address forms pass: a dotted local part and a bracketed IP
            ' literal do, while a six-letter last label and an address without @ do not.
            Assert.Equal(valid, bar.isEmail(address))
        End Using
    End Sub

    <Theory>
    <InlineData("proxy.example:3128", "proxy.example", 3128)>
    <InlineData("proxy.example", "", 0)>
    Public Sub ProxyUrlAndPortSplitHostAndPort(ByVal proxy As String, ByVal url As String, ByVal port As Integer)
        ' An address without a colon yields an empty host and port 0.
        Assert.Equal(url, zalvitor.security.getProxyUrl(proxy))
        Assert.Equal(port, zalvitor.security.getProxyPort(proxy))
    End Sub
End Class
