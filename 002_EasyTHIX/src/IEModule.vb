' Adds a context-menu command to Internet Explorer that collects the links to .jpg images on the
' current page and writes numbered local HTML gallery pages and slideshow pages from them. The
' DownloadBegin and DocumentComplete handlers keep two flags up to date. The click handler checks
' those flags first, so a gallery is built only after the page has loaded and when the page is not
' itself an image. The handler then fills the 1-based AllImagesBig array, derives a matching
' AllImagesSmall entry for each image, HTML-encodes both, writes the etg and etgs files into
' UserDir and opens the first page. A modeless wait form stays up during the link scan and the
' thumbnail step, and closing it stops the work at the next check.
Imports System.IO
Imports System.Net
Imports ObroVik.IE
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Interop.SHDocVw
Imports mshtml

''' <summary>
''' The class is COM-visible with a fixed GUID, so the shared register and unregister functions
''' below always record the module under the same class ID.
''' </summary>
<ComVisible(True), Guid("C51449F4-8864-4E47-A7C3-1555F35C9E55")> _
Public Class IEModule
    Inherits ADXIEModule

    ''' <summary>
    ''' Set by DownloadBegin and cleared by DocumentComplete. While it is set, the click handler
    ''' shows a warning and returns without scanning.
    ''' </summary>
    Private NavInProgress As Boolean
    ''' <summary>
    ''' Number of image links found by the last click. It is also the highest filled index in both
    ''' image arrays, because slot 0 is never used.
    ''' </summary>
    Dim AllImagesCounter As Integer
    ''' <summary>
    ''' Full image addresses indexed from 1. They are HTML-encoded once the thumbnails are derived,
    ''' then padded with Nothing up to a multiple of 500.
    ''' </summary>
    Dim AllImagesBig() As String
    ''' <summary>
    ''' Parallel to AllImagesBig: the same index holds the thumbnail address derived from that
    ''' image's link.
    ''' </summary>
    Dim AllImagesSmall() As String
    ''' <summary>
    ''' True when the last completed document on the expected host ended in "jpg". In that case the
    ''' click handler returns without any message.
    ''' </summary>
    Dim ImageLoadedOnline As Boolean
    ''' <summary>
    ''' Folder that receives every generated etg and etgs page. Only the parameterless constructor
    ''' sets it.
    ''' </summary>
    Dim UserDir As String
    ''' <summary>
    ''' Created by InitializeComponent, or lazily by GetContainer, and owns the command item.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ' Registers the current class as an Internet Explorer module
    <ComRegisterFunction()> _
    Public Shared Sub RegisterIEModule(ByVal t As Type)
        ADXIEModule.RegisterIEModuleInternal(t)
    End Sub

    ' Unregisters the current class as an Internet Explorer module
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterIEModule(ByVal t As Type)
        ADXIEModule.UnregisterIEModuleInternal(t)
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Both flags start cleared, so a click before any navigation event is allowed to proceed.
        NavInProgress = False
        ImageLoadedOnline = False
        ' Major version 5 covers the older Windows releases, where the local application data
        ' folder is used directly.
        If Environment.OSVersion.Version.Major = 5 Then
            UserDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Else
            ' On later versions that folder path ends in "Local", so appending "Low" gives the
            ' sibling LocalLow folder. That is the per-user location a Protected Mode browser
            ' process can write to.
            UserDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "Low"
        End If
    End Sub

    ' The class constructor
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' This overload adds the module to the supplied container and then runs
        ' InitializeComponent. It does not set UserDir.
        MyBase.New(container)

        container.Add(Me)
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Returns the module's own container and creates an empty one if InitializeComponent has not
    ''' run yet.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then
            components = New System.ComponentModel.Container()
        End If
        Return components
    End Function

    ''' <summary>
    ''' Typed view of the base class's browser object. DirectCast throws InvalidCastException if the
    ''' object is not a WebBrowser.
    ''' </summary>
    Public ReadOnly Property IEApp() As Interop.SHDocVw.WebBrowser
        Get
            Return DirectCast(IEObj, Interop.SHDocVw.WebBrowser)
        End Get
    End Property

    ''' <summary>
    ''' Typed view of the current document object. It throws the same way if the cast does not hold.
    ''' </summary>
    Public ReadOnly Property HTMLDocument() As mshtml.HTMLDocument
        Get
            Return DirectCast(HTMLDocumentObj, mshtml.HTMLDocument)
        End Get
    End Property

    ' InitializeComponent
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        ' Items
        EasyTHIX = New ObroVik.IE.ADXIECommandItem(components)
        EasyTHIX.ActiveIcon = "Icons.SampleIcon1"
        EasyTHIX.Caption = "EasyTHIX"
        EasyTHIX.CommandGuid = "{1E0F140F-2EFB-4BFF-AFE6-4DED9B9D1BD8}"
        EasyTHIX.InactiveIcon = "Icons.SampleIcon2"
        EasyTHIX.ShowInMenu = ObroVik.IE.ADXIECommandMenuType.ShowInContextMenu
        ' Adds commands to the collection
        Commands.Add(EasyTHIX)
        ModuleName = "EasyTHIX"
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on the click handler can bind to OnClick.
    ''' </summary>
    Friend WithEvents EasyTHIX As ObroVik.IE.ADXIECommandItem
    Friend WithEvents WaitForm As ObroVik.IE.ADXIECommandItem


    ' Attach your code to the ADXIECommandItem OnClick event.
    Private Sub EasyTHIX_OnClick(ByVal sender As Object, ByVal htmlDoc As Object) Handles EasyTHIX.OnClick
        ' The current address must contain the expected host string. Otherwise the handler shows a
        ' notice, starts a separate browser process on a fixed address and does nothing else.
        If Not IEApp.LocationURL.Contains("easynews.com") Then
            Message("EasyTHIX only works on EasyNews.com.", MsgBoxStyle.Information)
            System.Diagnostics.Process.Start("iexplore", "www.thumbgallery.example")
            Exit Sub
        End If
        ' Any navigation still in progress blocks the scan until DocumentComplete has fired.
        If NavInProgress Then
            Message("Please wait until the webpage has completely loaded or reload the page.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' A page that is a single loaded image has no gallery to build, so the handler returns
        ' silently.
        If ImageLoadedOnline Then
            Exit Sub
        End If
        Dim anchor As IHTMLElement
        Dim FoundStart, FoundEnd, NumPages, Counter As Integer
        Dim NextCounter, PrevCounter As Integer
        ' This local variable hides the WaitForm field for the rest of the handler. Show is
        ' modeless, so the code keeps running while the form is visible.
        Dim WaitForm As New WaitForm
        WaitForm.Show()
        WaitForm.TopMost = True
        Dim anchors As IHTMLElementCollection = HTMLDocumentObj.getElementsByTagName("a")
        ' Resetting the counter makes each click rebuild from scratch. The first ReDim Preserve
        ' then shrinks the array and drops entries left from an earlier click.
        AllImagesCounter = 0
        For Each anchor In anchors
            ' DoEvents lets the wait form repaint and receive a close click during a long scan.
            ' The Visible check that follows turns a closed form into a cancel.
            Application.DoEvents()
            If Not WaitForm.Visible Then Exit Sub
            Try
                ' If an anchor has no href, the value is null and ToString throws. The empty Catch
                ' then skips that anchor.
                Dim href As String = anchor.getAttribute("href", 0).ToString
                ' ".jpg" may appear anywhere in the address, not only at its end. IsWebAddress
                ' drops relative and non-http(s) links.
                If href.Contains(".jpg") AndAlso IsWebAddress(href) Then
                    AllImagesCounter = AllImagesCounter + 1 'one loop per image showing in a search
                    ' The array grows by one slot for each match, so the images occupy indexes 1
                    ' to AllImagesCounter.
                    ReDim Preserve AllImagesBig(AllImagesCounter)
                    AllImagesBig(AllImagesCounter) = href
                End If
            Catch ex As Exception
                'No href element
            End Try
        Next anchor
        'AllImagesSmall() duplicates the array AllImagesBig, with "th-" inserted to create thumbnail names e.g. some.jpg --> th-some.jpg
        ReDim AllImagesSmall(AllImagesCounter)
        For Counter = 1 To AllImagesCounter
            Application.DoEvents()
            If Not WaitForm.Visible Then Exit Sub
            PrevCounter = 0
            ' Walks the address backwards. FoundEnd becomes the 1-based position of the last
            ' slash, and FoundStart the position of the slash before it.
            For NextCounter = AllImagesBig(Counter).Length To 1 Step -1 'length of .jpg URL
                Application.DoEvents()
                If Not WaitForm.Visible Then Exit Sub
                ' Subtracting 1 turns the loop's 1-based position into the 0-based index that
                ' Substring expects.
                If AllImagesBig(Counter).Substring(NextCounter - 1, 1) = "/" Then PrevCounter = PrevCounter + 1
                If PrevCounter = 1 Then
                    FoundEnd = NextCounter
                    PrevCounter = PrevCounter + 1
                End If
                If PrevCounter = 3 Then
                    FoundStart = NextCounter
                    Exit For
                End If
            Next NextCounter
            Dim ThxLine1 As String = AllImagesBig(Counter).Substring(0, FoundEnd - 1)
            Dim ThxLine2 As String = ThxLine1.Substring(0, FoundStart)
            Dim ThxLine3 As String = ThxLine1.Substring(FoundStart)
            AllImagesSmall(Counter) = ThxLine2 & "th-" & ThxLine3
        Next Counter
        For Counter = 1 To AllImagesCounter
            ' Encoding happens after the slash search, so the search worked on the raw text. For
            ' example "a&b" becomes "a&amp;b", ready to be placed directly in attribute values.
            AllImagesBig(Counter) = WebUtility.HtmlEncode(AllImagesBig(Counter))
            AllImagesSmall(Counter) = WebUtility.HtmlEncode(AllImagesSmall(Counter))
        Next Counter
        NumPages = AllImagesCounter
        ' CInt rounds half to even, and the next line corrects any shortfall. With 1200 images,
        ' 2.4 rounds to 2, and since 1000 < 1200 the page count becomes 3. With 750 images, 1.5
        ' rounds to 2 and stays there.
        NumPages = CInt(NumPages / 500)
        If NumPages * 500 < AllImagesCounter Then NumPages = NumPages + 1
        ' Padding lets the fixed block of 50 reads on the last page index past the real images.
        ' Padded slots are Nothing and are written as empty attribute values.
        If NumPages * 500 > AllImagesCounter Then
            ReDim Preserve AllImagesBig(NumPages * 500)
            ReDim Preserve AllImagesSmall(NumPages * 500)
        End If
        Dim PageCounter As Integer
        Dim PageGallery As StreamWriter
        Dim KeyCounter As Integer
        For PageCounter = 1 To NumPages
            ' CreateText overwrites any page with the same number left by an earlier click.
            PageGallery = File.CreateText(UserDir & "\etg" & PageCounter.ToString & ".html")
            PageGallery.WriteLine("<html>")
            PageGallery.WriteLine("<title>EasyTHIX Image Gallery</title>")
            PageGallery.WriteLine("<body>")
            PageGallery.WriteLine("<H2 align=" & Chr(34) & "center" & Chr(34) & ">" & "EasyTHIX - Page " & PageCounter.ToString & " of " & CStr(NumPages) & " - " & AllImagesCounter.ToString & " thumbnails total</H2>")
            ' These headers announce the 50-per-page limit, which the fixed run of 50 writes
            ' further down enforces.
            PageGallery.WriteLine("<H3 align=" & Chr(34) & "center" & Chr(34) & ">TRIAL VERSION - ONLY 50 THUMBS WILL BE DISPLAYED PER PAGE INSTEAD OF 500 IN FULL VERSION</H3>")
            PageGallery.WriteLine("<H3 align=" & Chr(34) & "center" & Chr(34) & "><a href=" & Chr(34) & "http://www.thumbgallery.example" & Chr(34) & "target=" & Chr(34) & "_blank" & Chr(34) & ">click here and visit www.thumbgallery.example to buy the full version</a></H3>")
            ' Navigation links are plain local file paths built from UserDir, so the pages link to
            ' each other on disk.
            If PageCounter = 1 And NumPages > 1 Then PageGallery.WriteLine("<H2 align=" & Chr(34) & "center" & Chr(34) & "><a href=" & Chr(34) & UserDir & "\etg2.html" & Chr(34) & ">" & "NEXT PAGE</a></H2>")
            If PageCounter > 1 And PageCounter < NumPages Then
                PrevCounter = PageCounter - 1
                NextCounter = PageCounter + 1
                PageGallery.WriteLine("<H2 align=" & Chr(34) & "center" & Chr(34) & "><a href=" & Chr(34) & UserDir & "\etg" & PrevCounter.ToString & ".html" & Chr(34) & ">" & "BACK</a> <a href=" & Chr(34) & UserDir & "\etg" & NextCounter.ToString & ".html" & Chr(34) & ">" & "NEXT</a></H2>")
            End If
            If PageCounter = NumPages And NumPages > 1 Then
                PrevCounter = PageCounter - 1
                PageGallery.WriteLine("<H2 align=" & Chr(34) & "center" & Chr(34) & "><a href=" & Chr(34) & UserDir & "\etg" & PrevCounter.ToString & ".html" & Chr(34) & ">" & "PREVIOUS PAGE</a></H2>")
            End If
            ' The page-number bar appears only when there is more than one page. The current page
            ' is written as plain text and every other page as a link.
            If NumPages > 1 Then
                PageGallery.Write("<center>")
                For KeyCounter = 1 To NumPages
                    If KeyCounter = PageCounter Then
                        PageGallery.WriteLine(KeyCounter.ToString & " ")
                    Else
                        PageGallery.WriteLine("<a href=" & Chr(34) & UserDir & "\etg" & KeyCounter.ToString & ".html" & Chr(34) & ">" & KeyCounter.ToString & "</a> ")
                    End If
                Next KeyCounter
                PageGallery.WriteLine("</center>")
            End If
            ' Each gallery page links to its own slideshow file, etgs followed by the same page
            ' number.
            PageGallery.WriteLine("<center><a href=" & Chr(34) & UserDir & "\etgs" & PageCounter.ToString & ".html" & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "Slideshow for this page</a></center><br>" & "<br>")
            KeyCounter = 1
            ' Page n starts at index (n-1)*500+1, so page 1 starts at 1 and page 2 at 501.
            Counter = (PageCounter * 500 - 500)
            Counter = Counter + KeyCounter
            Application.DoEvents()
            ' Each of the 50 lines writes an anchor to the full image around its thumbnail,
            ' covering indexes Counter to Counter+49.
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 1) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 1) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 2) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 2) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 3) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 3) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 4) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 4) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 5) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 5) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 6) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 6) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 7) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 7) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 8) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 8) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 9) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 9) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 10) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 10) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 11) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 11) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 12) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 12) & Chr(34) & ">" & "</a>")
            ' These DoEvents calls keep the browser responsive while a page is written. This part
            ' does not check the wait form.
            Application.DoEvents()
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 13) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 13) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 14) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 14) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 15) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 15) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 16) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 16) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 17) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 17) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 18) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 18) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 19) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 19) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 20) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 20) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 21) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 21) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 22) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 22) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 23) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 23) & Chr(34) & ">" & "</a>")
            Application.DoEvents()
            ' Same pattern continues: index Counter+k is written as a link to the full image
            ' around thumbnail k.
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 24) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 24) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 25) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 25) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 26) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 26) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 27) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 27) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 28) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 28) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 29) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 29) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 30) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 30) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 31) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 31) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 32) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 32) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 33) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 33) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 34) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 34) & Chr(34) & ">" & "</a>")
            Application.DoEvents()
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 35) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 35) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 36) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 36) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 37) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 37) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 38) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 38) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 39) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 39) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 40) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 40) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 41) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 41) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 42) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 42) & Chr(34) & ">" & "</a>")
            Application.DoEvents()
            ' The last group ends at Counter+49, which is exactly 50 entries for the page.
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 43) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 43) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 44) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 44) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 45) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 45) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 46) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 46) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 47) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 47) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 48) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 48) & Chr(34) & ">" & "</a>")
            PageGallery.WriteLine("<a href=" & Chr(34) & AllImagesBig(Counter + 49) & Chr(34) & " target=" & Chr(34) & "_blank" & Chr(34) & ">" & "<img src=" & Chr(34) & AllImagesSmall(Counter + 49) & Chr(34) & ">" & "</a>")
            ' Repeats the page-number bar below the thumbnails.
            If NumPages > 1 Then
                PageGallery.Write("<br><br><center>")
                For KeyCounter = 1 To NumPages
                    If KeyCounter = PageCounter Then
                        PageGallery.WriteLine(KeyCounter.ToString & " ")
                    Else
                        PageGallery.WriteLine("<a href=" & Chr(34) & UserDir & "\etg" & KeyCounter.ToString & ".html" & Chr(34) & ">" & KeyCounter.ToString & "</a> ")
                    End If
                Next KeyCounter
                PageGallery.WriteLine("</center><br><br>")
            End If


            ' Repeats the previous and next links at the bottom, using the same page conditions as
            ' at the top.
            If PageCounter = 1 And NumPages > 1 Then PageGallery.WriteLine("<H2 align=" & Chr(34) & "center" & Chr(34) & "><a href=" & Chr(34) & UserDir & "\etg2.html" & Chr(34) & ">" & "NEXT PAGE</a></H2>")
            If PageCounter > 1 And PageCounter < NumPages Then
                PrevCounter = PageCounter - 1
                NextCounter = PageCounter + 1
                PageGallery.WriteLine("<H2 align=" & Chr(34) & "center" & Chr(34) & "><a href=" & Chr(34) & UserDir & "\etg" & PrevCounter.ToString & ".html" & Chr(34) & ">" & "BACK</a> <a href=" & Chr(34) & UserDir & "\etg" & NextCounter.ToString & ".html" & Chr(34) & ">" & "NEXT</a></H2>")
            End If
            If PageCounter = NumPages And NumPages > 1 Then
                PrevCounter = PageCounter - 1
                PageGallery.WriteLine("<H2 align=" & Chr(34) & "center" & Chr(34) & "><a href=" & Chr(34) & UserDir & "\etg" & PrevCounter.ToString & ".html" & Chr(34) & ">" & "PREVIOUS PAGE</a></H2>")
            End If
            PageGallery.WriteLine("</body>")
            PageGallery.WriteLine("</html>")
            ' Closing the writer flushes and finishes the page before the next file is created.
            PageGallery.Close()
        Next PageCounter
        For PageCounter = 1 To NumPages
            ' Only page 1 gets a working slideshow. Every other etgs file gets a single notice
            ' instead.
            If PageCounter = 1 Then
                PageGallery = File.CreateText(UserDir & "\etgs" & PageCounter.ToString & ".html")
                PageGallery.WriteLine("<html>")
                PageGallery.WriteLine("<title>EasyTHIX Image Gallery</title>")
                PageGallery.WriteLine("<body>")
                PageGallery.WriteLine("<center>")
                ' The links call the two script functions written further down, slideshowback and
                ' slideshowup.
                PageGallery.WriteLine("<H2><a href=" & Chr(34) & "JavaScript:slideshowback()" & Chr(34) & ">" & "BACK</a> <a href=" & Chr(34) & "JavaScript:slideshowup()" & Chr(34) & ">" & "NEXT</a></H2>")
                Counter = (PageCounter - 1) * 500 + 1
                ' The image named mypic starts on the first image of the page, and the script
                ' later replaces its src.
                PageGallery.WriteLine("<br><img src=" & Chr(34) & AllImagesBig(Counter) & Chr(34) & " name=" & Chr(34) & "mypic" & Chr(34) & " border=0></a>")
                PageGallery.WriteLine("<br><br><center>EasyTHIX is loading all Images in the background.")
                PageGallery.WriteLine("<br>If back or next do not work, pls wait a bit for the image to preload.</center>")
                PageGallery.WriteLine("<SCRIPT LANGUAGE=" & Chr(34) & "JavaScript" & Chr(34) & ">")
                ' num is the 1-based number of the image shown, matching the img1 to imgN globals
                ' below.
                PageGallery.WriteLine("var num=1")
                Dim ImagesThisPage As Integer
                Dim ImageCounter As Integer
                ' With 120 images, 500 > 120 gives 380 missing, so ImagesThisPage is 120. A full
                ' page uses 500.
                If PageCounter * 500 > AllImagesCounter Then
                    ImagesThisPage = PageCounter * 500
                    Dim ImagesMissing As Integer = (ImagesThisPage - AllImagesCounter)
                    ImagesThisPage = 500 - ImagesMissing
                Else
                    ImagesThisPage = 500
                End If
                For ImageCounter = 1 To ImagesThisPage
                    Counter = (PageCounter * 500 - 500) + ImageCounter
                    PageGallery.WriteLine("img" & ImageCounter.ToString & "=new Image ()")
                    PageGallery.WriteLine("img" & ImageCounter.ToString & ".src " & "= " & Chr(34) & JavaScriptString(WebUtility.HtmlDecode(AllImagesBig(Counter))) & Chr(34))
                Next ImageCounter
                PageGallery.WriteLine("function slideshowup()")
                PageGallery.WriteLine("{")
                PageGallery.WriteLine("num=num+1")
                ' Stepping past the last image wraps back to image 1.
                PageGallery.WriteLine("if (num>" & ImagesThisPage.ToString & ")")
                PageGallery.WriteLine("{num=1}")
                PageGallery.WriteLine("document.mypic.src=eval(" & Chr(34) & "img" & Chr(34) & "+num+" & Chr(34) & ".src" & Chr(34) & ")")
                PageGallery.WriteLine("}")
                PageGallery.WriteLine("function slideshowback()")
                PageGallery.WriteLine("{")
                PageGallery.WriteLine("num=num-1")
                ' Stepping back from image 1 wraps to the last image on the page.
                PageGallery.WriteLine("if (num==0)")
                PageGallery.WriteLine("{num=" & ImagesThisPage.ToString & "}")
                PageGallery.WriteLine("document.mypic.src=eval(" & Chr(34) & "img" & Chr(34) & "+num+" & Chr(34) & ".src" & Chr(34) & ")")
                PageGallery.WriteLine("}")
                PageGallery.WriteLine("</SCRIPT>")
                PageGallery.WriteLine("</body>")
                PageGallery.WriteLine("</html>")
                PageGallery.Close()
            Else
                PageGallery = File.CreateText(UserDir & "\etgs" & PageCounter.ToString & ".html")
                PageGallery.WriteLine("<html>")
                PageGallery.WriteLine("<title>EasyTHIX Image Gallery</title>")
                PageGallery.WriteLine("<body>")
                PageGallery.WriteLine("<center>")
                PageGallery.WriteLine("<H2>" & "ONLY THE SLIDESHOW ON PAGE 1 (ONE) WILL WORK IN THIS TRIAL" & "</H2>")
                PageGallery.WriteLine("</body>")
                PageGallery.WriteLine("</html>")
                PageGallery.Close()
            End If
        Next PageCounter
        ' With no image links, NumPages is 0, so no files are written and nothing is opened.
        ' Otherwise the shell opens etg1.html with its default handler.
        If NumPages > 0 Then System.Diagnostics.Process.Start(UserDir & "\etg1.html")
        ' The wait form is closed only at the end of a run that was not cancelled.
        WaitForm.Close()
    End Sub

    ''' <summary>
    ''' Every download start marks navigation as in progress, which blocks the click handler.
    ''' </summary>
    Private Sub IEModule_DownloadBegin() Handles Me.DownloadBegin
        NavInProgress = True
    End Sub

    Private Sub IEModule_DocumentComplete(ByVal pDisp As Object, ByVal url As String) Handles Me.DocumentComplete
        ' pDisp is not checked, so any DocumentComplete event clears the in-progress flag.
        NavInProgress = False
        ' The image flag is updated only on the expected host. Elsewhere it keeps its last value.
        If IEApp.LocationURL.Contains("easynews.com") Then
            ' URLs shorter than 5 characters leave the image flag unchanged.
            If url.Length < 5 Then Exit Sub
            ' The comparison is case-sensitive, so an address ending in "JPG" leaves the flag
            ' False.
            If url.Substring(url.Length - 3, 3) = "jpg" Then
                ImageLoadedOnline = True
            Else
                ImageLoadedOnline = False
            End If
        End If
    End Sub

    Private Sub Message(ByVal MessageText As String, ByVal Style As MsgBoxStyle)
        ' A thin wrapper, so every user notice goes through one MsgBox call.
        MsgBox(MessageText, Style)
    End Sub

    Private Shared Function IsWebAddress(ByVal value As String) As Boolean
        Dim address As Uri = Nothing
        If Not Uri.TryCreate(value, UriKind.Absolute, address) Then Return False
        Return address.Scheme = Uri.UriSchemeHttp OrElse address.Scheme = Uri.UriSchemeHttps
    End Function

    Private Shared Function JavaScriptString(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            If AscW(c) < 128 AndAlso Char.IsLetterOrDigit(c) Then
                sb.Append(c)
            Else
                ' "x4" writes four lowercase hex digits of the UTF-16 code unit. A character
                ' outside the basic plane becomes two escapes, which JavaScript joins back
                ' together.
                sb.Append("\u").Append(AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' A COM-visible subclass with no members of its own, so it adds nothing to the base
    ''' context-menu dispatcher's behaviour.
    ''' </summary>
    <ComVisible(True)> _
    Public Class IECustomContextMenuCommands
        Inherits ADXIEModule.ADXIEContextMenuCommandDispatcher
    End Class

    ''' <summary>
    ''' A COM-visible subclass with no members of its own, so it adds nothing to the base command
    ''' dispatcher's behaviour.
    ''' </summary>
    <ComVisible(True)> _
    Public Class IECustomCommands
        Inherits ADXIEModule.ADXIECommandDispatcher
    End Class

End Class
