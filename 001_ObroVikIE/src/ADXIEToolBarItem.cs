/*
 * Holds the design-time settings of one IE toolbar: its type name, menu and help texts, title,
 * startup, position and gripper options. Every property only stores or returns a field under
 * lock(this), and none of them sends anything to a window. An owning ADXIEToolBarCollection
 * attaches the item through SetCollection, which also records the collection's Owner as the
 * module. A toolbar object is handed in through SetToolBarObj and read back through ToolBarObj.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using Microsoft.Win32;

namespace ObroVik.IE
{
	/// <summary>
	/// Sealed, hidden from the toolbox and from COM, and edited in the designer through
	/// ADXIEToolBarItemDesigner.
	/// </summary>
	[DesignTimeVisible(false)]
	[ComVisible(false)]
	[ToolboxItem(false)]
	[Designer(typeof(ADXIEToolBarItemDesigner))]
	public sealed class ADXIEToolBarItem : System.ComponentModel.Component
	{
		/// <summary>
		/// Guards Dispose so the item leaves its collection only once.
		/// </summary>
		private bool disposed;
		private ADXIEToolBarCollection collection;
		/// <summary>
		/// Copied from the collection's Owner by SetCollection.
		/// </summary>
		private ADXIEModule module;
        /// <summary>
        /// Null until SetToolBarObj is called.
        /// </summary>
        private ADXIEToolbar toolbarObj;
        private bool loadAtStartup;
        private ADXIEToolBarPosition position;
        private bool noGripper;
        /// <summary>
        /// String fields start empty rather than null, which matches their DefaultValue("")
        /// attributes.
        /// </summary>
        private string toolbarType = String.Empty;
        private string title = String.Empty;
        private string helpText = String.Empty;
		private string menuText = String.Empty;

        public ADXIEToolBarItem (IContainer container)
        {
            container.Add(this);
            InitializeComponent();
        }

        public ADXIEToolBarItem ()
        {
            InitializeComponent();
        }

        ///<summary>
        /// Releases the unmanaged resources used by the ADXIEToolBarItem and optionally releases the managed resources.
        ///</summary>
		protected override void Dispose(bool disposing) 
		{
			// Only the first managed dispose removes the item from its collection; other calls go
			// straight to the base.
			if (disposing && !disposed)
			{
				disposed = true;
                if (collection != null)
                {
                    collection.Remove(this);
                }
            }
			base.Dispose(disposing);
		}

        private void InitializeComponent ()
        {}

		/// <summary>
		/// The converter and editor let the designer pick the toolbar type; the setter stores any
		/// string without checking it.
		/// </summary>
		[Browsable(true)]
		[DefaultValue("")]
		[Category("Add-in Express IE ToolBar")]
		[Description("The type name of the toolbar.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[TypeConverter(typeof(ADXIEForCheckingPurposesConverter))]
		[Editor(typeof(ADXIEItemTypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public string ToolBarType
		{
			get
			{ 
				lock(this)
				{
					return toolbarType;
				}
			}
			set
			{ 
				lock(this)
				{
					toolbarType = value;
				}
			}
		}

		[Browsable(true)]
		[DefaultValue("")]
		[Category("Add-in Express IE ToolBar")]
		[Description("Returns or sets the help string which is shown in the status bar when the user selects the menu item associated with the toolbar.")]
		public string HelpText
		{
			get { 
				lock(this)
				{
					return helpText;
				}
			}
			set { 
				lock(this)
				{
						helpText = value;
				}
			}
		}

		[Browsable(true)]
		[DefaultValue("")]
		[Category("Add-in Express IE ToolBar")]
		[Description("The text of the menu item associated with the toolbar. See menu View | Toolbars | %ToolbarItem.MenuText%.")]
		public string MenuText
		{
			get
			{ 
				lock(this)
				{
					return menuText;
				}
			}
			set
			{ 
				lock(this)
				{
					menuText = value;
				}
			}
		}

		[Browsable(true)]
		[DefaultValue("")]
		[Category("Add-in Express IE ToolBar")]
        [Description("The title of the toolbar. If the value of this property is a non-empty string, the string is shown at the left of the toolbar control. ")]
        public string Title
        {
            get
            {
                lock (this)
                {
                    return title;
                }
            }
            set
            {
                lock (this)
                {
                    title = value;
                }
            }
        }

		[Browsable(true)]
		[DefaultValue(false)]
		[Category("Add-in Express IE ToolBar")]
        [Description("If true, the toolbar is shown when IE starts. The user shows or hides the toolbar in the View | Toolbars | %ToolbarItem.MenuText% menu.")]
        public bool LoadAtStartup
        {
            get
            {
                lock (this)
                {
                    return loadAtStartup;
                }
            }
            set
            {
                lock (this)
                {
                    loadAtStartup = value;
                }
            }
        }

		[Browsable(true)]
		[DefaultValue(ADXIEToolBarPosition.tbpDefault)]
		[Category("Add-in Express IE ToolBar")]
		[Description(" The position of the toolbar.")]
		[TypeConverter(typeof(ADXIEToolBarPositionConvertor))]
		public ADXIEToolBarPosition Position
		{
			get
			{ 
				lock(this)
				{
					return position;
				}
			}
			set
			{ 
				lock(this)
				{
					position = value;
				}
			}
		}

		[Browsable(true)]
		[DefaultValue(false)]
		[Category("Add-in Express IE ToolBar")]
		[Description(" If true, no gripper is shown. The gripper is used to indicate that the toolbar can be 'gripped' and moved by the user.")]
		public bool NoGripper
		{
			get
			{ 
				lock(this)
				{
					return noGripper;
				}
			}
			set
			{ 
				lock(this)
				{
					noGripper = value;
				}
			}
        }

		[Browsable(false)]
        public ADXIEToolbar ToolBarObj
        {
            get
            {
                lock (this)
                {
                    return this.toolbarObj;
                }
            }
        }

        [Browsable(false)]
        public ADXIEToolBarCollection Collection
        {
            get
            {
                lock (this)
                {
                    return collection;
                }
            }
        }

        /// <summary>
        /// A null collection detaches the item but keeps the previously recorded module.
        /// </summary>
        internal void SetCollection(ADXIEToolBarCollection collection)
        {
            this.collection = collection;
            if (collection != null)
                this.module = collection.Owner;
        }
        /// <summary>
        /// Stores the object that the ToolBarObj property returns.
        /// </summary>
        internal void SetToolBarObj(ADXIEToolbar bar)
        {
            this.toolbarObj = bar;
        }
    }
}
