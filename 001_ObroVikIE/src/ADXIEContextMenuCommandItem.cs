/*
 * Adds one command entry to an IE context menu through the Win32 menu API and sends clicks on it
 * to the OnClick event. DoCreateMenuItem gets a menu handle and a shared id counter. It raises
 * OnCreateMenuItem, which may move or cancel the item, then builds a MENUITEMINFO and inserts it.
 * Caption and description strings go into unmanaged memory that the item data points to.
 * DoReleaseMenuItem removes the entry from the same menu and frees that memory. DoOnClick matches
 * a command id against menuItemsList, which each DoCreateMenuItem call clears and refills.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace ObroVik.IE{
	/// <summary>
	/// Represents a implementation of a IE context menu command item.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false), System.Runtime.InteropServices.ComVisible(false), Designer(typeof(ADXIEContextMenuCommandItemDesigner))]
	public sealed class ADXIEContextMenuCommandItem : ADXIECustomContextMenuCommandItem
	{
		/// <summary>
		/// Guards Dispose so that removal from the owning collection runs at most once.
		/// </summary>
		private bool disposed;
		private string caption = string.Empty;
		private bool enabled = true;
		private bool checked_;
		private bool radioCheck;
		private bool showShortcut = true;
		private string description = string.Empty;
        /// <summary>
        /// Starts at the enum's zero value, Shortcut.None, so no shortcut text is added until one
        /// is set.
        /// </summary>
        private System.Windows.Forms.Shortcut shortcut;
        #region Component Designer generated code

		/// <summary>
		/// Initializes a new instance of <see cref="ADXIEContextMenuCommandItem" />.
		/// </summary>
		/// <param name="container">The System.ComponentModel.IContainer that represents the container for the component.</param>
		public ADXIEContextMenuCommandItem(System.ComponentModel.IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);
			// Creates menuItemsList, which DoCreateMenuItem clears without a null check, so both
			// constructors must call this.
			InitializeComponent();
		}

		/// <summary>
		/// Initializes a new instance of <see cref="ADXIEContextMenuCommandItem" />.
		/// </summary>
		public ADXIEContextMenuCommandItem()
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			InitializeComponent();
		}

		/// <summary>
		/// Cleans up resources used by this component.
		/// </summary>
		/// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
		protected override void Dispose (bool disposing)
		{
			// Runs only on the first managed dispose, and the item leaves its collection before
			// the base class cleans up.
			if (disposing && !this.disposed)
			{
                this.disposed = true;
                if (this.Collection != null)
                    this.Collection.Remove(this);
			}
			// Reached on every path, including the finalizer path where disposing is false.
			base.Dispose (disposing);
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.menuItemsList = new System.Collections.SortedList();
		}
		#endregion //Component Designer generated code
        #endregion //Component Designer generated code

        #region Component properties
        /// <summary>
        /// Gets or sets the caption of the <see cref="ADXIEContextMenuCommandItem" />.
        /// </summary>
        [Description(" The caption of the context menu item created by the ADXIEContextMenuCommandItem."), DefaultValue(""), Browsable(true)]
		public string Caption
		{
			get
			{
				lock(this)
				{
					return this.caption;
				}
			}
			set
			{
				lock(this)
				{
					// Null or empty values are ignored, so once a caption is set it cannot be
					// cleared back to the empty default.
					if (!string.IsNullOrEmpty(value))
						this.caption = value;
				}
			}
		}	

		/// <summary>
		/// Gets or sets the description of the <see cref="ADXIEContextMenuCommandItem" />.
		/// </summary>
		[DefaultValue(""), Description("."), Browsable(true)]
		public string Description
		{
			get
			{
				lock(this)
				{
					return this.description;
				}
			}
			set
			{
				lock(this)
				{
					// Accepts null; DoCreateMenuItem treats null and empty alike and then stores
					// no description pointer.
					this.description = value;
				}
			}
		}	

		/// <summary>
		/// Gets or sets whether the <see cref="ADXIEContextMenuCommandItem" /> is marked as checked.
		/// </summary>
		[DefaultValue(false), Browsable(true), Description("")]
		public bool Checked
		{
			get
			{
				lock(this)
				{
					return this.checked_;
				}
			}
			set
			{
				lock(this)
				{
					this.checked_ = value;
				}
			}
        }

		/// <summary>
		/// Gets or sets whether the <see cref="ADXIEContextMenuCommandItem" /> is enabled.
		/// </summary>
		[Description(""), Browsable(true), Localizable(true), DefaultValue(true)]
		public bool Enabled
		{
			get
			{
				lock(this)
				{
					return this.enabled;
				}
			}
			set
			{
				lock(this)
				{
					this.enabled = value;
				}
			}
        }
        
		/// <summary>
		/// Gets or sets where the <see cref="ADXIEContextMenuCommandItem" /> should have the 'radio' type.
		/// </summary>
		[DefaultValue(false), Description(""), Browsable(true)]
		public bool RadioCheck
		{
			get
			{
				lock(this)
				{
					return this.radioCheck;
				}
			}
			set
			{
				lock(this)
				{
					this.radioCheck = value;
				}
			}
        }
        
		/// <summary>
		/// Gets or sets the shortcut of the <see cref="ADXIEContextMenuCommandItem" />.
		/// </summary>
		[Description(""), Localizable(true), Browsable(true), DefaultValue(Shortcut.None)]
		public System.Windows.Forms.Shortcut Shortcut
		{
			get
			{
				lock(this)
				{
					return this.shortcut;
				}
			}
			set
			{
				lock(this)
				{
					this.shortcut = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets whether the <see cref="ADXIEContextMenuCommandItem" /> shows shortcuts.
		/// </summary>
		[Localizable(true), DefaultValue(true), Browsable(true), Description("")]
		public bool ShowShortcut
		{
			get
			{
				lock(this)
				{
					return this.showShortcut;
				}
			}
			set
			{
				lock(this)
				{
					this.showShortcut = value;
				}
			}
		}

        #endregion
        #region Events

        /// <summary>
        /// Occurs when the user clicks on the context menu item.
        /// </summary>
        [Description("Occurs when the user clicks on the context menu item.")]
        public event ADXIEMenuItemClick_EventHandler OnClick;

        /// <summary>
        /// Occurs when the context menu item is created on the specific control.
        /// </summary>
        [Description("")]
        public event ADXIECreateMenuItem_EventHandler OnCreateMenuItem; 

        #endregion //Events

        #region IADXIEContextMenuCommandItem methods

        /// <summary>
        /// Blocks re-entry: while an OnClick handler is running, another DoOnClick or
        /// DoShortcutClick returns without raising the event.
        /// </summary>
        private bool inUse = false;
        /// <summary>
        /// Command id of the currently inserted entry, or 0 when none is inserted;
        /// DoReleaseMenuItem removes the entry only when this is above 0.
        /// </summary>
        private short itemId = 0;
        /// <summary>
        /// Menu that holds the inserted entry; DoReleaseMenuItem acts only when it is called with
        /// this same handle.
        /// </summary>
        private IntPtr menuHandle = IntPtr.Zero;
        /// <summary>
        /// Maps uint command ids, boxed from mii.wID, to this item; DoOnClick looks up its uint
        /// argument here, so the key types must stay the same.
        /// </summary>
        private SortedList menuItemsList;
        /// <summary>
        /// Copied into lpCustomData by StructureToPtr; the two string pointers it holds are
        /// unmanaged and are freed in FreeCustomData.
        /// </summary>
        private CustomMenuData mdata = new CustomMenuData();
        /// <summary>
        /// Unmanaged block that is passed as the menu item's dwItemData; it is allocated on each
        /// creation and freed on release.
        /// </summary>
        private IntPtr lpCustomData = IntPtr.Zero;

        /// <summary>
        /// These internal readers return the fields without taking the lock that the public
        /// properties use.
        /// </summary>
        internal override string GetText() { return this.caption; }
        internal override bool GetEnabled() { return this.enabled; }
        internal override bool GetChecked() { return this.checked_; }
        internal override bool GetRadioCheck() { return this.radioCheck; }
        internal override string GetShortcutText()
        {
            // The shortcut is cast to Keys and formatted by the Keys type converter.
            // Shortcut.CtrlS, for example, gives text such as Ctrl+S; when ShowShortcut is false
            // the text is empty.
            if ((this.shortcut != Shortcut.None) && this.showShortcut)
                return System.ComponentModel.TypeDescriptor.GetConverter(typeof(System.Windows.Forms.Keys)).ConvertToString((Keys)this.shortcut);
            else
                return string.Empty;
        }
        /// <summary>
        /// Marks this as a command entry, in place of the base class's mitUnknown.
        /// </summary>
        internal override MenuItemTypes GetItemType()
        {
            return MenuItemTypes.mitCommand;
        }
        internal override string GetDescription() { return this.description; }
        internal override void DoCreateMenuItem(int hMenu, int defPosition, ADXIEMenuContexts currentContexts, ADXIEExtendedMenuContexts currentExtendedContexts, System.Drawing.Point menuLocation, int ieversion, bool isthemed, ref uint nextId)
        {
            // A zero menu handle makes the call do nothing, and the shared id counter is left
            // unchanged.
            if (hMenu != 0)
            {
                try
                {
                    bool bCancel = false;
                    // Clearing first means only the id assigned in this call will match in
                    // DoOnClick.
                    this.menuItemsList.Clear();
                    // Position wins only when it lies between 0 and defPosition. With defPosition
                    // 5, Position 2 gives 2, while the default -1 or a value of 9 keeps 5.
                    if ((Position >= 0) && (Position <= defPosition))
                        defPosition = Position;
                    // The handler may change the position and set Cancel. If it throws, the error
                    // goes to DoError and the values from before the handler are kept.
                    if (this.OnCreateMenuItem != null)
                    {
                        try
                        {
                            ADXIECreateMenuItemEventArgs e = new ADXIECreateMenuItemEventArgs(new IntPtr(hMenu), defPosition, currentContexts, currentExtendedContexts, menuLocation, bCancel);
                            this.OnCreateMenuItem(this, e);
                            defPosition = e.Position;
                            bCancel = e.Cancel;
                        }
                        catch (Exception ex)
                        {
                            this.IEModule.DoError(this, ADXIEExternalException.Wrap(ex));
                        }
                    }
                    // The Visible property comes from the base class; a hidden or cancelled item
                    // gets no id and no insertion.
                    if (!bCancel && this.Visible)
                    {
                        Win32.MENUITEMINFO mii = new Win32.MENUITEMINFO();
                        mii.cbSize = (uint)System.Runtime.InteropServices.Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
                        // The counter is pre-incremented and written back through ref: a nextId of
                        // 100 gives this item 101, and the caller then sees 101.
                        mii.wID = nextId = nextId + 1;
                        mii.fMask = Win32.MIIM_FTYPE | Win32.MIIM_STATE | Win32.MIIM_ID | Win32.MIIM_STRING;
                        // From IE 8 on the entry is inserted as owner-drawn; older versions get a
                        // plain string entry.
                        if (ieversion >= 8)
                        {
                            mii.fType |= Win32.MFT_OWNERDRAW;
                            mii.fMask |= Win32.MIIM_DATA;
                        }
                        else
                            mii.fType |= Win32.MF_STRING;

                        if (this.radioCheck)
                            mii.fType |= Win32.MFT_RADIOCHECK;

                        if (this.checked_)
                            mii.fState |= Win32.MFS_CHECKED;
                        else
                            mii.fState |= Win32.MFS_UNCHECKED;

                        // Recorded before insertion, so the id stays in the map even if
                        // InsertMenuItem fails.
                        this.menuItemsList[mii.wID] = this;

                        // Allocated once for each creation; DoReleaseMenuItem frees it through
                        // FreeCustomData when the menu is released.
                        this.lpCustomData = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(this.mdata));
                        if (this.lpCustomData != IntPtr.Zero)
                        {
                            mii.fMask |= Win32.MIIM_DATA;
                            mii.dwItemData = this.lpCustomData;

                            if (!string.IsNullOrEmpty(caption))
                            {
                                // The shortcut text follows a tab, as in Find followed by a tab
                                // and Ctrl+F; cch counts only the caption's characters.
                                if ((this.shortcut != Shortcut.None) && this.showShortcut)
                                    mii.dwTypeData = System.Runtime.InteropServices.Marshal.StringToHGlobalAuto(caption + "\t" + System.ComponentModel.TypeDescriptor.GetConverter(typeof(System.Windows.Forms.Keys)).ConvertToString((Keys)this.shortcut));
                                else mii.dwTypeData = System.Runtime.InteropServices.Marshal.StringToHGlobalAuto(caption);

                                // The text pointer is shared with dwTypeData, so FreeCustomData
                                // also frees the string that was handed to the menu.
                                this.mdata.lpszText = mii.dwTypeData;
                                mii.cch = (uint)(caption.Length);
                            }

                            if (!string.IsNullOrEmpty(this.Description))
                                this.mdata.lpszDescription = System.Runtime.InteropServices.Marshal.StringToHGlobalAuto(this.Description);
                            else
                                this.mdata.lpszDescription = IntPtr.Zero;

                            // fDeleteOld is false because the block was just allocated and holds
                            // no earlier structure.
                            System.Runtime.InteropServices.Marshal.StructureToPtr(this.mdata, mii.dwItemData, false);
                        }

                        // A disabled item gets both the grayed and the disabled state flags.
                        if (this.enabled)
                            mii.fState |= Win32.MFS_ENABLED;
                        else
                            mii.fState |= Win32.MFS_GRAYED | Win32.MFS_DISABLED;

                        // With fByPosition true, defPosition is a zero-based index into the menu
                        // rather than a command id.
                        if (Win32.InsertMenuItem(new IntPtr(hMenu), (uint)defPosition, true, ref mii))
                        {
                            // The id and handle are stored only after a successful insert, and
                            // DoReleaseMenuItem later uses them.
                            this.itemId = (short)mii.wID;
                            this.menuHandle = new IntPtr(hMenu);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Errors from building or inserting the item go to DoError unwrapped, while
                    // handler errors are wrapped in ADXIEExternalException.
                    this.IEModule.DoError(this, ex);
                }
            }
        }

        /// <summary>
        /// Frees the item-data block and both strings, then zeroes each pointer so that a repeat
        /// call frees nothing twice.
        /// </summary>
        private void FreeCustomData()
        {
            if (this.lpCustomData != IntPtr.Zero)
            {
                System.Runtime.InteropServices.Marshal.FreeHGlobal(this.lpCustomData);
                this.lpCustomData = IntPtr.Zero;
            }
            if (this.mdata.lpszText != IntPtr.Zero)
            {
                System.Runtime.InteropServices.Marshal.FreeHGlobal(this.mdata.lpszText);
                this.mdata.lpszText = IntPtr.Zero;
            }
            if (this.mdata.lpszDescription != IntPtr.Zero)
            {
                System.Runtime.InteropServices.Marshal.FreeHGlobal(this.mdata.lpszDescription);
                this.mdata.lpszDescription = IntPtr.Zero;
            }
        }

        /// <summary>
        /// Returns true when the handle matches the recorded menu, even if the removal threw; other
        /// menus get false.
        /// </summary>
        internal override bool DoReleaseMenuItem(int lpHMenu, ADXIEMenuContexts currentContexts, ADXIEExtendedMenuContexts currentExtendedContexts)
        {
            if ((lpHMenu != 0) && (this.menuHandle != IntPtr.Zero) && (lpHMenu == this.menuHandle.ToInt32()))
            {
                try
                {
                    try
                    {
                        if (this.itemId > 0)
                        {
                            // MF_BYCOMMAND finds the entry by command id, so its position in the
                            // menu does not matter.
                            Win32.RemoveMenu(new IntPtr(lpHMenu), (uint)(this.itemId), Win32.MF_BYCOMMAND);
                            this.FreeCustomData();
                        }
                    }
                    catch (Exception ex)
                    {
                        this.IEModule.DoError(this, ex);
                    }
                }
                finally
                {
                    // Always cleared, so any later release call returns false until the item is
                    // created again.
                    this.itemId = 0;
                    this.menuHandle = IntPtr.Zero;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns true when the id belongs to this item; only in that case is eventObject released
        /// with ReleaseComObject, otherwise the caller keeps it.
        /// </summary>
        internal override bool DoOnClick(uint itemId, object eventObject)
        {
            bool bResult = false;
            // A re-entrant call returns false and leaves eventObject unreleased.
            if (!inUse)
            {
                this.inUse = true;
                try
                {
                    try
                    {
                        if (this.menuItemsList.ContainsKey(itemId))
                        {
                            bResult = true;
                            object obj = this.menuItemsList[itemId];
                            // The stored value must be this same item for OnClick to run, but a
                            // matching id alone already makes the call return true.
                            if (obj.Equals(this))
                                {
                                    if (this.OnClick != null)
                                        this.OnClick(this, eventObject);
                                }
                        }
                    }
                    catch (Exception ex)
                    {
                        this.IEModule.DoError(this, ADXIEExternalException.Wrap(ex));
                    }
                }
                finally
                {
                    this.inUse = false;
                    if (eventObject != null)
                        if (bResult)
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(eventObject);
                }
            }
            return bResult;
        }
        /// <summary>
        /// Raises OnClick without checking any id. Unless the item is in use, a non-null
        /// eventObject is always released afterwards.
        /// </summary>
        internal void DoShortcutClick(object eventObject)
        {
            if (!inUse)
            {
                this.inUse = true;
                try
                {
                    try
                    {
                        if (this.OnClick != null)
                            this.OnClick(this, eventObject);
                    }
                    catch (Exception ex)
                    {
                        this.IEModule.DoError(this, ADXIEExternalException.Wrap(ex));
                    }
                }
                finally
                {
                    this.inUse = false;
                    if (eventObject != null)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(eventObject);
                }
            }
        }
        /// <summary>
        /// Returns 0 before creation and after release, because DoReleaseMenuItem resets the id.
        /// </summary>
        internal override short GetItemId() { return this.itemId; }
        internal override IntPtr GetHMenu() { return this.menuHandle; }
        /// <summary>
        /// Checks for null because it may be called before menuItemsList has been created.
        /// </summary>
        internal override void ClearCommands()
        {
            if (this.menuItemsList != null)
                this.menuItemsList.Clear();
        }
        #endregion
    }
}
