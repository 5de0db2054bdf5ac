/*
 * Builds a submenu entry inside an IE context menu and tears it down again. DoCreateMenuItem
 * creates a Win32 popup menu, fills it through the recursive ProcessMenuItems, and inserts it into
 * the host menu with an unmanaged CustomMenuData block attached. Along the way it records leaf
 * command ids in menuItemsList and submenu handles in submenuHandlesList. Later, DoOnClick uses
 * menuItemsList to route a chosen command id to its item, and IsPopupHandleValid uses
 * submenuHandlesList to recognise this item's popups. DoReleaseMenuItem undoes the insertion only
 * when given the same host menu handle that the successful create call stored.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace ObroVik.IE
{
	/// <summary>
	/// To create a popup menu item within the IE context menu, use the ADXIEContextMenuPopupItem object.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	[Designer(typeof(ADXIEContextMenuPopupItemDesigner))]
	[ComVisible(false)]
	public sealed class ADXIEContextMenuPopupItem : ADXIECustomContextMenuCommandItem
	{
		#region Fields

		private bool disposed;
		private ADXIEMenuItemCollection menuItems;
		/// <summary>
		/// Command id of the popup entry in the host menu, truncated to Int16; it is zero while
		/// nothing is inserted, and DoReleaseMenuItem removes the entry only when it is positive.
		/// </summary>
		private Int16 itemId;
		/// <summary>
		/// Maps the wID of every visible leaf item, at any depth, to its item object;
		/// DoCreateMenuItem clears it on each run.
		/// </summary>
		private SortedList menuItemsList;
		/// <summary>
		/// Maps popup handles (as int) to the object owning each popup, including this item's own
		/// ctxLocal.
		/// </summary>
		private SortedList submenuHandlesList;
		/// <summary>
		/// Reentrancy guard for DoOnClick; a nested call returns false without dispatching.
		/// </summary>
		private bool inUse;
		private String caption = String.Empty;
		private Boolean enabled = true;
	    /// <summary>
	    /// Popup menu created by this item; it is destroyed on failed creation or on release.
	    /// </summary>
	    private IntPtr ctxLocal = IntPtr.Zero;
	    private IntPtr menuHandle = IntPtr.Zero;
		private String description = String.Empty;
		/// <summary>
		/// Copied into lpCustomData with StructureToPtr, so later changes to mdata do not reach the
		/// menu until it is copied again.
		/// </summary>
		private CustomMenuData mdata = new CustomMenuData();
		IntPtr lpCustomData = IntPtr.Zero;

		#endregion Fields 

		#region Events

		/// <summary>
		/// Occurs before an ADXIEContextMenuPopupItem instance is about to create an IE menu item.
		/// </summary>
        [Description("")]
        public event ADXIECreateMenuItem_EventHandler OnCreateMenuItem;

		#endregion Events 

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the ADXIEContextMenuPopupItem class using the specified container.
		/// </summary>
		public ADXIEContextMenuPopupItem(System.ComponentModel.IContainer container)
		{
			// Required for Windows.Forms Class Composition Designer support
			container.Add(this);

			// Required by the Designer
			InitializeComponent();
		}
	
		/// <summary>
		/// Initializes a new instance of the ADXIEContextMenuPopupItem class.
		/// </summary>
		public ADXIEContextMenuPopupItem()
		{
			// Required by the Designer
			InitializeComponent();
		}

		#endregion Constructors 
	
		#region properties

		/// <summary>
        /// The caption of the context menu item created by the 
        /// ADXIEContextMenuCommandItem.
		/// </summary>
		[Browsable(true)]
		[DefaultValue("")]
        [Description(" The caption of the context menu item created by the ADXIEContextMenuCommandItem.")]
		public String Caption
		{
			get{lock(this){return caption;}}
			// Null or empty values are ignored, so the caption cannot be cleared once it is set.
			set{lock(this){if (!String.IsNullOrEmpty(value)) {caption = value;}}}
		}

		/// <summary>
		/// The description of the context menu item created by the ADXIEContextMenuCommandItem.
		/// </summary>
		[DefaultValue("")]
		[Browsable(true)]
		[Description(".")]
		public String Description
		{
			get{lock(this){return description;}}
			set{lock(this){description = value;}}
		}

		/// <summary>
		/// If True, enables the context menu item created by the ADXIEContextMenuCommandItem; 
		/// otherwise, it disables the context menu item created by the ADXIEContextMenuCommandItem.
		/// </summary>
		[DefaultValue(true)]
		[Localizable(true)]
        [Description("")]
		[Browsable(true)]                
		public Boolean Enabled
		{
			get{lock(this){return enabled;}}
			set{lock(this){enabled = value;}}
		}

		/// <summary>
		/// The Items collection contains the menu items displaying when the context menu item is chosen.
		/// </summary>
		[Description("Menu items in the IE context menu.")]
		[Editor(typeof(ADXIEMenuItemsCollectionEditor),typeof(UITypeEditor))]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverter(typeof(ADXIEMenuItemsCollectionConverter))]
		public ADXIEMenuItemCollection Items
		{
			get{lock(this){return menuItems;}}
			set{lock(this){menuItems = value;}}
		}

		#endregion properties

		#region Private methods

		/// <summary>
		/// Required for Windows.Forms Class Composition Designer support
		/// </summary>
		private void InitializeComponent()
		{
			menuItemsList = new SortedList();
			submenuHandlesList = new SortedList();
			menuItems = new ADXIEMenuItemCollection(this);
		}

		/// <summary>
		/// Frees the CustomMenuData block and the description string, and zeroes both pointers so a
		/// second call does nothing.
		/// </summary>
		private void FreeCustomData()
		{
     		if (lpCustomData != IntPtr.Zero)
	    	{
		    	Marshal.FreeHGlobal(lpCustomData);
			    lpCustomData = IntPtr.Zero;
		  	}

		    if (mdata.lpszDescription != IntPtr.Zero)
		    {
			    Marshal.FreeHGlobal(mdata.lpszDescription);
			    mdata.lpszDescription = IntPtr.Zero;
		    }
		}

        /// <summary>
        /// A zero hMenu does nothing. nextId is a counter shared with sibling items: each visible
        /// item takes ++nextId, so ids stay unique across the whole context menu.
        /// </summary>
        internal override void DoCreateMenuItem(int hMenu, int defPosition, ADXIEMenuContexts currentContexts, ADXIEExtendedMenuContexts currentExtendedContexts, Point menuLocation, int ieversion, bool isthemed, ref UInt32 nextId)
		{
			if (hMenu != 0)
			{
				bool success = false;
				try
				{
					bool cancel = false;

					this.menuItemsList.Clear(); // clear the ids

					// New pos
					if (this.Position >= 0 && this.Position <= defPosition)
						defPosition = this.Position;

					// Handler exceptions are reported through DoError, and creation then continues
					// with the position and cancel values held before the failure.
					if (this.OnCreateMenuItem != null)
					{
						try
						{
							ADXIECreateMenuItemEventArgs e = new ADXIECreateMenuItemEventArgs((IntPtr)hMenu, defPosition, currentContexts, currentExtendedContexts, menuLocation, cancel);
							this.OnCreateMenuItem(this, e);
							defPosition = e.Position;
							cancel = e.Cancel;
						}
						catch (Exception ex)
						{
							IEModule.DoError(this, ADXIEExternalException.Wrap(ex));
						}
					}

					if (!cancel && this.Visible)
					{
						Win32.MENUITEMINFO mii = new Win32.MENUITEMINFO();
						mii.cbSize = (UInt32)Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
						// For example, if nextId is 100 on entry, the popup entry gets 101 and its
						// first visible child gets 102.
						mii.wID = ++nextId;
						// MIIM_STATE | MIIM_ID | MIIM_SUBMENU | MIIM_STRING | MIIM_FTYPE
						mii.fMask = 0x147;

						if (ieversion >= 8)
						{
							mii.fType |= Win32.MFT_OWNERDRAW;
						}
						else
						{
							// Classic
							mii.fType &= ~(Win32.MFT_OWNERDRAW);
						}

						int pos;
						ADXIECustomMenuItem ci = null;
						Win32.MENUITEMINFO minfo = new Win32.MENUITEMINFO();

                        // Registering the new handle here lets IsPopupHandleValid recognise it as
                        // soon as the popup exists.
                        this.ctxLocal = Win32.CreatePopupMenu();
                        this.submenuHandlesList[this.ctxLocal.ToInt32()] = this;

						for (int j = 0; j < this.Items.Count; j++)
						{
							ci = this.Items[j];
                            // The default slot is the index; a Position is used only when it lies
                            // between 0 and that index, so with j = 3, Position 1 gives slot 1,
                            // while Position 5 or -1 keeps slot 3. The same rule applies to the
                            // popup itself against defPosition.
                            pos = j;
							//pos
							if (ci.Position >= 0 && ci.Position <= pos)
								pos = ci.Position;

							if (ci.Visible)
							{
								// For a parent item, its child popup is filled recursively before
								// the parent is inserted, so the child handles are complete when
								// they are attached.
								minfo = ci.GetMenuItemInfo(++ nextId);
								if (ci.IsParent)
								{
									ProcessMenuItems(ci, minfo, ref nextId);
									this.submenuHandlesList[minfo.hSubMenu.ToInt32()] = ci;
								}
								else
								{
									this.menuItemsList[minfo.wID] = ci;
								}

								// The true argument makes pos a zero-based position, not a command
								// id.
								Win32.InsertMenuItem(ctxLocal, (UInt32)pos, true, ref minfo);
							}
						}

						mii.hSubMenu = this.ctxLocal;

						// The block holds pointers to the caption and description strings and is
						// attached as dwItemData through the MIIM_DATA flag; FreeCustomData
						// releases it.
						lpCustomData = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(CustomMenuData)));

						if (lpCustomData != IntPtr.Zero)
						{
							mii.fMask |= Win32.MIIM_DATA;
							mii.dwItemData = lpCustomData;

							if (!String.IsNullOrEmpty(this.Caption))
							{
								mii.dwTypeData = Marshal.StringToHGlobalAuto(this.caption);
								mdata.lpszText = mii.dwTypeData;
								// cch is the character count of the caption, not counting the
								// terminator.
								mii.cch = (UInt32)this.caption.Length;
							}

							if (!string.IsNullOrEmpty(this.Description))
							{
								mdata.lpszDescription = Marshal.StringToHGlobalAuto(this.Description);
							}
							else
							{
								mdata.lpszDescription = IntPtr.Zero;
							}

							Marshal.StructureToPtr(mdata, mii.dwItemData, false);
						}

						if (this.enabled)
						{
							mii.fState &= ~(Win32.MFS_GRAYED|Win32.MFS_DISABLED);
						}
						else
						{
							mii.fState |= Win32.MFS_GRAYED | Win32.MFS_DISABLED;
						}

						// Only a successful insertion records itemId and menuHandle;
						// DoReleaseMenuItem needs both to find and remove the entry.
						if (Win32.InsertMenuItem((IntPtr)hMenu, (UInt32)defPosition, true, ref mii))
						{
							itemId = (Int16)mii.wID;
							this.menuHandle = (IntPtr)hMenu;
							success = true;
						}
					}
				}
				catch (Exception ex)
				{
					IEModule.DoError(this, ex);
				}
				finally
				{
                    // If creation failed at any point, the popup built above is destroyed so no
                    // menu handle is left behind.
                    if (!success)
                    {
                        if (this.ctxLocal != IntPtr.Zero) 
                        {
                            Win32.DestroyMenu(this.ctxLocal);
                            this.ctxLocal = IntPtr.Zero;
                        }
                    }
				}
			}
		}

		/// <summary>
		/// Mirrors the top-level loop for one nested level. It inserts into parentInfo.hSubMenu and
		/// recurses once per level of nesting, registering leaves and popups in the same two lists.
		/// </summary>
		private void ProcessMenuItems(ADXIECustomMenuItem parent, Win32.MENUITEMINFO parentInfo, ref UInt32 nextId)
		{
			int pos;
			ADXIECustomMenuItem ci;
			Win32.MENUITEMINFO minfo = new Win32.MENUITEMINFO();
			for (int i = 0; i < parent.GetItems().Count; i++)
			{
				ci = parent.GetItems()[i];
                pos = i;
				//pos
				if (ci.Position >= 0 && ci.Position <= pos)
					pos = ci.Position;
				if (ci.Visible)
				{
					minfo = ci.GetMenuItemInfo(++ nextId);
					if (ci.IsParent)
					{
						ProcessMenuItems(ci, minfo, ref nextId);
						this.submenuHandlesList[minfo.hSubMenu.ToInt32()] = ci;
					}
					else
						this.menuItemsList[minfo.wID] = ci;

					Win32.InsertMenuItem(parentInfo.hSubMenu, (UInt32)pos, true, ref minfo);
				}
			}
		}

		#endregion Private methods 

		#region Protected methods

		/// <summary>
		/// Releases the unmanaged resources used by the ADXIEContextMenuPopupItem object and optionally releases the managed resources.
		/// </summary>
		/// <param name="disposing">true to release all resources, both managed and unmanaged, or false to release only unmanaged resources.</param>
		protected override void Dispose( bool disposing )
		{
			// The disposed flag makes repeated calls skip detaching from the collection and
			// disposing the child items, while base.Dispose still runs every time.
			if(disposing && !this.disposed)
			{
				this.disposed = true;
				if (this.Collection != null)
				{
                    this.Collection.Remove(this);
				}
				if (this.menuItems != null)
				{
					this.menuItems.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion  Protected methods 


		#region Internal methods

		internal override bool IsPopupHandleValid(int hPopup)
	    {
			// True only for handles registered during the latest DoCreateMenuItem, up to the next
			// release.
			return submenuHandlesList != null && submenuHandlesList.ContainsKey(hPopup);
	    }

	    /// <summary>
	    /// Returns true when lpHMenu is the menu this item was inserted into, even if the removal
	    /// throws. The finally block resets itemId, ctxLocal and menuHandle so that a second call
	    /// returns false.
	    /// </summary>
	    internal override bool DoReleaseMenuItem(int lpHMenu, ADXIEMenuContexts currentContexts, ADXIEExtendedMenuContexts currentExtendedContexts)
	    {
            if ((lpHMenu != 0) && (this.menuHandle != IntPtr.Zero) && (lpHMenu == this.menuHandle.ToInt32()))
	        {
	            try
	            {
	                if (itemId > 0)
	                {
	                    // MF_BYCOMMAND makes RemoveMenu look the entry up by itemId rather than by
	                    // position.
	                    Win32.RemoveMenu((IntPtr) lpHMenu, (uint) itemId, Win32.MF_BYCOMMAND);
	                    if (this.ctxLocal != IntPtr.Zero) 
                            Win32.DestroyMenu(ctxLocal);
	                    submenuHandlesList.Clear();

				        // Free unmanaged data
				        FreeCustomData();
	                }
	            }
	            catch (Exception ex)
	            {
					IEModule.DoError(this, ex);
	            }
	            finally // always
					{
						this.itemId = 0;
                        this.ctxLocal = IntPtr.Zero;
						this.menuHandle = IntPtr.Zero;
	                }
	            return true;
	        }
			return false;
	    }

		#endregion Internal methods 

        #region Internal methods to implement an interface

        internal override ADXIEMenuItemCollection GetItems()
        {
            return menuItems;
        }

        internal override string GetText()
        {
            return caption;
        }

        internal override string GetDescription()
        {
            return description;
        }

        internal override bool GetEnabled()
        {
            return enabled;
        }

        internal override MenuItemTypes GetItemType()
        {
            return MenuItemTypes.mitSubmenu;
        }
        #endregion

        #region Internal methods

        /// <summary>
        /// Returns true only when itemId belongs to a leaf of this popup; only in that case is the
        /// COM eventObject released here, so unprocessed objects stay with the caller.
        /// </summary>
        internal override bool DoOnClick(UInt32 itemId, object eventObject)
        {
			bool processed = false;

			if (!inUse)
			{
				inUse = true;

				try
				{
					if (this.menuItemsList.ContainsKey(itemId))
					{
						processed = true;
						object item = this.menuItemsList[itemId];
						if (item is ADXIEMenuItem)
						{
							(item as ADXIEMenuItem).DoOnClick(eventObject);
						}
					}
				}
				catch (Exception ex)
				{
					IEModule.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					inUse = false;
					if (eventObject != null)
					{
						if (processed)
							Marshal.ReleaseComObject(eventObject);
					}
				}
			}
			return processed;
        }

		internal override Int16 GetItemId()
		{
			return itemId;
		}

	    internal override IntPtr GetHMenu()
		{
            return this.menuHandle;
		}

		/// <summary>
		/// Drops the recorded command ids, so DoOnClick returns false until the next
		/// DoCreateMenuItem.
		/// </summary>
		internal override void ClearCommands()
		{
			if (this.menuItemsList != null)
				this.menuItemsList.Clear();
		}

		#endregion Internal methods 
	}
}
