' Implements an Internet Explorer toolbar that starts and stops a remote session through the
' `webservices` object in `data` and the `security` module, applying the proxy host and port the
' service returns on login and restoring saved settings on logout. It keeps favorites in an XML
' file next to the assembly and rebuilds them into up to five panel buttons and a drop-down menu
' after every change. It also fills a highlights menu from the service. Dialogs are built in code
' at runtime, and their handlers find controls by name on `Form.ActiveForm`. Login and logout
' start on worker threads and marshal back to the UI thread with `Invoke`.
Imports ObroVik.IE
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Threading
Imports mshtml
Imports System.Windows.Forms
Imports Interop.SHDocVw
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Management

<System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.GuidAttribute("7501482C-D853-4EF9-8CF1-E94922607179")> _
Partial Public Class ToolBar
    Inherits ObroVik.IE.ADXIEToolbar

    ''' <summary>
    ''' Service wrapper shared by every handler: `isAlive` gates most actions, and `login`,
    ''' `logout`, `logged`, `refresh`, highlights and error details all come through this one
    ''' instance, so its logged state persists between calls.
    ''' </summary>
    Private data As New webservices()
    ''' <summary>
    ''' Folder of the running assembly; every reader and writer of the favorites file builds the
    ''' same path as `toolbarPath + "\" + BookmarksXmlFileName`, so they all work on one file.
    ''' </summary>
    Private toolbarPath As String = My.Application.Info.DirectoryPath
    ''' <summary>
    ''' Stays True until the user picks Trial in the start dialog; while it is True and no serial is
    ''' stored, Start opens the start dialog instead of logging in.
    ''' </summary>
    Private startFirstTime As Boolean = True

    ''' <summary>
    ''' Number of the next free panel slot; `addBookmarkPanel` turns it into the button name "Book"
    ''' + n and then increments it, and `clearBookmarksPanel` resets it to 1.
    ''' </summary>
    Private iBookmarks As Integer = 1
    Private cBookmarks As Integer = 0
    Private wBookmarks As Integer = 80
    ''' <summary>
    ''' Maps panel button names "Book1", "Book2", … to their URLs; the five `bookmarksButtonN_Click`
    ''' handlers look up `sender.Name` here.
    ''' </summary>
    Private tBookmarks As New Collection
    ''' <summary>
    ''' Maps menu item names "BookmarksMenuItemList_&lt;key&gt;" to URLs; the VB `Collection`
    ''' rejects a duplicate key, so two books with the same key in the file would make
    ''' `refreshBookmarks` throw.
    ''' </summary>
    Private lBookmarks As New Collection

    ''' <summary>
    ''' Highlight groups keyed by "high_&lt;id&gt;"; each group is itself a `Collection` holding
    ''' "id", "title" and an "items" collection of title/url pairs.
    ''' </summary>
    Private uHighlights As New Collection
    ''' <summary>
    ''' Maps highlight menu item names "highlights_&lt;n&gt;" to URLs, with n counted across all
    ''' groups so that every name is unique.
    ''' </summary>
    Private wHighlights As New Collection

    Public Sub New()
        MyBase.New()

        'This call is required by the Designer.
        InitializeComponent()

        'Add your initialization code after this line.  
    End Sub

    Public Sub New(ByVal mode As Integer)

        'This call is used by the Add-in Express Wizard to create a new toolbar.
        MyBase.New(mode)


        ' This version of the New method should only be called by the Add-in Express Wizard .
        ' Please follow the instructions in the step by step tutorial ReadMeFirst.html,
        ' do not modify this method.

        'This call is required by the Designer.
        InitializeComponent()

        'Add your initialization code after this line.
    End Sub

    'Required by the ObroVik.IE.ADXIEToolbar
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        ' Creates the container lazily on the first call, so the base class gets the same
        ' container on each later call.
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If

        Return components
    End Function

    ''' <summary>
    ''' Returns the browser object held by the base class, typed as `WebBrowser`; navigation and the
    ''' add-favorite dialog read and drive the current window through it.
    ''' </summary>
    Public Shadows ReadOnly Property IEApp() As Interop.SHDocVw.WebBrowser
        Get
            Return IEObj
        End Get
    End Property

    Public Shadows ReadOnly Property HTMLDocument() As mshtml.HTMLDocument
        Get
            Return HTMLDocumentObj
        End Get
    End Property

    ''' <summary>
    ''' Single navigation point: every favorite, highlight, logo and buy-now handler sends its URL
    ''' here to load it in the current browser window.
    ''' </summary>
    Private Sub loadUrl(ByVal url As String)
        IEApp.Navigate(url)
    End Sub

    ''' <summary>
    ''' Reads the "serialKey" text box from whatever form is active, so it depends on the license
    ''' dialog being the active form when Save is clicked; that name is assigned in `updateSerial`.
    ''' </summary>
    Private Sub serialOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        security.setSerial(Form.ActiveForm.Controls.Item("serialKey").Text)
        Form.ActiveForm.Close()
    End Sub

    Private Sub serialCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Form.ActiveForm.Close()
    End Sub

    Public Function isEmail(ByVal inputEmail As String) As Boolean
        Dim strRegex As String = "^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"
        Dim re As New Regex(strRegex)
        If re.IsMatch(inputEmail) Then
            Return (True)
        Else
            Return (False)
        End If
    End Function

    Private Sub sendFriendOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim w As New windows()
        ' `And` does not short-circuit in VB, so `isAlive` is called even when `isVista` is false;
        ' the form is shown only when both tests pass.
        If (w.isVista() And Not data.isAlive()) Then
            Dim protMode As New ProtectedMode
            protMode.Show()
        Else

            ' Field values are read by control name from the active form; these names are assigned
            ' in `sendFriend`.
            Dim fromname As String = Form.ActiveForm.Controls.Item("fromname").Text
            Dim toname As String = Form.ActiveForm.Controls.Item("toname").Text
            Dim tomail As String = Form.ActiveForm.Controls.Item("tomail").Text

            ' All three fields are checked on every click, and each empty one shows its own
            ' message, so focus ends up on the last empty field; `ok` blocks sending if any field
            ' was missing.
            Dim ok As Boolean = True
            If fromname = "" Then
                MsgBox("Your name is required.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                Form.ActiveForm.Controls.Item("fromname").Focus()
                ok = False
            End If

            If toname = "" Then
                MsgBox("Your friend's name is required", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                Form.ActiveForm.Controls.Item("toname").Focus()
                ok = False
            End If


            If tomail = "" Then
                MsgBox("Your friend's e-mail is required.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                Form.ActiveForm.Controls.Item("tomail").Focus()
                ok = False
            End If

            If ok Then

                ' The address format is checked only after all fields are present; a bad format
                ' leaves the dialog open with focus on the address box.
                If isEmail(tomail) Then
                    ' On success the dialog closes; on failure it stays open so the user can try
                    ' again.
                    If data.tellToFriend(fromname, toname, tomail) Then
                        MsgBox("Mail was sent to your friend.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                        Form.ActiveForm.Close()
                    Else
                        MsgBox("Cannot send e-mail.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                    End If
                Else
                    MsgBox("Wrong e-mail format.")
                    Form.ActiveForm.Controls.Item("tomail").Focus()
                End If
            End If
        End If
    End Sub

    Private Sub sendFriendCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Form.ActiveForm.Close()
    End Sub

    ''' <summary>
    ''' Runs on a double-click in the favorites list; `SubItems(1)` is the hidden ID column, because
    ''' `refreshBookmarksList` adds the key as the first subitem after the empty item text.
    ''' </summary>
    Private Sub editBookmarks_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        editBook(sender.SelectedItems.Item(0).SubItems.Item(1).Text)
    End Sub

    ''' <summary>
    ''' All five panel buttons share this body: `sender.Name` is "Book1" … "Book5", the same key
    ''' under which `addBookmarkPanel` stored the URL. The late-bound `sender.Name` compiles only
    ''' with Option Strict Off.
    ''' </summary>
    Private Sub bookmarksButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Book1.Click
        loadUrl(tBookmarks.Item(sender.Name))
    End Sub
    Private Sub bookmarksButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Book2.Click
        loadUrl(tBookmarks.Item(sender.Name))
    End Sub
    Private Sub bookmarksButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Book3.Click
        loadUrl(tBookmarks.Item(sender.Name))
    End Sub
    Private Sub bookmarksButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Book4.Click
        loadUrl(tBookmarks.Item(sender.Name))
    End Sub
    Private Sub bookmarksButton5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Book5.Click
        loadUrl(tBookmarks.Item(sender.Name))
    End Sub

    ''' <summary>
    ''' The menu item was given this name in `refreshBookmarks`, and the URL was stored under the
    ''' same name in `lBookmarks`.
    ''' </summary>
    Private Sub bookmarksMenuList_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        loadUrl(lBookmarks.Item(sender.Name))
    End Sub

    ''' <summary>
    ''' Saves the edit dialog: it writes the main flag, title and URL back into the matching
    ''' `&lt;book&gt;` element, saves the file, and rebuilds the list window, panel and menu before
    ''' closing.
    ''' </summary>
    Private Sub editBookOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim editB As New XmlDocument
        Dim mainBookBox As New CheckBox
        Dim mainBook As String = "0"
        Dim serialKey As String = ""

        Dim openFormOK As Boolean = False
        Dim modifyBookmark As Boolean = False

        ' If `editBookDialog` was never assigned, reading `.Created` throws, and the Catch treats
        ' that as "no dialog"; the same pattern guards every dialog in this class.
        Try
            If (editBookDialog.Created) Then
                openFormOK = True
            Else
                openFormOK = False
            End If
        Catch ex As Exception
            openFormOK = False
        End Try


        If openFormOK Then
            ' The controls named "main", "key", "title" and "url" were created in `editBook`; the
            ' hidden "key" box carries the favorite's key from the dialog builder to this handler.
            mainBookBox = Form.ActiveForm.Controls.Item("main")
            serialKey = Form.ActiveForm.Controls.Item("key").Text
            editB.Load(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)

            If mainBookBox.Checked Then
                mainBook = "1"
            End If

            ' Child indices 0–3 are key, main, title and url, the order the seed file and
            ' `addBookOk_Click` write. `XmlDocument.Load` drops insignificant whitespace by
            ' default, so the indentation does not shift these indices.
            Dim editBookmarks As XmlNodeList = editB.SelectNodes("/bookmarks/book[key = '" + serialKey + "']")

            If mainBook <> editBookmarks.Item(0).ChildNodes.Item(1).InnerText Then
                modifyBookmark = True
            End If

            editBookmarks.Item(0).ChildNodes.Item(1).InnerText = mainBook
            editBookmarks.Item(0).ChildNodes.Item(2).InnerText = Form.ActiveForm.Controls.Item("title").Text
            editBookmarks.Item(0).ChildNodes.Item(3).InnerText = Form.ActiveForm.Controls.Item("url").Text
            ' The whole document is written back, so edits made to the file by anything else since
            ' it was loaded are overwritten.
            editB.Save(Me.toolbarPath + "\" + My.Settings.BookmarksXmlFileName)

            ' The favorites list window may not exist or may be closed; any error from refreshing
            ' it is swallowed so the panel and menu still update.
            Try

                Me.refreshBookmarksList(bookmarksList.Controls.Item("bookmarksListItems"))

            Catch ex As Exception

            End Try

            ' The panel and menu are rebuilt from the file just saved, so a changed main flag
            ' moves the favorite onto or off the panel.
            Me.refreshBookmarks()
            Form.ActiveForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the favorites menu and panel from the file: it clears everything first, adds the
    ''' fixed Add and Edit items, then adds one menu entry per book. Books whose main flag is "1"
    ''' also take panel slots in file order until the slots run out.
    ''' </summary>
    Private Sub refreshBookmarks()
        Dim xmlDocument As New XmlDocument
        xmlDocument.Load(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)
        Dim xmlNodes As XmlNodeList = xmlDocument.SelectNodes("/bookmarks/book")
        Dim node As Object
        Dim newBookmark As ToolStripMenuItem

        BookmarksMenuItem.DropDownItems.Clear()
        Me.clearBookmarksPanel()
        Me.tBookmarks.Clear()
        Me.lBookmarks.Clear()

        ' The separator is added only when at least one book follows it, so an empty file shows
        ' just Add and Edit.
        If (xmlNodes.Count > 0) Then
            BookmarksMenuItem.DropDownItems.AddRange(New ToolStripItem() {AddBookmarksMenuItem, EditBookmarksMenuItem, BookmarksSeparator})

        Else
            BookmarksMenuItem.DropDownItems.AddRange(New ToolStripItem() {AddBookmarksMenuItem, EditBookmarksMenuItem})
        End If

        For Each node In xmlNodes
            ' Only main books go to the panel; `addBookmarkPanel` ignores calls once
            ' `BookmarksPanelMaxSize` slots are used, so extra main books appear only in the menu.
            If node.ChildNodes.Item(1).InnerText = "1" Then
                Me.addBookmarkPanel(node.ChildNodes.Item(0).InnerText, node.ChildNodes.Item(2).InnerText, node.ChildNodes.Item(3).InnerText)
            End If

            ' The click handler is attached here, and the name set below is the key that handler
            ' uses to find the URL.
            newBookmark = BookmarksMenuItem.DropDownItems.Add(node.ChildNodes.Item(2).InnerText, Nothing, AddressOf bookmarksMenuList_Click)
            With newBookmark
                .Name = "BookmarksMenuItemList_" + node.ChildNodes.Item(0).InnerText
                ' The size is passed as the string "13", which late binding converts to a 13-pixel
                ' size.
                .Font = New Drawing.Font("Arial", "13", Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Pixel, 1)
                .TextAlign = Drawing.ContentAlignment.MiddleCenter
                .Alignment = ToolStripItemAlignment.Left
            End With
            ' The URL is stored under the same name given to the menu item, which keeps the item
            ' and `lBookmarks` in step.
            Me.lBookmarks.Add(node.ChildNodes.Item(3).InnerText, "BookmarksMenuItemList_" + node.ChildNodes.Item(0).InnerText)
        Next
    End Sub

    ''' <summary>
    ''' Fills the favorites list view from the file; `Clear` on a `ListView` removes columns as well
    ''' as items, so the columns are added again on every refresh.
    ''' </summary>
    Private Sub refreshBookmarksList(ByRef list As ListView)
        Dim xmlDocument As New XmlDocument
        xmlDocument.Load(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)
        Dim xmlNodes As XmlNodeList = xmlDocument.SelectNodes("/bookmarks/book")
        Dim node As Object
        Dim item As ListViewItem
        Dim main As String

        list.Clear()

        With list

            ' The first two columns have width 0 and stay hidden: one holds the empty item text
            ' and the other holds the key that the double-click handler reads.
            .Columns.Add("", 0, HorizontalAlignment.Center)
            .Columns.Add("ID", 0, HorizontalAlignment.Center)
            .Columns.Add("Main", 25, HorizontalAlignment.Center)
            .Columns.Add("Description", 140, HorizontalAlignment.Left)
            .Columns.Add("Web page", 225, HorizontalAlignment.Left)

        End With

        For Each node In xmlNodes

            ' The comparison with the number 1 converts the text to a number, so "1" shows an "x";
            ' text that cannot be read as a number would raise a conversion error.
            If node.ChildNodes.Item(1).InnerText = 1 Then
                main = "x"
            Else
                main = ""
            End If
            ' A new `ListViewItem` already has subitem 0 (its empty text), so the key added next
            ' lands at index 1.
            item = New ListViewItem

            With item.SubItems
                .Add(node.ChildNodes.Item(0).InnerText)

            End With
            item.SubItems.Add(main)
            item.SubItems.Add(node.ChildNodes.Item(2).InnerText)
            item.SubItems.Add(node.ChildNodes.Item(3).InnerText)

            list.Items.Add(item)
        Next

    End Sub

    ''' <summary>
    ''' Removes the favorite whose key is in the hidden "key" box after confirmation, then refreshes
    ''' the list window, panel and menu and closes the active form; the refresh and close also run
    ''' when the user cancels.
    ''' </summary>
    Private Sub editBookDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim xmlDocument As New XmlDocument
        Dim editBookmarks As XmlNodeList

        If MsgBox("Want to remove this favorite?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, My.Settings.UKMsgBoxTitle) = MsgBoxResult.Ok Then
            xmlDocument.Load(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)
            ' The key is taken from the edit dialog's hidden text box, which `editBook` filled.
            editBookmarks = xmlDocument.SelectNodes("/bookmarks/book[key='" + Form.ActiveForm.Controls.Item("key").Text + "']")

            ' Removal happens only when exactly one book matches; zero or several matches leave
            ' the file untouched and show a message.
            If editBookmarks.Count = 1 Then
                xmlDocument.DocumentElement.RemoveChild(editBookmarks.Item(0))
                xmlDocument.Save(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)

            Else
                MsgBox("Unable to remove this favorite!", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
            End If
        End If

        Try

            refreshBookmarksList(bookmarksList.Controls.Item("bookmarksListItems"))

        Catch ex As Exception

        End Try
        Me.refreshBookmarks()
        Form.ActiveForm.Close()

    End Sub


    Private Sub editBookCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Form.ActiveForm.Close()
    End Sub

    ''' <summary>
    ''' Menu item names were assigned in `addHighlights`, and `wHighlights` holds each item's URL
    ''' under the same name.
    ''' </summary>
    Private Sub highlightItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        loadUrl(wHighlights.Item(sender.Name))
    End Sub

    ''' <summary>
    ''' Shows the license-key dialog, or focuses it if it is already open; the Vista/`isAlive` gate
    ''' matches the other service actions. The Save button stores the typed key through
    ''' `serialOk_Click`.
    ''' </summary>
    Private Sub updateSerial()
        Dim win As New windows
        If (win.isVista() And Not data.isAlive()) Then
            Dim protMode As New ProtectedMode
            protMode.Show()
        Else
            Dim openFormOK As Boolean = False
            Dim label As New Label
            Dim inputSerial As New TextBox
            Dim okBtn As New Button
            Dim cancelBtn As New Button
            Dim serial As String = security.getSerial()

            Try
                If (serialDialog.Created) Then
                    openFormOK = True
                Else
                    openFormOK = False
                End If
            Catch ex As Exception
                openFormOK = False
            End Try


            If openFormOK Then
                serialDialog.Focus()
            Else
                ' A new form is created each time the old one is gone; controls use absolute pixel
                ' positions within the 240×147 window.
                serialDialog = New Form
                With serialDialog
                    .MaximizeBox = False
                    .FormBorderStyle = FormBorderStyle.FixedDialog
                    .StartPosition = FormStartPosition.CenterScreen
                    .Width = 240
                    .Height = 147
                    .Text = "ZalviTor - Activate license"
                    .Name = "serialForm"
                    .ShowIcon = False
                End With


                With label
                    .Name = "label"
                    .Text = "License Key"
                    .Top = 20
                    .Left = 10
                End With

                With inputSerial
                    ' This name must match the lookup in `serialOk_Click`.
                    .Name = "serialKey"
                    .Text = ""
                    .Width = 210
                    .Top = 47
                    .Left = 10
                End With

                With okBtn
                    .Name = "save"
                    .Text = "Save"
                    .Width = 70
                    .Height = 20
                    .Top = 77
                    .Left = 70
                End With
                ' Handlers are attached to the new buttons each time a dialog is built, because
                ' the controls are new objects every time.
                AddHandler okBtn.Click, New System.EventHandler(AddressOf serialOk_Click)
                With cancelBtn
                    .Name = "cancel"
                    .Text = "Cancel"
                    .Width = 70
                    .Height = 20
                    .Top = 77
                    .Left = 150
                End With
                AddHandler cancelBtn.Click, New System.EventHandler(AddressOf serialCancel_Click)
                With serialDialog
                    .Controls.Add(label)
                    .Controls.Add(inputSerial)
                    .Controls.Add(okBtn)
                    .Controls.Add(cancelBtn)
                End With
                serialDialog.Show()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows the "tell a friend" dialog, or focuses the open one; the text box names "fromname",
    ''' "toname" and "tomail" are what `sendFriendOk_Click` reads.
    ''' </summary>
    Private Sub sendFriend()
        Dim w As New windows
        If (w.isVista() And Not data.isAlive()) Then
            Dim protmode As New ProtectedMode
            protmode.Show()
        Else
            Dim openFormOK As Boolean = False

            'main
            Dim label As New Label
            Dim inputText As New TextBox

            'friend
            Dim labelFriend As New Label
            Dim inputFriend As New TextBox

            'mail
            Dim labelMail As New Label
            Dim inputMail As New TextBox

            'buttons
            Dim okBtn As New Button
            Dim cancelBtn As New Button

            Try
                If (sendFriendDialog.Created) Then
                    openFormOK = True
                Else
                    openFormOK = False
                End If
            Catch ex As Exception
                openFormOK = False
            End Try


            If openFormOK Then
                sendFriendDialog.Focus()
            Else
                ' Labels sit at x=0 and right-align their text against the inputs at x=110, in
                ' rows 30 pixels apart.
                sendFriendDialog = New Form
                With sendFriendDialog
                    .MaximizeBox = False
                    .StartPosition = FormStartPosition.CenterScreen
                    .FormBorderStyle = FormBorderStyle.FixedDialog
                    .Size = New Size(312, 183)
                    .Text = "ZalviTor - Tell a friend"
                    .Name = "sendFriendDialog"
                    .ShowIcon = False
                End With

                With label
                    .Name = "lblfromname"
                    .Text = "Your Name"
                    .Location = New Point(0, 20)
                    .Size = New Size(100, 13)
                    .TextAlign = ContentAlignment.MiddleRight
                End With

                With inputText
                    .Name = "fromname"
                    .Text = ""
                    .Location = New Point(110, 17)
                    .Size = New Size(180, 20)
                End With

                With labelFriend
                    .Name = "lbltoname"
                    .Text = "Friend's Name"
                    .Location = New Point(0, 50)
                    .Size = New Size(103, 13)
                    .TextAlign = ContentAlignment.MiddleRight
                End With

                With inputFriend
                    .Name = "toname"
                    .Text = ""
                    .Location = New Point(110, 47)
                    .Size = New Size(180, 20)
                End With

                With labelMail
                    .Name = "lbltomail"
                    .Text = "Your friend's e-mail"
                    .Location = New Point(0, 79)
                    .Size = New Size(103, 13)
                    .TextAlign = ContentAlignment.MiddleRight
                End With

                With inputMail
                    .Name = "tomail"
                    .Text = ""
                    .Location = New Point(110, 77)
                    .Size = New Size(180, 20)
                End With

                With okBtn
                    .Name = "send"
                    .Text = "Send"
                    .Location = New Point(97, 110)
                    .Size = New Size(70, 20)
                End With
                AddHandler okBtn.Click, New System.EventHandler(AddressOf sendFriendOk_Click)

                With cancelBtn
                    .Name = "cancel"
                    .Text = "Cancel"
                    .Location = New Point(177, 110)
                    .Size = New Size(70, 20)
                End With
                AddHandler cancelBtn.Click, New System.EventHandler(AddressOf sendFriendCancel_Click)

                With sendFriendDialog
                    .Controls.Add(label)
                    .Controls.Add(inputText)
                    .Controls.Add(labelFriend)
                    .Controls.Add(inputFriend)
                    .Controls.Add(labelMail)
                    .Controls.Add(inputMail)
                    .Controls.Add(okBtn)
                    .Controls.Add(cancelBtn)
                End With


                sendFriendDialog.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the edit dialog for the favorite with the given key, filled from the file; it requires
    ''' exactly one match. The "main" box is disabled when the other main favorites already fill the
    ''' panel, and the hidden "key" box passes the key on to the Change and Remove handlers.
    ''' </summary>
    Private Sub editBook(ByVal key As String)
        Dim openFormOK As Boolean = False

        'main
        Dim labelTitle As New Label
        Dim isMain As New Label
        Dim inputMain As New CheckBox
        Dim labelURL As New Label
        Dim inputTitle As New TextBox
        Dim inputURL As New TextBox
        Dim okBtn As New Button
        Dim deleteBtn As New Button
        Dim cancelBtn As New Button
        Dim keyInput As New TextBox

        Dim editB As New XmlDocument
        Dim editBookmarks As XmlNodeList

        Dim mainBook As Boolean = False

        Try
            If (editBookDialog.Created) Then
                openFormOK = True
            Else
                openFormOK = False
            End If
        Catch ex As Exception
            openFormOK = False
        End Try


        If openFormOK Then
            editBookDialog.Focus()
        Else

            ' The form is created before the lookup; if the key is not found it is never shown,
            ' `Created` stays False, and the next call builds a fresh one.
            editBookDialog = New Form

            editB.Load(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)
            editBookmarks = editB.SelectNodes("/bookmarks/book[key='" + key + "']")

            ' Zero or duplicate matches both count as not found.
            If editBookmarks.Count <> 1 Then
                MsgBox("Favorite not found.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
            Else
                With editBookDialog
                    .MaximizeBox = False
                    .StartPosition = FormStartPosition.CenterScreen
                    .FormBorderStyle = FormBorderStyle.FixedDialog
                    .Size = New Size(272, 185)
                    .Text = "ZalviTor - Change favorite"
                    .Name = "changeBookmarkDialog"
                    .ShowIcon = False
                End With

                ' Kept hidden: it only carries the key to `editBookOk_Click` and
                ' `editBookDelete_Click`, which read it by name.
                With keyInput
                    .Name = "key"
                    .Text = key
                    .Visible = False
                End With

                With labelTitle
                    .Name = "lblTitle"
                    .Text = "Description"
                    .Location = New Point(23, 20)
                    .Size = New Size(63, 13)
                    .TextAlign = ContentAlignment.MiddleRight
                End With

                With inputTitle
                    .Name = "title"
                    ' Title and URL come from child indices 2 and 3 of the matched `<book>`.
                    .Text = editBookmarks.Item(0).ChildNodes.Item(2).InnerText
                    .Location = New Point(90, 17)
                    .Size = New Size(157, 20)
                End With

                With labelURL
                    .Name = "lblUrl"
                    .Text = "Wep page"
                    .Location = New Point(23, 50)
                    .Size = New Size(63, 13)
                    .TextAlign = ContentAlignment.MiddleRight
                End With

                With inputURL
                    .Name = "url"
                    .Text = editBookmarks.Item(0).ChildNodes.Item(3).InnerText
                    .Location = New Point(90, 47)
                    .Size = New Size(157, 20)
                End With

                With isMain
                    .Name = "lblMain"
                    .Text = "Main"
                    .Location = New Point(23, 80)
                    .Size = New Size(63, 13)
                    .TextAlign = ContentAlignment.MiddleRight
                End With

                ' Only the exact text "1" marks a favorite as main; any other value leaves the box
                ' unchecked.
                If editBookmarks.Item(0).ChildNodes.Item(1).InnerText = "1" Then
                    mainBook = True
                End If

                With inputMain
                    .Name = "main"

                    editB.Load(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)
                    ' Counts main favorites other than this one. With a maximum of 5 and five
                    ' others already main, the box is disabled; if this favorite is main and four
                    ' others are, the count is 4 and the box stays enabled so it can be turned
                    ' off.
                    editBookmarks = editB.SelectNodes("/bookmarks/book[main='1' and key!='" + key + "']")

                    If editBookmarks.Count = My.Settings.BookmarksPanelMaxSize Then
                        .Enabled = False
                    Else
                        .Enabled = True
                    End If

                    .Checked = mainBook

                    .Location = New Point(90, 77)
                End With

                With okBtn
                    .Name = "change"
                    .Text = "Change"
                    .Location = New Point(17, 109)
                    .Size = New Size(70, 20)
                End With
                ' Change, Remove and Cancel each get their handler here; all of them act on
                ' `Form.ActiveForm`, which is this dialog while it has focus.
                AddHandler okBtn.Click, New System.EventHandler(AddressOf editBookOk_Click)

                With deleteBtn
                    .Name = "delete"
                    .Text = "Remove"
                    .Location = New Point(97, 109)
                    .Size = New Size(70, 20)
                End With
                AddHandler deleteBtn.Click, New System.EventHandler(AddressOf editBookDelete_Click)

                With cancelBtn
                    .Name = "cancel"
                    .Text = "Cancel"
                    .Location = New Point(177, 109)
                    .Size = New Size(70, 20)
                End With
                AddHandler cancelBtn.Click, New System.EventHandler(AddressOf editBookCancel_Click)

                With editBookDialog
                    .Controls.Add(keyInput)
                    .Controls.Add(labelTitle)
                    .Controls.Add(inputTitle)
                    .Controls.Add(labelURL)
                    .Controls.Add(inputURL)
                    .Controls.Add(isMain)
                    .Controls.Add(inputMain)
                    .Controls.Add(okBtn)
                    .Controls.Add(deleteBtn)
                    .Controls.Add(cancelBtn)
                End With

                editBookDialog.Show()

            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the favorites list window, or focuses the open one; double-clicking a row calls
    ''' `editBook` with that row's key.
    ''' </summary>
    Private Sub editBookmarks()
        Dim openFormOK As Boolean = False
        Dim list As New ListView

        Try
            If (bookmarksList.Created) Then
                openFormOK = True
            Else
                openFormOK = False
            End If
        Catch ex As Exception
            openFormOK = False
        End Try


        If openFormOK Then
            bookmarksList.Focus()
        Else

            bookmarksList = New Form
            With bookmarksList
                .MaximizeBox = False
                .StartPosition = FormStartPosition.CenterScreen
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .Width = 400
                .Height = 300
                .Text = "ZalviTor - Favorites"
                .Name = "editBookmarks"
                .ShowIcon = False
            End With

            With list
                .Name = "bookmarksListItems"
                .Dock = DockStyle.Fill
                .Scrollable = True
                .BorderStyle = BorderStyle.FixedSingle
                .MultiSelect = False
                .FullRowSelect = True
                .AutoResizeColumns(ColumnHeaderAutoResizeStyle.None)
                .GridLines = True
                .View = View.Details
            End With
            AddHandler list.DoubleClick, New System.EventHandler(AddressOf editBookmarks_Click)
            ' The list is filled before it is added to the form; the Try blocks elsewhere reach
            ' this same list through the form's controls by the name "bookmarksListItems".
            refreshBookmarksList(list)

            bookmarksList.Controls.Add(list)
            bookmarksList.Show()

        End If
    End Sub

    ''' <summary>
    ''' Hides and blanks panel buttons Book1 to Book5 and resets the slot counter and URL map, so
    ''' the next `addBookmarkPanel` call starts again at Book1.
    ''' </summary>
    Private Sub clearBookmarksPanel()
        Dim name As String = ""
        Dim b As Button

        ' Always walks exactly five buttons, matching the five `Handles BookN.Click` handlers.
        For i As Integer = 1 To 5

            name = "Book" + i.ToString
            b = Panel.Controls.Item(name)
            With b
                .Visible = False
                .Text = ""
            End With
        Next

        Me.tBookmarks.Clear()
        Me.iBookmarks = 1
        Me.cBookmarks = 0


    End Sub

    ''' <summary>
    ''' Puts a favorite into the next free panel slot; `mostrar` is not used. For example, with a
    ''' maximum of 5 and six main favorites, the first five in file order get Book1 to Book5 and the
    ''' sixth is skipped.
    ''' </summary>
    Private Sub addBookmarkPanel(ByVal mostrar As Integer, ByVal nombre_bookmark As String, ByVal url As String)
        Dim b As New Button

        If (iBookmarks <= My.Settings.BookmarksPanelMaxSize) Then
            b = Panel.Controls.Item("Book" + iBookmarks.ToString)
            With b
                .Text = nombre_bookmark
                .Visible = True
            End With

            ' Adding under an existing "BookN" key would throw, so `tBookmarks` must be cleared
            ' before slots are refilled; `refreshBookmarks` does this through
            ' `clearBookmarksPanel`.
            Me.tBookmarks.Add(url, "Book" + iBookmarks.ToString)

            iBookmarks += 1
        End If
    End Sub

    ''' <summary>
    ''' Registers an empty highlight group under its id; adding an id that is already present
    ''' throws, which is why `removeHighlights` clears `uHighlights` before each fill.
    ''' </summary>
    Private Sub addHighlight(ByVal id As String, ByVal title As String)
        Dim item As New Collection

        item.Add(id, "id")
        item.Add(title, "title")
        item.Add(New Collection, "items")

        Me.uHighlights.Add(item, id)
    End Sub

    Private Sub addHighlightItem(ByVal id As String, ByVal title As String, ByVal url As String)
        Dim item As New Collection

        item.Add(title, "title")
        item.Add(url, "url")

        ' Late-bound lookup: it finds the group by id, then its "items" collection, and appends
        ' the title/url pair; an id with no group throws.
        uHighlights.Item(id).Item("items").add(item)
    End Sub

    ''' <summary>
    ''' Builds one submenu per highlight group with one clickable item per option. The counter `i`
    ''' runs across all groups, so names stay unique: a first group with two items gives
    ''' highlights_1 and highlights_2, and the next group starts at highlights_3.
    ''' </summary>
    Private Sub addHighlights()
        Dim i As Integer = 1
        Dim text As String = ""
        Dim item As Object
        Dim it As Object
        Dim itemGroup As ToolStripMenuItem
        Dim newItem As ToolStripMenuItem

        ' Cleared first because the same "highlights_<n>" keys are reused on every rebuild, and
        ' the `Collection` rejects duplicate keys.
        wHighlights.Clear()

        For Each item In uHighlights
            itemGroup = HighlightsMenuItem.DropDownItems.Add(item.item("title"))
            With itemGroup
                .Font = New Drawing.Font("Arial", "13", Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Pixel, 1)
                .TextAlign = Drawing.ContentAlignment.MiddleCenter
                .Alignment = ToolStripItemAlignment.Left
            End With

            For Each it In item.item("items")
                ' The URL is stored under the same name given to the menu item below, which
                ' `highlightItem_Click` uses to find it.
                Call wHighlights.Add(it.item("url"), "highlights_" + i.ToString)
                newItem = itemGroup.DropDownItems.Add(it.item("title"), Nothing, AddressOf highlightItem_Click)
                With newItem
                    .Name = "highlights_" + i.ToString
                    .Font = New Drawing.Font("Arial", "13", Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Pixel, 1)
                    .TextAlign = Drawing.ContentAlignment.MiddleCenter
                    .Alignment = ToolStripItemAlignment.Left
                End With
                i = i + 1
                newItem = Nothing
            Next

            itemGroup = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Resets the highlights menu to only the Refresh item and empties both highlight maps, so the
    ''' next fill starts numbering from scratch.
    ''' </summary>
    Private Sub removeHighlights()

        uHighlights.Clear()
        wHighlights.Clear()
        HighlightsMenuItem.DropDownItems.Clear()
        HighlightsMenuItem.DropDownItems.AddRange(New ToolStripItem() {RefreshHighlights})

    End Sub

    ''' <summary>
    ''' Moves the displayed clock forward one minute per tick, unless it shows the "--:--"
    ''' placeholder. The time part wraps, so "23:59" becomes "00:00". Text that `TimeValue` cannot
    ''' parse would raise an error.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UKHour.Tick
        If UKTime.Text <> "--:--" Then
            Dim time As Date
            time = TimeValue(UKTime.Text + ":00")
            time = DateAdd(DateInterval.Minute, 1, time)
            UKTime.Text = Format(time, "HH:mm")
        End If
    End Sub

    ''' <summary>
    ''' Switches the buttons to the running state only when the stored status is 1 and the proxy
    ''' settings check passes; a failed check shows a message, and any other status changes nothing.
    ''' </summary>
    Private Sub loginInterface()
        Dim s As Integer = security.getStatus()

        If s = 1 Then
            If security.proxySettingsStatus() Then
                With Me
                    .StartStop.Text = "Stop"
                    .statusOff.Visible = False
                    .statusOn.Visible = True
                End With

            Else
                MsgBox("Connection error.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets up the UI for an already valid session: running-state buttons first, then highlights,
    ''' then favorites.
    ''' </summary>
    Private Sub loggedInterface()

        'unlock interface
        loginInterface()

        showHighlights()

        refreshBookmarks()

    End Sub

    ''' <summary>
    ''' Returns the UI to the stopped state; the highlights are rebuilt, the stored status is set to
    ''' 0, and the button reads "Start" again.
    ''' </summary>
    Private Sub logoutInterface()

        statusOn.Visible = False
        showHighlights()
        security.setStatus(0)
        statusOff.Visible = True
        StartStop.Text = "Start"
    End Sub

    ''' <summary>
    ''' Started on a worker thread by `StartStop_Click` and `okButton_Click`; `InvokeRequired`
    ''' reruns the whole body on the UI thread through a synchronous `Invoke` and returns, so every
    ''' service and UI call below runs on the UI thread. `licenceExpire` also calls it directly on
    ''' the UI thread.
    ''' </summary>
    Private Sub loginMe()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf Me.loginMe))
            Return
        End If
        Dim proxy As New proxy

        ' A status of 1 means a session is already marked active; nothing is done except
        ' re-enabling the controls at the end.
        If (security.getStatus() <> 1) Then

            If (Not security.proxySettingsStatus()) Then
                MsgBox("Connection error.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
            Else
                If (data.login()) Then

                    ' With no stored serial, the licence returned by the service after login is
                    ' saved for this PC.
                    If security.getSerial() = "" Then
                        security.setSerial(data.getLicence())
                        MsgBox("License was activated for this PC.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                    End If

                    ' Order on success: save values, record the proxy as "host:port", connect with
                    ' it, mark the status 1, then update the buttons and favorites.
                    security.saveValues()
                    security.saveCurrentProxyConfiguration(data.getProxy() + ":" + data.getPort())
                    proxy.connect(1, data.getProxy() + ":" + data.getPort())

                    security.setStatus(1)

                    loginInterface()
                    refreshBookmarks()

                Else

                    ' Error 2 with a stored serial offers to move the license to this PC through
                    ' `changePcID`; error 2 without a serial is reported as invalid; error 3 goes
                    ' to `licenceExpire`; any other error shows the service's message and stops.
                    If data.getErrorID() = 2 Then

                        If security.getSerial() <> "" Then
                            If MsgBox("ZalviTor Toolbar have noticed that you are activating a new license or " + vbCrLf + "you already have an active license running on another PC." + vbCrLf + "Your ZalviTor Toolbar license is a single user license." + vbCrLf + "Would you like to activate your license on this PC?" + vbCrLf + "This will deactivate your license from any previous PC on which your license was active.", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, My.Settings.UKMsgBoxTitle) = MsgBoxResult.Ok Then
                                changePcID()
                            Else
                                logoutInterface()
                            End If
                        Else
                            MsgBox("Invalid license.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                            logoutInterface()
                        End If

                    Else

                        If data.getErrorID() = 3 Then
                            Me.licenceExpire()
                        Else
                            MsgBox(data.getErrorMsg(), MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                            logoutInterface()
                        End If
                    End If
                End If

            End If
        End If
        ' Runs on every path, undoing the disabling and loading indicator set up by
        ' `StartStop_Click`.
        StartStop.Enabled = True
        Highlights.Enabled = True
        loading.Visible = False
    End Sub

    ''' <summary>
    ''' Same thread-marshalling pattern as `loginMe`. It acts only when the status is 1 and the
    ''' proxy check passes; if the service logout returns False, the UI stays in the running state
    ''' and only the controls are re-enabled.
    ''' </summary>
    Private Sub logoutMe()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf Me.logoutMe))
            Return
        End If
        Dim proxy As New proxy

        Dim s As Integer = security.getStatus()

        If s = 1 Then
            If security.proxySettingsStatus() Then
                Dim r As Boolean = data.logout()
                If r Then
                    ' Restores the earlier proxy settings that `security` recorded before
                    ' connecting.
                    proxy.disconnect(security.getBackEnabled(), security.getBackProxy())

                    logoutInterface()
                    security.setStatus(0)

                End If
            Else
                MsgBox("Connection error.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
            End If


        End If

        StartStop.Enabled = True
        Highlights.Enabled = True
        loading.Visible = False
    End Sub

    ''' <summary>
    ''' Toggles the session: the button text decides between login and logout, each run on its own
    ''' thread, while the controls are disabled and the loading indicator is shown. With no serial
    ''' on a first start, the start dialog opens instead and no thread starts; `closeButton_Click`
    ''' re-enables Start when that dialog closes.
    ''' </summary>
    Private Sub StartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartStop.Click
        Dim w As New windows
        If (Not data.isAlive()) Then
            Dim protmode As New ProtectedMode
            protmode.Show()
        Else
            Dim t As Thread
            Dim t2 As Thread

            ' Both threads are created, but only one is started on any click.
            t = New Thread(AddressOf Me.loginMe)
            t2 = New Thread(AddressOf Me.logoutMe)
            StartStop.Enabled = False
            Highlights.Enabled = False
            loading.Visible = True

            statusOn.Visible = False
            statusOff.Visible = False

            If StartStop.Text = "Start" Then
                If security.getSerial() = "" And startFirstTime Then
                    startStopDialog()
                Else
                    t.Start()
                End If
            Else
                t2.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the first-run dialog offering Trial or a license key, or focuses it if it is already
    ''' open. OK stores any key and starts login through `okButton_Click`; closing the dialog in any
    ''' way re-enables Start through `closeButton_Click`.
    ''' </summary>
    Public Sub startStopDialog()

        Dim openFormOK As Boolean = False

        'main
        Dim label As New Label
        Dim labelTrial As New Label
        Dim labelLicence As New Label
        Dim checkTrial As New RadioButton
        Dim checkLicence As New RadioButton
        Dim inputLicence As New TextBox
        Dim cancelBtn As New Button
        Dim okBtn As New Button

        Dim message As String = ""

        message = "Welcome to ZalviTor Toolbar!" + vbCrLf + vbCrLf + "Please choose one of the following options:" + vbCrLf + vbCrLf + "Our Trial Version offers you a full version for a limited time." + vbCrLf + "If you have already subscribed to our service please enter your 32 digit license code we sent you in your subscription e-mail."


        Try
            If (startDialog.Created) Then
                openFormOK = True
            Else
                openFormOK = False
            End If
        Catch ex As Exception
            openFormOK = False
        End Try


        If openFormOK Then
            startDialog.Focus()
        Else
            startDialog = New Form

            With startDialog
                .MaximizeBox = False
                .MinimizeBox = False
                .StartPosition = FormStartPosition.CenterScreen
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .Width = 400
                .Height = 270
                .Text = "ZalviTor - Start"
                .Name = "startForm"
                .ShowIcon = False
            End With


            With label
                .Name = "labelDescription"
                .Text = message
                .Top = 15
                .Left = 10
                .Width = 370
                .Height = 100
            End With

            With checkTrial
                .Name = "checkTrialVersion"
                .Top = 115
                .Left = 10
                .Width = 16
                .Checked = True
            End With
            ' The click handlers uncheck the other option by looking it up by name, so only one
            ' choice stays checked after a click.
            AddHandler checkTrial.Click, New System.EventHandler(AddressOf checkTrial_Checked)

            With labelTrial
                .Name = "labelTrialVersion"
                .Text = "Trial"
                .Top = 120
                .Left = 25
            End With

            With checkLicence
                .Name = "checkLicenceVersion"
                .Top = 142
                .Left = 10
                .Width = 16
                .Checked = True
            End With
            AddHandler checkLicence.Click, New System.EventHandler(AddressOf checkLicence_Checked)

            With labelLicence
                .Name = "labelActiveLicenceVersion"
                .Text = "Activate license"
                .Top = 147
                .Left = 25
            End With

            With inputLicence
                .Name = "licenceText"
                .Text = ""
                .Width = 210
                .Top = 174
                .Left = 10
            End With

            With cancelBtn
                .Name = "cancelButton"
                .Text = "Cancel"
                .Width = 70
                .Height = 20
                .Top = 204
                .Left = 235
            End With
            AddHandler cancelBtn.Click, New System.EventHandler(AddressOf cancelButton_Click)


            With okBtn
                .Name = "okButton"
                .Text = "Ok"
                .Width = 70
                .Height = 20
                .Top = 204
                .Left = 310
            End With
            AddHandler okBtn.Click, New System.EventHandler(AddressOf okButton_Click)

            With startDialog
                .Controls.Add(label)
                .Controls.Add(checkTrial)
                .Controls.Add(labelTrial)
                .Controls.Add(checkLicence)
                .Controls.Add(labelLicence)
                .Controls.Add(inputLicence)
                .Controls.Add(okBtn)
                .Controls.Add(cancelBtn)
            End With
            startDialog.Show()
        End If
    End Sub

    ''' <summary>
    ''' Shown when login reports error 3; `InputBox` returns an empty string on Cancel, so
    ''' cancelling or entering only spaces stops the session, while a non-empty key is saved and
    ''' `loginMe` runs again.
    ''' </summary>
    Public Sub licenceExpire()
        Dim message As String = ""
        Dim newLicence As String = ""

        message = "Your License has now expired. " + vbCrLf + vbCrLf + "Please enter your Subscription License Key in the box provided and press OK. Your new License will then be active."

        newLicence = InputBox(message, My.Settings.UKMsgBoxTitle)
        newLicence = newLicence.Trim()

        If newLicence <> "" Then
            security.setSerial(newLicence)
            Me.loginMe()
        Else
            Me.logoutInterface()
        End If

    End Sub

    Private Sub okButtonLicenceExpire_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim serialkey As TextBox = Form.ActiveForm.Controls.Item("licenceText")

        If serialkey.Text = "" Then
            MsgBox("License empty.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
            serialkey.Focus()
        Else


            security.setSerial(serialkey.Text)
            Me.loginMe()
            Form.ActiveForm.Close()
        End If

    End Sub

    ''' <summary>
    ''' Clears the license option when Trial is clicked; the option is found by name on the active
    ''' start dialog.
    ''' </summary>
    Private Sub checkTrial_Checked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim licence As RadioButton = Form.ActiveForm.Controls.Item("checkLicenceVersion")

        If licence.Checked Then
            licence.Checked = False
        End If
    End Sub

    Private Sub checkLicence_Checked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim trial As RadioButton = Form.ActiveForm.Controls.Item("checkTrialVersion")

        If trial.Checked Then
            trial.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Runs whenever the start dialog closes, whether by OK, Cancel or the title bar; `Handles` on
    ''' the dialog field follows each new form assigned to it, so every instance restores Start and
    ''' the off icon that `StartStop_Click` hid.
    ''' </summary>
    Private Sub closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles startDialog.FormClosed

        StartStop.Enabled = True
        statusOff.Visible = True

    End Sub


    Private Sub cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Form.ActiveForm.Close()

    End Sub

    ''' <summary>
    ''' Stores the typed key when the license option is selected. Choosing Trial sets
    ''' `startFirstTime` to False so later Starts skip this dialog. A login thread is then started
    ''' and the dialog closed.
    ''' </summary>
    Private Sub okButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim t As Thread
        Dim trial As RadioButton
        Dim licence As RadioButton
        Dim serialkey As TextBox
        Dim ok As Boolean


        t = New Thread(AddressOf loginMe)
        trial = Form.ActiveForm.Controls.Item("checkTrialVersion")
        licence = Form.ActiveForm.Controls.Item("checkLicenceVersion")
        serialkey = Form.ActiveForm.Controls.Item("licenceText")

        ok = False

        If licence.Checked Then

            If serialkey.Text = "" Then
                MsgBox("License empty.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                serialkey.Focus()
            Else
                security.setSerial(serialkey.Text)
                ok = True
            End If

        End If

        ' Only a checked Trial option changes `startFirstTime`; with the license option, the
        ' dialog can appear again if the serial is later removed.
        If trial.Checked Then
            startFirstTime = False
        End If

        t.Start()
        Form.ActiveForm.Close()
    End Sub

    ''' <summary>
    ''' Moves the license to this PC: proxy check, then `changeID`, then `login`, with the same
    ''' save/connect/status sequence as `loginMe` on success. Every failure ends in
    ''' `logoutInterface`.
    ''' </summary>
    Public Sub changePcID()
        Dim proxy As New proxy
        If security.proxySettingsStatus() Then
            If data.changeID() Then
                If data.login() Then


                    security.saveValues()
                    security.saveCurrentProxyConfiguration(data.getProxy() + ":" + data.getPort())
                    proxy.connect(1, data.getProxy() + ":" + data.getPort())

                    security.setStatus(1)

                    loginInterface()

                Else
                    MsgBox(data.getErrorMsg(), MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                    logoutInterface()
                End If
            Else
                MsgBox("Invalid license.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                logoutInterface()
            End If
        Else
            MsgBox("Connection error.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
            logoutInterface()
        End If
    End Sub

    ''' <summary>
    ''' Prepares the toolbar before it is shown. It sets the clock from the service and the off
    ''' state, makes sure the favorites folder and file exist, then restores the UI from the saved
    ''' status. Every branch ends by rebuilding favorites, the first through `loggedInterface`.
    ''' </summary>
    Private Sub ToolBar_OnBeforeShow(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.OnBeforeShow
        Dim file As New filesystem

        Me.UKTime.Text = data.getUKTime

        Me.statusOff.Visible = True
        Me.statusOn.Visible = False

        'Bookmarks
        file.setPath(toolbarPath)
        file.setFile(My.Settings.BookmarksXmlFileName)

        If Not file.pathExist() Then
            file.createDir()
        End If

        ' The seed file lists five main favorites with keys 1 to 5 and children in
        ' key/main/title/url order, the order the rest of the class reads by index; the next added
        ' favorite gets key 6.
        If Not file.fileExist() Then
            file.createFile()
            file.write(("<?xml version=""1.0"" encoding=""utf-8"" ?>") + vbCrLf)
            file.write(("<bookmarks>") + vbCrLf)
            file.write(vbTab + "<book>" + vbCrLf)
            file.write(vbTab + vbTab + "<key>1</key>" + vbCrLf)
            file.write(vbTab + vbTab + "<main>1</main>" + vbCrLf)
            file.write(vbTab + vbTab + "<title>BBC</title>" + vbCrLf)
            file.write(vbTab + vbTab + "<url>http://www.bbc.co.uk/iplayer</url>" + vbCrLf)
            file.write(vbTab + "</book>" + vbCrLf)
            file.write(vbTab + "<book>" + vbCrLf)
            file.write(vbTab + vbTab + "<key>2</key>" + vbCrLf)
            file.write(vbTab + vbTab + "<main>1</main>" + vbCrLf)
            file.write(vbTab + vbTab + "<title>ITV</title>" + vbCrLf)
            file.write(vbTab + vbTab + "<url>http://www.itv.com/CatchUp/</url>" + vbCrLf)
            file.write(vbTab + "</book>" + vbCrLf)
            file.write(vbTab + "<book>" + vbCrLf)
            file.write(vbTab + vbTab + "<key>3</key>" + vbCrLf)
            file.write(vbTab + vbTab + "<main>1</main>" + vbCrLf)
            file.write(vbTab + vbTab + "<title>Channel 4</title>" + vbCrLf)
            file.write(vbTab + vbTab + "<url>http://www.channel4.com/watch_online/</url>" + vbCrLf)
            file.write(vbTab + "</book>" + vbCrLf)
            file.write(vbTab + "<book>" + vbCrLf)
            file.write(vbTab + vbTab + "<key>4</key>" + vbCrLf)
            file.write(vbTab + vbTab + "<main>1</main>" + vbCrLf)
            file.write(vbTab + vbTab + "<title>Five</title>" + vbCrLf)
            file.write(vbTab + vbTab + "<url>http://demand.five.tv/</url>" + vbCrLf)
            file.write(vbTab + "</book>" + vbCrLf)
            file.write(vbTab + "<book>" + vbCrLf)
            file.write(vbTab + vbTab + "<key>5</key>" + vbCrLf)
            file.write(vbTab + vbTab + "<main>1</main>" + vbCrLf)
            file.write(vbTab + vbTab + "<title>Sky</title>" + vbCrLf)
            file.write(vbTab + vbTab + "<url>http://www.sky.com/</url>" + vbCrLf)
            file.write(vbTab + "</book>" + vbCrLf)
            file.write("</bookmarks>" + vbCrLf)
            file.close()
        End If

        ' A saved status of 1 is trusted only if the proxy check passes and the service confirms
        ' the session through `logged`; otherwise the status is reset and the UI shows the stopped
        ' state.
        If security.getStatus() = 1 Then
            If security.proxySettingsStatus() Then
                If data.logged() Then


                    loggedInterface()


                Else

                    MsgBox(data.getErrorMsg(), MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
                    security.setStatus(0)
                    ' Called again after the status is reset, and its result is ignored; the same
                    ' pair of calls appears in `CheckWebPage` and the restore handler.
                    security.proxySettingsStatus()

                    logoutInterface()

                    refreshBookmarks()

                End If
            Else
                MsgBox("Connection error.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)

                logoutInterface()

                refreshBookmarks()
            End If
        Else

            logoutInterface()

            refreshBookmarks()
        End If
    End Sub


    ''' <summary>
    ''' The license dialog is offered only while the session is stopped.
    ''' </summary>
    Private Sub ChangeSerial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSerial.Click

        If security.getStatus <> 1 Then
            updateSerial()
        Else
            MsgBox("Please press Stop on the toolbar before running this option.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
        End If
    End Sub

    Private Sub EditBookmarksMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditBookmarksMenuItem.Click
        editBookmarks()
    End Sub

    Private Sub AboutZalviTor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutZalviTor.Click
        Dim message As String = ""

        message = "About ZalviTor" + vbCrLf + vbCrLf + "Version " + My.Settings.ZalviTorVersion

        MsgBox(message, MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
    End Sub

    Private Sub BuyNowToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BuyNowToolStripMenuItem.Click
        loadUrl(My.Settings.ZalviTorBuyNowUrl)
    End Sub

    Private Sub SendToFriend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendToFriend.Click
        sendFriend()
    End Sub

    ''' <summary>
    ''' Opens the add-favorite dialog, or focuses the open one. Title and URL are prefilled from the
    ''' current page, and "main" is disabled once the main favorites reach `BookmarksPanelMaxSize`.
    ''' </summary>
    Private Sub AddBookmarksMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddBookmarksMenuItem.Click
        Dim openFormOK As Boolean = False

        Dim labelTitle As New Label
        Dim isMain As New Label
        Dim inputMain As New CheckBox
        Dim labelURL As New Label
        Dim inputTitle As New TextBox
        Dim inputURL As New TextBox
        Dim okBtn As New Button
        Dim cancelBtn As New Button
        Dim keyInput As New TextBox

        Dim editB As New XmlDocument
        Dim editBookmarks As XmlNodeList
        Dim newKey As String = "1"

        Try
            If (addBookDialog.Created) Then
                openFormOK = True
            Else
                openFormOK = False
            End If
        Catch ex As Exception
            openFormOK = False
        End Try


        If openFormOK Then
            addBookDialog.Focus()
        Else
            addBookDialog = New Form

            editB.Load(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)
            editBookmarks = editB.SelectNodes("/bookmarks/book")

            If editBookmarks.Count > 0 Then
                ' The proposed key is one more than the last book's key: a last key of "7" gives
                ' "8", and `Val` turns non-numeric text into 0, giving "1".
                newKey = Val(editBookmarks.Item(editBookmarks.Count - 1).ChildNodes(0).InnerText) + 1
            End If

            With addBookDialog
                .MaximizeBox = False
                .StartPosition = FormStartPosition.CenterScreen
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .Size = New Size(272, 185)
                .Text = "ZalviTor - Add favorite"
                .Name = "addBookmarkDialog"
                .ShowIcon = False
            End With

            With keyInput
                .Name = "key"
                .Text = newKey
                .Visible = False
            End With

            With labelTitle
                .Name = "lblTitle"
                .Text = "Description"
                .Location = New Point(16, 20)
                .Size = New Size(63, 13)
                .TextAlign = ContentAlignment.MiddleRight
            End With

            With inputTitle
                .Name = "title"
                .Text = IEApp.LocationName
                .Location = New Point(87, 17)
                .Size = New Size(160, 20)
            End With

            With labelURL
                .Name = "lblUrl"
                .Text = "Web page"
                .Location = New Point(16, 50)
                .Size = New Size(63, 13)
                .TextAlign = ContentAlignment.MiddleRight
            End With

            With inputURL
                .Name = "url"
                .Text = IEApp.LocationURL
                .Location = New Point(87, 47)
                .Size = New Size(160, 20)
            End With

            With isMain
                .Name = "lblMain"
                .Text = "Main"
                .Location = New Point(16, 80)
                .Size = New Size(63, 13)
                .TextAlign = ContentAlignment.MiddleRight
            End With

            editBookmarks = editB.SelectNodes("/bookmarks/book[main='1']")
            With inputMain
                .Name = "main"
                ' Using `>=` keeps the box disabled even if the file already holds more main
                ' favorites than the panel can show.
                If editBookmarks.Count >= My.Settings.BookmarksPanelMaxSize Then
                    .Enabled = False
                End If
                .Location = New Point(87, 77)
            End With

            With okBtn
                .Name = "add"
                .Text = "Add"
                .Location = New Point(97, 109)
                .Size = New Size(70, 20)
            End With
            AddHandler okBtn.Click, New System.EventHandler(AddressOf addBookOk_Click)

            With cancelBtn
                .Name = "cancel"
                .Text = "Cancel"
                .Location = New Point(177, 109)
                .Size = New Size(70, 20)
            End With
            AddHandler cancelBtn.Click, New System.EventHandler(AddressOf addBookCancel_Click)

            With addBookDialog
                .Controls.Add(keyInput)
                .Controls.Add(labelTitle)
                .Controls.Add(inputTitle)
                .Controls.Add(labelURL)
                .Controls.Add(inputURL)
                .Controls.Add(isMain)
                .Controls.Add(inputMain)
                .Controls.Add(okBtn)
                .Controls.Add(cancelBtn)
            End With

            addBookDialog.Show()

        End If
    End Sub

    Private Sub addBookCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Form.ActiveForm.Close()
    End Sub


    ''' <summary>
    ''' Appends a new `&lt;book&gt;` built from the add dialog's fields, saves the file and rebuilds
    ''' the panel and menu. The key is recalculated from the file at save time rather than read from
    ''' the dialog's hidden box.
    ''' </summary>
    Private Sub addBookOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim editB As New XmlDocument
        Dim mainBookBox As New CheckBox
        Dim editBookmarks As XmlNodeList
        Dim newBook As XmlElement
        Dim elem As XmlElement
        Dim newKey As Integer = 1
        Dim mainBook As String = "0"
        Dim title As String = IEApp.LocationName
        Dim url As String = IEApp.LocationURL

        editB.Load(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)
        editBookmarks = editB.SelectNodes("/bookmarks/book")

        If editBookmarks.Count > 0 Then
            ' For example, if the last book's key is "12", the new key is 13; an empty file gives
            ' 1.
            newKey = Val(editBookmarks.Item(editBookmarks.Count - 1).ChildNodes(0).InnerText) + 1
        End If

        ' Children are appended in key, main, title, url order so that readers using indices 0–3
        ' find them.
        newBook = editB.CreateElement("book")

        elem = editB.CreateElement("key")
        elem.InnerText = newKey
        newBook.AppendChild(elem)

        elem = editB.CreateElement("main")
        mainBookBox = Form.ActiveForm.Controls.Item("main")
        If mainBookBox.Checked Then
            elem.InnerText = "1"
        Else
            elem.InnerText = "0"
        End If
        newBook.AppendChild(elem)

        elem = editB.CreateElement("title")
        elem.InnerText = Form.ActiveForm.Controls.Item("title").Text
        newBook.AppendChild(elem)

        elem = editB.CreateElement("url")
        elem.InnerText = Form.ActiveForm.Controls.Item("url").Text
        newBook.AppendChild(elem)

        ' Appended at the end, so the next key calculation, which reads the last book, sees this
        ' one.
        editB.DocumentElement.AppendChild(newBook)
        editB.Save(toolbarPath + "\" + My.Settings.BookmarksXmlFileName)

        Me.refreshBookmarks()

        Form.ActiveForm.Close()
    End Sub

    ''' <summary>
    ''' Keeps the stored status and the service's logged flag in step. Status 0 while the service
    ''' reports logged in logs out locally; status 1 while not logged re-checks with `logged` and
    ''' restores the running UI if that succeeds. A failed proxy check shows a message on every
    ''' tick.
    ''' </summary>
    Private Sub CheckStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckStatus.Tick

        If security.proxySettingsStatus() Then

            If security.getStatus() = 0 And data.getIsLogged() Then
                data.loggedout()
                logoutInterface()
            ElseIf security.getStatus() = 1 And Not (data.getIsLogged()) Then
                If data.logged() Then
                    loginInterface()
                End If
            End If
        Else
            MsgBox("Connection error.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
        End If
    End Sub

    ''' <summary>
    ''' While the status is 1, asks the service to refresh the session on each tick.
    ''' </summary>
    Private Sub RefreshStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshStatus.Tick

        If security.proxySettingsStatus() Then

            If security.getStatus() = 1 Then
                data.refresh()
            End If
        Else
            MsgBox("Connection error.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
        End If
    End Sub
    Private Sub BuyNowImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuyNowImage.Click
        loadUrl(My.Settings.ZalviTorBuyNowUrl)

    End Sub

    Private Sub Logo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logo.Click
        loadUrl("http://www.tv-toolbar.example")
    End Sub

    ''' <summary>
    ''' An HTTP 403 navigation error while running drops the stored status to 0 without touching the
    ''' UI; the next `CheckStatus_Tick` then sees status 0 and logs out if the service still reports
    ''' a session.
    ''' </summary>
    Sub CheckWebPage(ByVal e As ObroVik.IE.ADXIENavigateErrorEventArgs) Handles Me.NavigateError

        If e.StatusCode = 403 Then
            If (security.getStatus() = 1) Then
                security.setStatus(0)
                Call security.proxySettingsStatus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the stored status to 0 and runs the proxy settings check, behind the same
    ''' Vista/`isAlive` gate; the buttons are left for the status timer to update.
    ''' </summary>
    Private Sub RestoreSystemToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreSystemToolStripMenuItem.Click
        Dim w As New windows
        If (w.isVista() And Not data.isAlive()) Then
            Dim protmode As New ProtectedMode
            protmode.Show()
        Else

            security.setStatus(0)
            security.proxySettingsStatus()
            MsgBox("Your connection was restored.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
        End If
    End Sub

    ''' <summary>
    ''' Clears the stored serial only while stopped and after confirmation; with `startFirstTime`
    ''' still True, the next Start then opens the start dialog.
    ''' </summary>
    Private Sub RemoveLicenseFromThisPCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveLicenseFromThisPCToolStripMenuItem.Click
        Dim w As New windows
        If (w.isVista() And Not data.isAlive()) Then
            Dim protmode As New ProtectedMode
            protmode.Show()
        Else

            If (security.getstatus() = 1) Then
                MsgBox("Please press Stop on the toolbar before running this option.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
            Else
                If MsgBox("Want to remove this license from this PC?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, My.Settings.UKMsgBoxTitle) = MsgBoxResult.Ok Then
                    security.setSerial("")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the highlights menu when the proxy check passes: it always clears it, then fills it
    ''' from the service only when the status is 1. The menu is disabled while filling, and a
    ''' separator is added only when there is at least one group.
    ''' </summary>
    Private Sub showHighlights()
        If security.proxySettingsStatus() Then
            'highlights
            removeHighlights()
            If security.getStatus = 1 Then


                HighlightsMenuItem.Enabled = False
                Dim hs As highlight
                hs.items = data.getHighlights()
                If (hs.items.Length > 0) Then
                    HighlightsMenuItem.DropDownItems.AddRange(New ToolStripItem() {HighlightSeparator})

                End If
                For Each h As zalvitor.ws.highlight In hs.items
                    ' Group ids get a "high_" prefix, and each group's options are added under
                    ' that same key so `addHighlightItem` can find the group.
                    Call addHighlight("high_" + h.id, h.description)
                    For Each it As zalvitor.ws.item In h.options
                        Call addHighlightItem("high_" + h.id, it.description, it.url)
                    Next
                Next

                addHighlights()
                HighlightsMenuItem.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any non-zero status reloads the highlights and opens the menu; at status 0 the user is asked
    ''' to press Start first.
    ''' </summary>
    Private Sub RefreshHighlights_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshHighlights.Click
        If (security.getStatus() <> 0) Then
            showHighlights()
            HighlightsMenuItem.ShowDropDown()
        Else
            MsgBox("Press Start to see highlights.", MsgBoxStyle.Information, My.Settings.UKMsgBoxTitle)
        End If
    End Sub
End Class
