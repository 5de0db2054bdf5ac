using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
    /// <summary>
    /// To create a popup menu item, use the ADXIEPopupMenuItem object.
    /// </summary>
    [DesignTimeVisible(false)]
    [ComVisible(false)]
    [Designer(typeof(ADXIEPopupMenuItemDesigner))]
    [ToolboxItem(false)]
    public sealed class ADXIEPopupMenuItem : ADXIECustomMenuItem
    {
        /// <summary>
        /// Set once by the first disposing call so a second Dispose neither removes the item from
        /// its collection twice nor disposes the child items again.
        /// </summary>
        private bool disposed;
        private ADXIEMenuItemCollection menuItems;
        private Int16 itemId;
        private String caption = String.Empty;
        private Boolean enabled = true;
        private String description = String.Empty;
        private CustomMenuData mdata = new CustomMenuData();
        private IntPtr lpCustomData = IntPtr.Zero;

        /// <summary>
        /// Initializes a new instance of the ADXIEPopupMenuItem class using the specified container.
        /// </summary>
        public ADXIEPopupMenuItem(System.ComponentModel.IContainer container)
        {
            // Required for Windows.Forms Class Composition Designer support
            container.Add(this);

            // Required by the Designer
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of the ADXIEPopupMenuItem class.
        /// </summary>
        public ADXIEPopupMenuItem()
        {
            // Required by the Designer
            InitializeComponent();
        }

        /// <summary>
        /// Releases the unmanaged resources used by the ADXIEPopupMenuItem object and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release all resources, both managed and unmanaged, or false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // Managed cleanup runs only when disposing; a finalizer-style call with false skips
            // straight to the base class.
            if (disposing && !this.disposed)
            {
                this.disposed = true;

                // Detach from the owning collection first, so the parent never keeps a reference
                // to an item whose children are already disposed.
                if (Collection != null)
                {
                    Collection.Remove(this);
                }

                if (menuItems != null)
                {
                    menuItems.Dispose();
                }

                // Free unmanaged data                          
                FreeCustomData();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Required for Windows.Forms Class Composition Designer support
        /// </summary>
        private void InitializeComponent()
        {
            menuItems = new ADXIEMenuItemCollection(this);
        }

        #region properties

        /// <summary>
        /// The caption of the popup menu item.
        /// </summary>
        [DefaultValue("")]
        [Browsable(true)]
        [Description("")]
        [Localizable(true)]
        public String Caption
        {
            get
            {
                lock (this)
                {
                    return caption;
                }
            }
            set
            {
                lock (this)
                {
                    caption = value;
                }
            }
        }

        /// <summary>
        /// The description of the popup menu item.
        /// </summary>
        [Browsable(true)]
        [Description("")]
        [DefaultValue("")]
        [Localizable(true)]
        public String Description
        {
            get
            {
                lock (this)
                {
                    return description;
                }
            }
            set
            {
                lock (this)
                {
                    description = value;
                }
            }
        }

        /// <summary>
        /// If True, enables the popup menu item; otherwise, it disables the popup menu item.
        /// </summary>
        [Localizable(true)]
        [Description("")]
        [Browsable(true)]
        [DefaultValue(true)]
        public Boolean Enabled
        {
            get
            {
                lock (this)
                {
                    return enabled;
                }
            }
            set
            {
                lock (this)
                {
                    enabled = value;
                }
            }
        }

        /// <summary>
        /// The Items collection contains the menu items displaying when the popup menu item is chosen.
        /// </summary>
        [Browsable(false)]
        [Description("Menu items in the IE popup menu.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [TypeConverter(typeof(ADXIEMenuItemsCollectionConverter))]
        [Editor(typeof(ADXIEMenuItemsCollectionEditor), typeof(UITypeEditor))]
        public ADXIEMenuItemCollection Items
        {
            get
            {
                lock (this)
                {
                    return menuItems;
                }
            }
            set
            {
                lock (this)
                {
                    menuItems = value;
                }
            }
        }
        #endregion //properties

        internal override string GetCaption()
        {
            return caption;
        }

        internal override string GetDescription()
        {
            return description;
        }

        internal override ADXIEMenuItemCollection GetItems()
        {
            return menuItems;
        }

        internal override bool GetEnabled()
        {
            return enabled;
        }

        internal override short GetItemId()
        {
            return this.itemId;
        }

        #region Menu handling

        /// <summary>
        /// Both buffers come from AllocHGlobal or StringToHGlobalAuto, so FreeHGlobal is the
        /// matching release. Each pointer is zeroed after freeing so a second call, from Dispose or
        /// a rebuild, frees nothing twice.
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
        /// Builds the native description of this item as a submenu entry. The id passed in becomes
        /// the item's id, truncated to 16 bits, so an id of 70000 is stored as 4464.
        /// </summary>
        internal override Win32.MENUITEMINFO GetMenuItemInfo(UInt32 id)
        {
            itemId = (Int16)id;
            Win32.MENUITEMINFO minfo = base.GetMenuItemInfo(id);

            // Free unmanaged data   
            FreeCustomData();

            // Classic
            minfo.fType &= ~(Win32.MFT_OWNERDRAW);

            // Each call creates a fresh, empty popup; the caller fills it with the child items
            // through hSubMenu.
            minfo.hSubMenu = Win32.CreatePopupMenu();

            // MIIM_STATE | MIIM_ID | MIIM_SUBMENU | MIIM_STRING | MIIM_FTYPE
            minfo.fMask = 0x147;

            lpCustomData = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(CustomMenuData)));

            // If the allocation yields no block, the item is still returned with its state and
            // submenu, but without item data or caption text.
            if (lpCustomData != IntPtr.Zero)
            {
                minfo.fMask |= Win32.MIIM_DATA;
                minfo.dwItemData = lpCustomData;

                // An empty caption leaves dwTypeData and cch at whatever the base call filled in;
                // cch counts characters, so "Tools" gives 5.
                if (!String.IsNullOrEmpty(Caption))
                {
                    minfo.dwTypeData = Marshal.StringToHGlobalAuto(Caption);
                    mdata.lpszText = minfo.dwTypeData;
                    minfo.cch = (UInt32)Caption.Length;
                }

                if (!String.IsNullOrEmpty(Description))
                {
                    // The text pointer is kept in dwTypeData and in the item data, but only the
                    // description buffer is released by FreeCustomData.
                    mdata.lpszDescription = Marshal.StringToHGlobalAuto(Description);
                }

                else
                {
                    mdata.lpszDescription = IntPtr.Zero;
                }

                // Copies the managed struct into the block that dwItemData points to. false means
                // the old contents of the fresh block are not treated as a structure to release.
                Marshal.StructureToPtr(mdata, minfo.dwItemData, false);
            }

            // Grayed and disabled are always set or cleared together, whatever the base call left
            // in fState.
            if (Enabled)
            {
                minfo.fState &= ~(Win32.MFS_GRAYED | Win32.MFS_DISABLED);
            }
            else
            {
                minfo.fState |= Win32.MFS_GRAYED | Win32.MFS_DISABLED;
            }

            return minfo;
        }
        #endregion

    }
}
