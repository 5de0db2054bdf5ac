Partial Class ToolBar
    Inherits ObroVik.IE.ADXIEToolbar

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the designer
    'It can be modified using the designer.  Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ToolBar))
        Me.Panel = New System.Windows.Forms.Panel
        Me.Book5 = New System.Windows.Forms.Button
        Me.Book4 = New System.Windows.Forms.Button
        Me.Book3 = New System.Windows.Forms.Button
        Me.Book2 = New System.Windows.Forms.Button
        Me.Book1 = New System.Windows.Forms.Button
        Me.statusOn = New System.Windows.Forms.PictureBox
        Me.statusOff = New System.Windows.Forms.PictureBox
        Me.PanelDerecha = New System.Windows.Forms.Panel
        Me.BuyNowImage = New System.Windows.Forms.PictureBox
        Me.Separ_3 = New System.Windows.Forms.PictureBox
        Me.Separ_4 = New System.Windows.Forms.PictureBox
        Me.Separ_5 = New System.Windows.Forms.PictureBox
        Me.Separ_6 = New System.Windows.Forms.PictureBox
        Me.UKTime = New System.Windows.Forms.Label
        Me.SettingsContainer = New System.Windows.Forms.Panel
        Me.Settings = New System.Windows.Forms.MenuStrip
        Me.SettingsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.SendToFriend = New System.Windows.Forms.ToolStripMenuItem
        Me.BuyNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ChangeSerial = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveLicenseFromThisPCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RestoreSystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutZalviTor = New System.Windows.Forms.ToolStripMenuItem
        Me.HighlightsContainer = New System.Windows.Forms.Panel
        Me.Highlights = New System.Windows.Forms.MenuStrip
        Me.HighlightsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HighlightsNoItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefreshHighlights = New System.Windows.Forms.ToolStripMenuItem
        Me.HighlightSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.BookmarksMenuContainer = New System.Windows.Forms.Panel
        Me.BookmarksMenu = New System.Windows.Forms.MenuStrip
        Me.BookmarksMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddBookmarksMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditBookmarksMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BookmarksSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.StartStop = New System.Windows.Forms.Button
        Me.Separ_2 = New System.Windows.Forms.PictureBox
        Me.Separ_1 = New System.Windows.Forms.PictureBox
        Me.Logo = New System.Windows.Forms.PictureBox
        Me.loading = New System.Windows.Forms.PictureBox
        Me.UKHour = New System.Windows.Forms.Timer(Me.components)
        Me.RefreshStatus = New System.Windows.Forms.Timer(Me.components)
        Me.CheckStatus = New System.Windows.Forms.Timer(Me.components)
        Me.Panel.SuspendLayout()
        CType(Me.statusOn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusOff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDerecha.SuspendLayout()
        CType(Me.BuyNowImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Separ_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Separ_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Separ_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Separ_6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SettingsContainer.SuspendLayout()
        Me.Settings.SuspendLayout()
        Me.HighlightsContainer.SuspendLayout()
        Me.Highlights.SuspendLayout()
        Me.BookmarksMenuContainer.SuspendLayout()
        Me.BookmarksMenu.SuspendLayout()
        CType(Me.Separ_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Separ_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.loading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel
        '
        Me.Panel.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.Controls.Add(Me.Book5)
        Me.Panel.Controls.Add(Me.Book4)
        Me.Panel.Controls.Add(Me.Book3)
        Me.Panel.Controls.Add(Me.Book2)
        Me.Panel.Controls.Add(Me.Book1)
        Me.Panel.Controls.Add(Me.statusOn)
        Me.Panel.Controls.Add(Me.statusOff)
        Me.Panel.Controls.Add(Me.PanelDerecha)
        Me.Panel.Controls.Add(Me.BookmarksMenuContainer)
        Me.Panel.Controls.Add(Me.StartStop)
        Me.Panel.Controls.Add(Me.Separ_2)
        Me.Panel.Controls.Add(Me.Separ_1)
        Me.Panel.Controls.Add(Me.Logo)
        Me.Panel.Controls.Add(Me.loading)
        Me.Panel.Name = "Panel"
        '
        'Book5
        '
        Me.Book5.BackColor = System.Drawing.Color.Transparent
        Me.Book5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Book5.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Book5.FlatAppearance.BorderSize = 0
        Me.Book5.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.Book5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        resources.ApplyResources(Me.Book5, "Book5")
        Me.Book5.ForeColor = System.Drawing.Color.White
        Me.Book5.Name = "Book5"
        Me.Book5.UseVisualStyleBackColor = False
        '
        'Book4
        '
        Me.Book4.BackColor = System.Drawing.Color.Transparent
        Me.Book4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Book4.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Book4.FlatAppearance.BorderSize = 0
        Me.Book4.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.Book4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        resources.ApplyResources(Me.Book4, "Book4")
        Me.Book4.ForeColor = System.Drawing.Color.White
        Me.Book4.Name = "Book4"
        Me.Book4.UseVisualStyleBackColor = False
        '
        'Book3
        '
        Me.Book3.BackColor = System.Drawing.Color.Transparent
        Me.Book3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Book3.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Book3.FlatAppearance.BorderSize = 0
        Me.Book3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.Book3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        resources.ApplyResources(Me.Book3, "Book3")
        Me.Book3.ForeColor = System.Drawing.Color.White
        Me.Book3.Name = "Book3"
        Me.Book3.UseVisualStyleBackColor = False
        '
        'Book2
        '
        Me.Book2.BackColor = System.Drawing.Color.Transparent
        Me.Book2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Book2.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Book2.FlatAppearance.BorderSize = 0
        Me.Book2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.Book2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        resources.ApplyResources(Me.Book2, "Book2")
        Me.Book2.ForeColor = System.Drawing.Color.White
        Me.Book2.Name = "Book2"
        Me.Book2.UseVisualStyleBackColor = False
        '
        'Book1
        '
        Me.Book1.BackColor = System.Drawing.Color.Transparent
        Me.Book1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Book1.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Book1.FlatAppearance.BorderSize = 0
        Me.Book1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.Book1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        resources.ApplyResources(Me.Book1, "Book1")
        Me.Book1.ForeColor = System.Drawing.Color.White
        Me.Book1.Name = "Book1"
        Me.Book1.UseVisualStyleBackColor = False
        '
        'statusOn
        '
        resources.ApplyResources(Me.statusOn, "statusOn")
        Me.statusOn.Name = "statusOn"
        Me.statusOn.TabStop = False
        '
        'statusOff
        '
        resources.ApplyResources(Me.statusOff, "statusOff")
        Me.statusOff.Name = "statusOff"
        Me.statusOff.TabStop = False
        '
        'PanelDerecha
        '
        Me.PanelDerecha.Controls.Add(Me.BuyNowImage)
        Me.PanelDerecha.Controls.Add(Me.Separ_3)
        Me.PanelDerecha.Controls.Add(Me.Separ_4)
        Me.PanelDerecha.Controls.Add(Me.Separ_5)
        Me.PanelDerecha.Controls.Add(Me.Separ_6)
        Me.PanelDerecha.Controls.Add(Me.UKTime)
        Me.PanelDerecha.Controls.Add(Me.SettingsContainer)
        Me.PanelDerecha.Controls.Add(Me.HighlightsContainer)
        resources.ApplyResources(Me.PanelDerecha, "PanelDerecha")
        Me.PanelDerecha.Name = "PanelDerecha"
        '
        'BuyNowImage
        '
        Me.BuyNowImage.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.BuyNowImage, "BuyNowImage")
        Me.BuyNowImage.Name = "BuyNowImage"
        Me.BuyNowImage.TabStop = False
        '
        'Separ_3
        '
        resources.ApplyResources(Me.Separ_3, "Separ_3")
        Me.Separ_3.Name = "Separ_3"
        Me.Separ_3.TabStop = False
        '
        'Separ_4
        '
        resources.ApplyResources(Me.Separ_4, "Separ_4")
        Me.Separ_4.Name = "Separ_4"
        Me.Separ_4.TabStop = False
        '
        'Separ_5
        '
        resources.ApplyResources(Me.Separ_5, "Separ_5")
        Me.Separ_5.Name = "Separ_5"
        Me.Separ_5.TabStop = False
        '
        'Separ_6
        '
        resources.ApplyResources(Me.Separ_6, "Separ_6")
        Me.Separ_6.Name = "Separ_6"
        Me.Separ_6.TabStop = False
        '
        'UKTime
        '
        resources.ApplyResources(Me.UKTime, "UKTime")
        Me.UKTime.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.UKTime.Name = "UKTime"
        '
        'SettingsContainer
        '
        resources.ApplyResources(Me.SettingsContainer, "SettingsContainer")
        Me.SettingsContainer.Controls.Add(Me.Settings)
        Me.SettingsContainer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SettingsContainer.Name = "SettingsContainer"
        '
        'Settings
        '
        resources.ApplyResources(Me.Settings, "Settings")
        Me.Settings.GripMargin = New System.Windows.Forms.Padding(0)
        Me.Settings.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem1})
        Me.Settings.Name = "Settings"
        Me.Settings.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'SettingsToolStripMenuItem1
        '
        Me.SettingsToolStripMenuItem1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.SettingsToolStripMenuItem1, "SettingsToolStripMenuItem1")
        Me.SettingsToolStripMenuItem1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SettingsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SendToFriend, Me.BuyNowToolStripMenuItem, Me.ChangeSerial, Me.RemoveLicenseFromThisPCToolStripMenuItem, Me.RestoreSystemToolStripMenuItem, Me.AboutZalviTor})
        Me.SettingsToolStripMenuItem1.ForeColor = System.Drawing.Color.Gainsboro
        Me.SettingsToolStripMenuItem1.MergeIndex = 0
        Me.SettingsToolStripMenuItem1.Name = "SettingsToolStripMenuItem1"
        Me.SettingsToolStripMenuItem1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        '
        'SendToFriend
        '
        resources.ApplyResources(Me.SendToFriend, "SendToFriend")
        Me.SendToFriend.Name = "SendToFriend"
        '
        'BuyNowToolStripMenuItem
        '
        resources.ApplyResources(Me.BuyNowToolStripMenuItem, "BuyNowToolStripMenuItem")
        Me.BuyNowToolStripMenuItem.Name = "BuyNowToolStripMenuItem"
        '
        'ChangeSerial
        '
        resources.ApplyResources(Me.ChangeSerial, "ChangeSerial")
        Me.ChangeSerial.Name = "ChangeSerial"
        '
        'RemoveLicenseFromThisPCToolStripMenuItem
        '
        resources.ApplyResources(Me.RemoveLicenseFromThisPCToolStripMenuItem, "RemoveLicenseFromThisPCToolStripMenuItem")
        Me.RemoveLicenseFromThisPCToolStripMenuItem.Name = "RemoveLicenseFromThisPCToolStripMenuItem"
        '
        'RestoreSystemToolStripMenuItem
        '
        resources.ApplyResources(Me.RestoreSystemToolStripMenuItem, "RestoreSystemToolStripMenuItem")
        Me.RestoreSystemToolStripMenuItem.Name = "RestoreSystemToolStripMenuItem"
        '
        'AboutZalviTor
        '
        resources.ApplyResources(Me.AboutZalviTor, "AboutZalviTor")
        Me.AboutZalviTor.Name = "AboutZalviTor"
        '
        'HighlightsContainer
        '
        resources.ApplyResources(Me.HighlightsContainer, "HighlightsContainer")
        Me.HighlightsContainer.Controls.Add(Me.Highlights)
        Me.HighlightsContainer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HighlightsContainer.Name = "HighlightsContainer"
        '
        'Highlights
        '
        resources.ApplyResources(Me.Highlights, "Highlights")
        Me.Highlights.GripMargin = New System.Windows.Forms.Padding(0)
        Me.Highlights.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HighlightsMenuItem})
        Me.Highlights.Name = "Highlights"
        Me.Highlights.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'HighlightsMenuItem
        '
        Me.HighlightsMenuItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.HighlightsMenuItem, "HighlightsMenuItem")
        Me.HighlightsMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.HighlightsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HighlightsNoItem, Me.RefreshHighlights, Me.HighlightSeparator})
        Me.HighlightsMenuItem.ForeColor = System.Drawing.Color.Gainsboro
        Me.HighlightsMenuItem.MergeIndex = 0
        Me.HighlightsMenuItem.Name = "HighlightsMenuItem"
        Me.HighlightsMenuItem.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        '
        'HighlightsNoItem
        '
        resources.ApplyResources(Me.HighlightsNoItem, "HighlightsNoItem")
        Me.HighlightsNoItem.Name = "HighlightsNoItem"
        '
        'RefreshHighlights
        '
        resources.ApplyResources(Me.RefreshHighlights, "RefreshHighlights")
        Me.RefreshHighlights.Name = "RefreshHighlights"
        '
        'HighlightSeparator
        '
        Me.HighlightSeparator.Name = "HighlightSeparator"
        resources.ApplyResources(Me.HighlightSeparator, "HighlightSeparator")
        '
        'BookmarksMenuContainer
        '
        resources.ApplyResources(Me.BookmarksMenuContainer, "BookmarksMenuContainer")
        Me.BookmarksMenuContainer.Controls.Add(Me.BookmarksMenu)
        Me.BookmarksMenuContainer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BookmarksMenuContainer.Name = "BookmarksMenuContainer"
        '
        'BookmarksMenu
        '
        resources.ApplyResources(Me.BookmarksMenu, "BookmarksMenu")
        Me.BookmarksMenu.GripMargin = New System.Windows.Forms.Padding(0)
        Me.BookmarksMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BookmarksMenuItem})
        Me.BookmarksMenu.Name = "BookmarksMenu"
        Me.BookmarksMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'BookmarksMenuItem
        '
        Me.BookmarksMenuItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.BookmarksMenuItem, "BookmarksMenuItem")
        Me.BookmarksMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.BookmarksMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddBookmarksMenuItem, Me.EditBookmarksMenuItem, Me.BookmarksSeparator})
        Me.BookmarksMenuItem.ForeColor = System.Drawing.Color.Gainsboro
        Me.BookmarksMenuItem.MergeIndex = 0
        Me.BookmarksMenuItem.Name = "BookmarksMenuItem"
        Me.BookmarksMenuItem.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        '
        'AddBookmarksMenuItem
        '
        resources.ApplyResources(Me.AddBookmarksMenuItem, "AddBookmarksMenuItem")
        Me.AddBookmarksMenuItem.Name = "AddBookmarksMenuItem"
        '
        'EditBookmarksMenuItem
        '
        resources.ApplyResources(Me.EditBookmarksMenuItem, "EditBookmarksMenuItem")
        Me.EditBookmarksMenuItem.Name = "EditBookmarksMenuItem"
        '
        'BookmarksSeparator
        '
        Me.BookmarksSeparator.Name = "BookmarksSeparator"
        resources.ApplyResources(Me.BookmarksSeparator, "BookmarksSeparator")
        '
        'StartStop
        '
        Me.StartStop.BackColor = System.Drawing.Color.Transparent
        Me.StartStop.Cursor = System.Windows.Forms.Cursors.Hand
        Me.StartStop.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.StartStop.FlatAppearance.BorderSize = 0
        Me.StartStop.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.StartStop.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(196, Byte), Integer))
        resources.ApplyResources(Me.StartStop, "StartStop")
        Me.StartStop.ForeColor = System.Drawing.Color.White
        Me.StartStop.Name = "StartStop"
        Me.StartStop.UseVisualStyleBackColor = False
        '
        'Separ_2
        '
        resources.ApplyResources(Me.Separ_2, "Separ_2")
        Me.Separ_2.Name = "Separ_2"
        Me.Separ_2.TabStop = False
        '
        'Separ_1
        '
        resources.ApplyResources(Me.Separ_1, "Separ_1")
        Me.Separ_1.Name = "Separ_1"
        Me.Separ_1.TabStop = False
        '
        'Logo
        '
        Me.Logo.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.Logo, "Logo")
        Me.Logo.Name = "Logo"
        Me.Logo.TabStop = False
        '
        'loading
        '
        resources.ApplyResources(Me.loading, "loading")
        Me.loading.Name = "loading"
        Me.loading.TabStop = False
        '
        'UKHour
        '
        Me.UKHour.Enabled = True
        Me.UKHour.Interval = 60000
        '
        'RefreshStatus
        '
        Me.RefreshStatus.Enabled = True
        Me.RefreshStatus.Interval = 300000
        '
        'CheckStatus
        '
        Me.CheckStatus.Enabled = True
        Me.CheckStatus.Interval = 30000
        '
        'ToolBar
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.Panel)
        resources.ApplyResources(Me, "$this")
        Me.MinimumSize = New System.Drawing.Size(900, 25)
        Me.Name = "ToolBar"
        Me.Panel.ResumeLayout(False)
        CType(Me.statusOn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusOff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDerecha.ResumeLayout(False)
        CType(Me.BuyNowImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Separ_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Separ_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Separ_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Separ_6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SettingsContainer.ResumeLayout(False)
        Me.SettingsContainer.PerformLayout()
        Me.Settings.ResumeLayout(False)
        Me.Settings.PerformLayout()
        Me.HighlightsContainer.ResumeLayout(False)
        Me.HighlightsContainer.PerformLayout()
        Me.Highlights.ResumeLayout(False)
        Me.Highlights.PerformLayout()
        Me.BookmarksMenuContainer.ResumeLayout(False)
        Me.BookmarksMenuContainer.PerformLayout()
        Me.BookmarksMenu.ResumeLayout(False)
        Me.BookmarksMenu.PerformLayout()
        CType(Me.Separ_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Separ_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.loading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#Region "Rest of Designer code - do not modify the code below"

    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents Logo As System.Windows.Forms.PictureBox
    Friend WithEvents Separ_1 As System.Windows.Forms.PictureBox
    Friend WithEvents UKHour As System.Windows.Forms.Timer
    Friend WithEvents SettingsContainer As System.Windows.Forms.Panel
    Friend WithEvents Settings As System.Windows.Forms.MenuStrip
    Friend WithEvents SettingsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendToFriend As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeSerial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutZalviTor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelDerecha As System.Windows.Forms.Panel
    Friend WithEvents HighlightsContainer As System.Windows.Forms.Panel
    Friend WithEvents Highlights As System.Windows.Forms.MenuStrip
    Friend WithEvents HighlightsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separ_6 As System.Windows.Forms.PictureBox
    Friend WithEvents UKTime As System.Windows.Forms.Label
    Friend WithEvents Separ_5 As System.Windows.Forms.PictureBox
    Friend WithEvents StartStop As System.Windows.Forms.Button
    Friend WithEvents Separ_2 As System.Windows.Forms.PictureBox
    Friend WithEvents BuyNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BookmarksMenuContainer As System.Windows.Forms.Panel
    Friend WithEvents BookmarksMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents BookmarksMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddBookmarksMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditBookmarksMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BookmarksSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Separ_3 As System.Windows.Forms.PictureBox
    Friend WithEvents BuyNowImage As System.Windows.Forms.PictureBox
    Friend WithEvents Separ_4 As System.Windows.Forms.PictureBox
    Friend WithEvents statusOn As System.Windows.Forms.PictureBox
    Friend WithEvents statusOff As System.Windows.Forms.PictureBox
    Friend WithEvents RefreshStatus As System.Windows.Forms.Timer
    Friend WithEvents CheckStatus As System.Windows.Forms.Timer
    Friend WithEvents bookmarksList As System.Windows.Forms.Form
    Friend WithEvents serialDialog As System.Windows.Forms.Form
    Friend WithEvents sendFriendDialog As System.Windows.Forms.Form
    Friend WithEvents editBookDialog As System.Windows.Forms.Form
    Friend WithEvents addBookDialog As System.Windows.Forms.Form
    Friend WithEvents startDialog As System.Windows.Forms.Form
    Friend WithEvents RestoreSystemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Book1 As System.Windows.Forms.Button
    Friend WithEvents Book5 As System.Windows.Forms.Button
    Friend WithEvents Book4 As System.Windows.Forms.Button
    Friend WithEvents Book3 As System.Windows.Forms.Button
    Friend WithEvents Book2 As System.Windows.Forms.Button
    Friend WithEvents RemoveLicenseFromThisPCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshHighlights As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HighlightSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HighlightsNoItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents loading As System.Windows.Forms.PictureBox
#End Region

End Class
