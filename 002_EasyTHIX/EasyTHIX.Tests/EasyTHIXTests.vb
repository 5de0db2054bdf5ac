Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports mshtml
Imports ObroVik.IE
Imports Xunit

''' <summary>
''' The EasyTHIX command as IE runs it: the module gets the browser stand-in's site, the browser opens
''' a page, and the add-on's dispatcher executes command 0 with the page's window. The per-user folder
''' (%LOCALAPPDATA%Low) and the iexplore program are a temp folder's; message boxes are answered and
''' their texts kept.
''' </summary>
Public NotInheritable Class EasyTHIXTests
    Implements IDisposable, IMessageFilter

    ''' <summary>
    ''' A fresh temp root for each test; xUnit builds a new instance of the class for every test, so
    ''' every test gets its own folder and environment setup, and Dispose removes both.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "easythix-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The command's gallery and slideshow files are read from here: XDG_DATA_HOME points at
    ''' folder/share, and the pages appear in the sibling folder with "Low" appended.
    ''' </summary>
    Private ReadOnly userDir As String = folder & "/shareLow"
    ''' <summary>
    ''' PATH and XDG_DATA_HOME are process-wide, so their old values are kept for Dispose to put
    ''' back before the next test builds its own.
    ''' </summary>
    Private ReadOnly oldPath As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly oldDataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
    ''' <summary>
    ''' Handed to the module through the band site, navigated by Open, and its Document is what
    ''' RunCommand gives the command.
    ''' </summary>
    Private ReadOnly browser As New SHDocVw.WebBrowserClass
    ''' <summary>
    ''' Texts of the message boxes that Answer closed, in the order shown; tests compare whole
    ''' arrays, so an extra box fails them as surely as a wrong text.
    ''' </summary>
    Private ReadOnly messages As New List(Of String)
    ''' <summary>
    ''' Filled only by the module's OnError handler.
    ''' </summary>
    Private ReadOnly errors As New List(Of Exception)
    ''' <summary>
    ''' Arms PreFilterMessage; only the cancel test sets it, and it does so before any page is
    ''' opened.
    ''' </summary>
    Private cancelWaitForm As Boolean
    ''' <summary>
    ''' Ticks on the UI thread every 20 ms, including while the command's modal message box runs its
    ''' own message loop, so Answer can close a box the command is blocked on.
    ''' </summary>
    Private WithEvents answerTimer As New Windows.Forms.Timer With {.Interval = 20, .Enabled = True}

    Public Sub New()
        ' CreateDirectory also creates the temp root above shareLow, which the script and the
        ' pages below need.
        Directory.CreateDirectory(userDir)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", folder & "/share")
        ' A shell script named iexplore that writes all its arguments to iexplore.args; the
        ' other-site test reads that file to learn what address the command opened.
        File.WriteAllText(folder & "/iexplore", "#!/bin/sh" & vbLf & "echo ""$*"" > """ & folder & "/iexplore.args""" & vbLf)
        ' Without the execute bit the script could not be started through PATH; WaitForExit makes
        ' sure chmod has finished before any test runs.
        Process.Start("chmod", "+x """ & folder & "/iexplore""").WaitForExit()
        ' Putting the temp folder first makes this iexplore win over any other on the search path.
        Environment.SetEnvironmentVariable("PATH", folder & ":" & oldPath)
        ' Registering here lets PreFilterMessage see each message that Application loops hand on,
        ' including those from the command's DoEvents calls.
        Application.AddMessageFilter(Me)
        Dim ieModule As New EasyTHIX.IEModule()
        ' Errors are kept instead of shown: this Mono's Process.Start cannot open the finished gallery.
        AddHandler ieModule.OnError, Sub(e As ADXIEErrorEventArgs)
                                         ' The cancel and no-links tests assert this list stays
                                         ' empty, so any reported failure in those runs shows up
                                         ' here.
                                         errors.Add(e.Exception)
                                         ' Marking the error handled keeps it from being shown,
                                         ' which would otherwise leave a dialog open during the
                                         ' test.
                                         e.Handled = True
                                     End Sub
        ' The module gets its browser only through SetSite, so this must run before any test calls
        ' RunCommand.
        DirectCast(ieModule, IObjectWithSite).SetSite(New IEHost.BandSite(browser))
    End Sub

    ''' <summary>Opens folder/site/page.html with a relative link and count JPG links.</summary>
    Private Sub Open(ByVal site As String, ByVal count As Integer)
        ' The relative home link comes first so the command must skip links that are not JPGs;
        ' count 3 adds pic1.jpg, pic2.jpg and pic3.jpg, each under its own numbered folder.
        Dim html As New Text.StringBuilder("<html><body><a href=""index.html"">home</a>")
        For i As Integer = 1 To count
            html.AppendFormat("<a href=""http://members.easynews.com/news/{0}/pic{0}.jpg"">{0}</a>", i)
        Next
        ' The site name becomes a folder, so it appears only in the path of the page's file
        ' address.
        Directory.CreateDirectory(Path.Combine(folder, site))
        File.WriteAllText(Path.Combine(folder, site, "page.html"), html.Append("</body></html>").ToString())
        ' AbsoluteUri turns the local path into a file URI that the browser can navigate to.
        browser.Navigate(New Uri(Path.Combine(folder, site, "page.html")).AbsoluteUri)
    End Sub

    Private Sub RunCommand()
        Dim commands As New EasyTHIX.IEModule.IECustomCommands()
        ' Command 0 runs synchronously with the page's window, as the dispatcher passes it, so
        ' files and message texts are in place when this returns; the iexplore script is the one
        ' exception.
        commands.ExecuteCommand(DirectCast(browser.Document, HTMLDocumentClass).parentWindow, 0)
    End Sub

    Private Function Page(ByVal name As String) As String
        ' If the command did not write the page, ReadAllText throws and the test fails at this
        ' point.
        Return File.ReadAllText(userDir & "/" & name)
    End Function

    Private Shared Function Count(ByVal text As String, ByVal part As String) As Integer
        ' Counts non-overlapping occurrences from the length that removing them takes away: 50
        ' copies of "<img src=" (9 characters) remove 450 characters, and 450 \ 9 = 50.
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

    <Fact>
    Public Sub CommandWritesGalleryAndSlideshowOfThePagesJpgLinks()
        ' 120 links fit on one gallery page, which in the trial shows only the first 50 thumbnails
        ' while its heading still counts all 120.
        Open("easynews.com", 120)
        RunCommand()
        Dim gallery As String = Page("etg1.html")
        Assert.Contains("EasyTHIX - Page 1 of 1 - 120 thumbnails total", gallery)
        Assert.Contains("TRIAL VERSION - ONLY 50 THUMBS WILL BE DISPLAYED PER PAGE", gallery)
        Assert.Equal(50, Count(gallery, "<img src="))
        ' The thumbnail source is built from the link's number folder as th-N, and the image is
        ' wrapped in a link to the full picture that opens in a new window.
        Assert.Contains("<a href=""http://members.easynews.com/news/50/pic50.jpg"" target=""_blank""><img src=""http://members.easynews.com/news/th-50""></a>", gallery)
        Assert.DoesNotContain("pic51.jpg", gallery)
        Assert.DoesNotContain("NEXT PAGE", gallery)
        ' The slideshow link joins userDir and the file name with a backslash.
        Assert.Contains("<a href=""" & userDir & "\etgs1.html"" target=""_blank"">Slideshow for this page</a>", gallery)
        Dim slideshow As String = Page("etgs1.html")
        ' The slideshow script lists every address of the page as an escaped JavaScript string, up
        ' to img120, and its bound check uses that same total.
        Assert.Contains("img120.src = ""http\u003a\u002f\u002fmembers\u002eeasynews\u002ecom\u002fnews\u002f120\u002fpic120\u002ejpg""", slideshow)
        Assert.Contains("if (num>120)", slideshow)
        Assert.DoesNotContain("img121", slideshow)
    End Sub

    <Fact>
    Public Sub SixHundredLinksGiveTwoPagesAndOneSlideshow()
        ' 600 links give two pages of up to 500 links each, links 1–500 and 501–600; each page
        ' shows its first 50 thumbnails, so page 2 starts at pic501 and no third page is written.
        Open("easynews.com", 600)
        RunCommand()
        Dim first As String = Page("etg1.html"), second As String = Page("etg2.html")
        Assert.Contains("EasyTHIX - Page 1 of 2 - 600 thumbnails total", first)
        Assert.Contains("<a href=""" & userDir & "\etg2.html"">NEXT PAGE</a>", first)
        Assert.Contains("<a href=""" & userDir & "\etg1.html"">PREVIOUS PAGE</a>", second)
        Assert.Equal(50, Count(second, "<img src="))
        Assert.Contains("pic501.jpg", second)
        ' Each slideshow's bound is the number of links on its own page, 500 for page 1.
        Assert.Contains("if (num>500)", Page("etgs1.html"))
        Assert.Contains("ONLY THE SLIDESHOW ON PAGE 1 (ONE) WILL WORK IN THIS TRIAL", Page("etgs2.html"))
        Assert.False(File.Exists(userDir & "/etg3.html"))
    End Sub

    <Fact>
    Public Sub OnAnotherSiteItSaysSoAndOpensTheBuySiteInIE()
        Open("othersite.example", 3)
        RunCommand()
        ' A page outside the expected site yields exactly one box and no gallery.
        Assert.Equal({"EasyTHIX only works on EasyNews.com."}, messages.ToArray())
        Dim args As String = folder & "/iexplore.args"
        Dim deadline As Date = Date.Now.AddSeconds(20)
        ' The script runs alongside the test and its output file can exist before echo has written
        ' to it, so the loop waits up to 20 s for non-empty content.
        While Not (File.Exists(args) AndAlso New FileInfo(args).Length > 0) AndAlso Date.Now < deadline
            Thread.Sleep(50)
        End While
        ' Trim drops the newline that echo appends.
        Assert.Equal("www.thumbgallery.example", File.ReadAllText(args).Trim())
        Assert.False(File.Exists(userDir & "/etg1.html"))
    End Sub

    <Fact>
    Public Sub WhileAPageIsLoadingItAsksToWait()
        Open("easynews.com", 3)
        ' A second navigation, to a file that does not exist, is what this test counts as a page
        ' that has not finished loading.
        browser.Navigate(New Uri(folder & "/easynews.com/missing.html").AbsoluteUri)
        RunCommand()
        Assert.Equal({"Please wait until the webpage has completely loaded or reload the page."}, messages.ToArray())
        Assert.False(File.Exists(userDir & "/etg1.html"))
    End Sub

    <Fact>
    Public Sub AfterTheBrowserShowedAJpgItDoesNothing()
        Open("easynews.com", 3)
        ' An empty .jpg file makes the browser's current document the picture itself rather than
        ' an HTML page with links.
        File.WriteAllText(folder & "/easynews.com/pic.jpg", "")
        browser.Navigate(New Uri(folder & "/easynews.com/pic.jpg").AbsoluteUri)
        RunCommand()
        Assert.Empty(messages)
        Assert.False(File.Exists(userDir & "/etg1.html"))
    End Sub

    <Fact>
    Public Sub CancelOnTheWaitFormStopsBeforeAnyFileIsWritten()
        ' Armed before Open so that the wait form is cancelled at the first message handed on
        ' after it is shown.
        cancelWaitForm = True
        Open("easynews.com", 600)
        RunCommand()
        ' Cancelling must end the command quietly rather than through OnError.
        Assert.Empty(errors)
        Assert.False(File.Exists(userDir & "/etg1.html"))
    End Sub

    <Fact>
    Public Sub WithoutJpgLinksNoGalleryIsOpenedAndTheWaitFormCloses()
        ' With no JPG links the command must still close its wait form, which the last assertion
        ' checks through OpenForms.
        Open("easynews.com", 0)
        RunCommand()
        Assert.Empty(errors)
        Assert.False(File.Exists(userDir & "/etg1.html"))
        Assert.Empty(Application.OpenForms.OfType(Of EasyTHIX.WaitForm)())
    End Sub

    ''' <summary>Answers message boxes and keeps their texts.</summary>
    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        ' ToList copies OpenForms because closing a form removes it from that collection during
        ' the loop; the form is found by its runtime type name and read through its non-public
        ' msgbox_text field.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If form.GetType().Name = "MessageBoxForm" AndAlso form.Visible Then
                messages.Add(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form))
                ' Closing the box ends its modal loop, so the command's call returns and the
                ' command goes on.
                form.Close()
            End If
        Next
    End Sub

    ''' <summary>When asked, presses Cancel on the wait form at the first message that the command's
    ''' Application.DoEvents hands on after the form is shown (Mono queues one as the form is placed).</summary>
    Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        ' Returning False below passes every message on unchanged; the filter uses a message's
        ' arrival only as the moment to click Cancel.
        If cancelWaitForm Then
            For Each waitForm As EasyTHIX.WaitForm In Application.OpenForms.OfType(Of EasyTHIX.WaitForm)().ToList()
                ' Hidden wait forms are skipped, so the click happens only once the form is
                ' actually on screen.
                If waitForm.Visible Then DirectCast(waitForm.Controls("CancelAll"), Button).PerformClick()
            Next
        End If
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer and the filter are removed first so that neither acts on the forms being
        ' closed next.
        answerTimer.Dispose()
        Application.RemoveMessageFilter(Me)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
        Environment.SetEnvironmentVariable("PATH", oldPath)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", oldDataHome)
        ' Deleting recursively removes the script, its output, the pages and the gallery files in
        ' one step.
        Directory.Delete(folder, True)
    End Sub

End Class
