using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
    /// <summary>
    ///  ADXIEMenuItem represents the Menu Item entry in Add-in Express Internet Explorer Add-in.
    ///  Add-in Express Internet Explorer Item lets you have some menu items within your Add-in Express Internet Explorer Add-in.
    /// </summary>		
    [ToolboxItem(false),
    DesignTimeVisible(false),
    ComVisible(false), 
    DesignerAttribute(typeof(ADXIEMenuItemDesigner))]
    public sealed class ADXIEMenuItem : ADXIECustomMenuItem
    {
        #region Private data
        /// <summary>
        /// Set once the disposing path has run, so a second Dispose call does not remove the item
        /// from its collection again or free the unmanaged blocks twice.
        /// </summary>
        private bool disposed;
        private string caption = string.Empty;
        private bool enabled = true;
        private bool checked_ = false;
        private bool radioCheck = false;
        private Shortcut shortcut = Shortcut.None;
        private bool showShortcut = true;
        private string description = string.Empty;
        private short itemId = 0;
        /// <summary>
        /// Copied into the unmanaged block at lpCustomData on each GetMenuItemInfo call; its string
        /// pointers are set there as well.
        /// </summary>
        private CustomMenuData mdata = new CustomMenuData();
        /// <summary>
        /// Unmanaged block whose address is handed to the menu as item data; it belongs to this
        /// item and is freed before each rebuild and on Dispose.
        /// </summary>
        private IntPtr lpCustomData = IntPtr.Zero;
        #endregion
        #region Constructors
        /// <summary>
        /// Creates an instance of the ADXIEMenuItem class. Use this constructor if you use the Visual Studio Component Designer
        /// supplied by Add-in Express to create a menu item.
        /// </summary>
        /// <param name="container">This parameter is used by Visual Studio to add the component to a container.
        /// You do not need to provide a value for this parameter in your code; Visual Studio does this automatically at deign time. 
        /// More detailed information can be found at http://msdn.microsoft.com/vstudio/ and by searching for "addinitializingllcomponents".</param>		
        public ADXIEMenuItem(System.ComponentModel.IContainer container) : this()
        {
            container.Add(this);
        }

        /// <summary>
        /// Creates a new instance of the ADXIEMenuItem class.
        /// </summary>		
        public ADXIEMenuItem()
        {
            //Required by designer
            InitializeComponent();
        }
        #endregion
        #region Dispose
        /// <summary>
        ///  Release all resources used by the component
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Cleanup happens only on an explicit Dispose; a finalizer-driven call (disposing
            // false) skips it and leaves the collection and the unmanaged blocks untouched.
            if (disposing && !disposed) 
            {
                // The flag is raised before Remove so that a Remove which disposes the item again
                // finds it already set and returns at once.
                this.disposed = true;
                if (this.Collection != null)
                    this.Collection.Remove(this);
                // Releases the unmanaged data block and description string held for the most
                // recent menu build.
                FreeCustomData();
            }
            base.Dispose( disposing );
        }
        #endregion
        #region InitializeComponent
        private void InitializeComponent()
        {
        }
        #endregion		
        #region Properties	  
        /// <summary>
        /// Gets or sets caption of Add-in Express Menu Item  
        /// </summary>
        /// <value>Returns or sets the caption of the menu item</value>
        [Browsable(true), 
        DefaultValue(""),
        Localizable(true),
        Description("")]
        public string Caption
        {
            get
            {
                lock(this)
                    return caption;		
            }
            set
            {
                lock(this)
                    caption = value;		
            }
        }
        /// <summary>
        /// Gets or sets description of Add-in Express Menu Item  
        /// </summary>
        /// <value>Returns or sets the description string which is shown in the status bar when the user selects the menu item</value>
        [Browsable(true), 
        DefaultValue(""),
        Localizable(true),
        Description("")]	
        public string Description		 
        {
            get
            {
                lock(this)
                    return description;		
            }
            set
            {
                lock(this)
                    description = value;		
            }
        }
        /// <summary>
        /// Returns or sets a value indicating whether Add-in Express Menu Item is checked or not  
        /// </summary>
        /// <value>True if Add-in Express Menu Item can be checked; otherwise false</value>
        [Browsable(true),
        DefaultValue(false),
        Description("")]
        public bool Checked 
        {
            get
            {
                lock(this)
                    return checked_;		
            }
            set
            {
                lock(this)
                    checked_ = value;		
            }
        }
        /// <summary>
        /// Returns or sets a value indicating whether Add-in Express Menu Item is enabled or not  
        /// </summary>
        /// <value>True if Add-in Express Menu Item is enabled; otherwise false</value>
        [Browsable(true),
        DefaultValue(true),
        Localizable(true),
        Description("")]
        public bool Enabled
        {
            get
            {
                lock(this)
                    return enabled;		
            }
            set
            {
                lock(this)
                    enabled = value;		
            }
        }		
        /// <summary>
        /// Returns or sets a value indicating whether the Add-in Express Menu Item uses a radio mark for checking or a check mark.        
        /// </summary>
        /// <value>True if the Add-in Express Menu Item uses a radio mark for checking; otherwise false</value>
        [Browsable(true),
        DefaultValue(false),
        Description("")]
        public bool RadioCheck
        {
            get
            {
                lock(this)
                    return radioCheck;		
            }
            set
            {
                lock(this)
                    radioCheck = value;		
            }
        }
        /// <summary>
        /// Returns or sets the shortcut associated with Add-in Express Menu Item 
        /// </summary>
        /// <returns>The System.Windows.Forms.Shortcut value associated with the Add-in Express Menu Item.
        /// The default value is Shortcut.None.</returns>
        [Browsable(true),
        DefaultValue(Shortcut.None),
        Localizable(true),
        Description("")]
        public Shortcut Shortcut	
        {
            get
            {
                lock(this)
                    return shortcut;		
            }
            set
            {
                lock(this)
                    shortcut = value;		
            }
        }
        /// <summary>
        /// Returns or sets a value indicating whether to display the shortcut with the menu item
        /// </summary>
        /// <value>True if shortcut is to be displayed; otherwise false</value>
        [Browsable(true),
        DefaultValue(true),
        Localizable(true),
        Description("")]
        public bool ShowShortcut
        {
            get
            {
                lock(this)
                    return showShortcut;		
            }
            set
            {
                lock(this)
                    showShortcut = value;		
            }
        }
        #endregion
        #region internal methods
        /// <summary>
        /// These getters read the fields without taking the lock used by the public properties.
        /// </summary>
        internal override string GetCaption()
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
			
        internal override bool GetChecked()
        {
            return checked_;
        }

        internal override bool GetRadioCheck()
        {
            return radioCheck;
        }
			
        /// <summary>
        /// Gives an empty string for Shortcut.None; otherwise the Keys converter text for the same
        /// numeric value.
        /// </summary>
        internal override string GetShortcutText()
        {
            if (shortcut != Shortcut.None)
            {
                return System.ComponentModel.TypeDescriptor.GetConverter(typeof(System.Windows.Forms.Keys)).ConvertToString ((System.Windows.Forms.Keys)shortcut);
            }
            else
            {
                return string.Empty;
            }
        }

        internal override short GetItemId()
        {
            return itemId;
        }
        #endregion
        #region DoOnClick
        /// <summary>
        /// Use this event to perform necessary processing when the user clicks a custom Internet Explorer Add-in menu item
        /// </summary>
        [Description("Occurs when the user clicks the menu item.")]
        public event ADXIEMenuItemClick_EventHandler OnClick = null;
        /// <summary>
        /// Raises OnClick only when a handler is attached; with no subscribers the click is
        /// ignored.
        /// </summary>
        internal override void DoOnClick(object eventObject)
        {
            if (OnClick != null)
                OnClick(this, eventObject);
        }
        #endregion
        #region  COM Interfaces
        /// <summary>
        /// Each pointer is reset to zero after freeing, so a repeated call frees nothing twice.
        /// </summary>
        private void FreeCustomData()
        {
            if (lpCustomData != IntPtr.Zero)
            {
                Marshal.FreeHGlobal(lpCustomData); lpCustomData = IntPtr.Zero;
            }
            if (mdata.lpszDescription != IntPtr.Zero)
            {
                Marshal.FreeHGlobal(mdata.lpszDescription); mdata.lpszDescription = IntPtr.Zero;
            }
        }

        /// <summary>
        /// Builds the native menu item description and records the menu id, truncated to short, as
        /// the item id.
        /// </summary>
        internal override Win32.MENUITEMINFO GetMenuItemInfo(uint id)
        {
            itemId = (short) id;
            Win32.MENUITEMINFO mii = base.GetMenuItemInfo(id);
            // Frees the previous build's blocks before allocating new ones, so each rebuild
            // replaces rather than accumulates them.
            FreeCustomData();			
            mii.fType = mii.fType;
            // Replaces any mask set by the base class; MIIM_DATA is added below only when the data
            // block is allocated.
            mii.fMask = Win32.MIIM_STATE | Win32.MIIM_ID | Win32.MIIM_STRING | Win32.MIIM_FTYPE;
            if (this.RadioCheck)
                mii.fType |= Win32.MFT_RADIOCHECK;
            if (this.Checked)
                mii.fState |= Win32.MFS_CHECKED;
            else
                mii.fState = mii.fState;
            // Sized from the managed layout of CustomMenuData so StructureToPtr below fits into
            // it.
            lpCustomData = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(ObroVik.IE.CustomMenuData)));
            if (lpCustomData != IntPtr.Zero)
            {
                mii.fMask |= Win32.MIIM_DATA;
                mii.dwItemData = lpCustomData;
                // An empty or null caption leaves dwTypeData and lpszText as the base class set
                // them.
                if (caption != null && caption != string.Empty)
                {
                    // The tab character separates the caption from the shortcut text shown
                    // right-aligned in the menu, e.g. "Open" with Ctrl+O becomes "Open\tCtrl+O".
                    if (this.shortcut != Shortcut.None && this.showShortcut)
                    {
                        mii.dwTypeData = Marshal.StringToHGlobalAuto(this.caption + "\t" + System.ComponentModel.TypeDescriptor.GetConverter(typeof(System.Windows.Forms.Keys)).ConvertToString ((System.Windows.Forms.Keys)this.shortcut));
                    }
                    else	
                    {
                        mii.dwTypeData = Marshal.StringToHGlobalAuto(this.caption);
                    }
			
                    mdata.lpszText = mii.dwTypeData;
                    // The length counts the caption only, not the tab and shortcut text appended
                    // to the string.
                    mii.cch = (uint) caption.Length;
                }
                if (description != null && description != string.Empty)
                {
                    mdata.lpszDescription = Marshal.StringToHGlobalAuto(this.description);
                }
                else	
                {
                    mdata.lpszDescription = IntPtr.Zero;
                }
                // The last argument releases whatever the block held before; the block is newly
                // allocated here.
                Marshal.StructureToPtr(mdata, mii.dwItemData, true);
            }
            // Disabled items get both the disabled and the grayed state bits.
            if (this.Enabled)
                mii.fState = mii.fState;
            else
                mii.fState |= Win32.MFS_DISABLED | Win32.MFS_GRAYED;
            return mii;
        }
        #endregion        
    }
}
