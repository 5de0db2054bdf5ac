using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

namespace ObroVik.IE{
	/// <summary>
	/// Represents implementation of a custom IE context menu command item.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false), System.Runtime.InteropServices.ComVisible(false)]
	public class ADXIECustomContextMenuCommandItem : System.ComponentModel.Component, IMenuItem
	{
		private bool disposed;
		private ADXIEContextMenuCommandCollection collection;
		private ADXIEModule module;
		private ADXIEMenuContexts contexts;
		private ADXIEExtendedMenuContexts extendedContexts;
		private Win32.SIZE rgPopupCheckSize;
		private Win32.SIZE rgPopupTextSize;
		private Win32.SIZE rgPopupSepSize;    
		private bool visible = true;
		private int position = -1;

		#region Component Designer generated code
		/// <summary>
		/// Initializes a new instance of <see cref="ADXIECustomContextMenuCommandItem" />.
		/// </summary>
		/// <param name="container">The System.ComponentModel.IContainer that represents the container for the component.</param>
		public ADXIECustomContextMenuCommandItem(System.ComponentModel.IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Initializes a new instance of <see cref="ADXIECustomContextMenuCommandItem" />.
		/// </summary>
		public ADXIECustomContextMenuCommandItem()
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
			if (disposing && !this.disposed)
			{
				this.disposed = true;
				if (this.collection != null)
					this.collection.Remove(this);
			}
			base.Dispose (disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
        }
        #endregion //Component Designer generated code

        #region Component properties
        /// <summary>
        /// Gets or sets the position of this <see cref="ADXIECustomContextMenuCommandItem" /> within a collection.
        /// </summary>
        [DefaultValue(-1), Description(""), Browsable(true)]
		public int Position
		{
			get
			{
				lock(this)
				{
					return this.position;
				}
			}
			set
			{
				lock(this)
				{
					this.position = value;
				}
			}
		}	

		/// <summary>
		/// Gets or sets whether this <see cref="ADXIECustomContextMenuCommandItem" /> is visible.
		/// </summary>
		[DefaultValue(true), Browsable(true), Localizable(true), Description("")]
		public bool Visible
		{
			get
			{
				lock(this)
				{
					return this.visible;
				}
			}
			set
			{
				lock(this)
				{
					this.visible = value;
				}
			}
        }

		/// <summary>
		/// Gets or sets contexts where the context menu item created by the <see cref="ADXIECustomContextMenuCommandItem" /> will be shown.
		/// </summary>
		[RefreshProperties(RefreshProperties.Repaint), DefaultValue(ADXIEMenuContexts.mcAll), Browsable(true), TypeConverter(typeof(ADXIEContextsConvertor)), Editor(typeof(ADXIEContextsEditor), typeof(UITypeEditor)), Description(" Contexts where the context menu item created by the ADXIEContextMenuCommandItem will be shown.")]
		public ADXIEMenuContexts Contexts
		{
			get
			{
				lock(this)
				{
					return this.contexts;
				}
			}
			set
			{
				lock(this)
				{
					if (this.contexts != value)
					{
						this.contexts = value;
						// Changing the basic contexts resets the IE8+ extended contexts to ecNone,
						// so any ExtendedContexts value must be set after Contexts, or it is lost.
						this.extendedContexts = ADXIEExtendedMenuContexts.ecNone;
					}
				}
			}
		}

		/// <summary>
		/// Gets or sets IE8+ contexts where the context menu item created by the <see cref="ADXIECustomContextMenuCommandItem" /> will be shown.
		/// </summary>
		[DefaultValue(ADXIEExtendedMenuContexts.ecNone), Browsable(true), Editor(typeof(ADXIEExtendedContextsEditor), typeof(UITypeEditor)), TypeConverter(typeof(ADXIEExtendedMenuContextsConvertor)), Description("")]
		public ADXIEExtendedMenuContexts ExtendedContexts
		{
			// Unlike the other properties, ExtendedContexts is read and written without taking the
			// lock.
			get
			{
				return this.extendedContexts;
			}
			set
			{
				this.extendedContexts = value;
			}
		}

		/// <summary>
		/// Gets a <see cref="ADXIEContextMenuCommandCollection" /> which represents a collection of <see cref="ADXIECustomContextMenuCommandItem" />s.
		/// </summary>
		[Browsable(false)]
		public ADXIEContextMenuCommandCollection Collection
		{
			get
			{
				lock(this)
				{
					return this.collection;
				}
			}
		}
        /// <summary>
        /// The virtual members below give base defaults (no sub-items, enabled, unchecked, empty
        /// text, id 0, no menu handle) that derived command, separator and popup items override.
        /// </summary>
        internal virtual ADXIEMenuItemCollection GetItems() { return null; }
        internal virtual bool GetEnabled() { return true; }
        internal virtual bool GetChecked() { return false; }
		internal virtual bool GetRadioCheck()
        { return false; }
        internal virtual string GetShortcutText() { return string.Empty; }
        internal virtual string GetDescription() { return string.Empty; }

        internal ADXIEModule IEModule { get { return this.module; } }
		/// <summary>
		/// Passing null clears the collection but keeps the last module, so IEModule can still
		/// report errors after the item has been removed.
		/// </summary>
		internal void SetCollection(ADXIEContextMenuCommandCollection collection)
		{
			this.collection = collection;
			if (collection != null)
				this.module = collection.Owner;
		}
		#endregion //Properties

        #region IADXIEContextMenuCommandItem methods
        internal virtual short GetItemId() { return 0; }
        internal virtual IntPtr GetHMenu() { return IntPtr.Zero; }
        internal virtual string GetText() { return string.Empty; }
		internal virtual MenuItemTypes GetItemType()
		{
			return MenuItemTypes.mitUnknown;
		}
		internal virtual void DoCreateMenuItem(int hMenu, int defPosition, ADXIEMenuContexts currentContexts, ADXIEExtendedMenuContexts currentExtendedContexts, System.Drawing.Point menuLocation, int ieversion, bool isthemed, ref uint nextId){}
		/// <summary>
		/// The base type owns no native popup, so no handle counts as its own.
		/// </summary>
		internal virtual bool IsPopupHandleValid(int hPopup){ return false; }
		internal virtual bool DoReleaseMenuItem(int lpHMenu, ADXIEMenuContexts currentContexts, ADXIEExtendedMenuContexts currentExtendedContexts)
        { return false; }
        internal virtual bool DoOnClick(uint itemId, object eventObject) { return false; }
        internal virtual void ClearCommands() { }
		internal IMenuItem AsMenuItem { get { return this; } }
		#endregion //IADXIEContextMenuCommandItem methods

		#region IMenuItem methods
		/// <summary>
		/// An item counts as a parent only when GetItems returns a non-null collection, even an
		/// empty one.
		/// </summary>
		bool IMenuItem.IsParent { get { return this.GetItems() != null; } }
		string IMenuItem.Text { get { return this.GetText(); } }
		string IMenuItem.Description { get { return this.GetDescription(); } }
		ADXIEMenuItemCollection IMenuItem.Items { get { return this.GetItems(); } }
		bool IMenuItem.IsGrayed { get { return !this.GetEnabled(); } }
		bool IMenuItem.IsChecked { get { return this.GetChecked(); } }
		bool IMenuItem.IsRadioCheck { get { return this.GetRadioCheck(); } }
		/// <summary>
		/// Separators are recognised by their runtime type and not by an overridden type value.
		/// </summary>
		bool IMenuItem.IsSeparator { get { return this is ADXIEContextMenuSeparatorItem; } }
		bool IMenuItem.HaveShortcut { get { return !string.IsNullOrEmpty(this.GetShortcutText()); } }
		string IMenuItem.ShortcutText { get { return this.GetShortcutText(); } }
		short IMenuItem.Id { get { return this.GetItemId(); } }
		IntPtr IMenuItem.HMenu { get { return this.GetHMenu(); } }
		/// <summary>
		/// The check, text and separator sizes are stored here for whoever measures the owner-drawn
		/// item; this class never computes them itself.
		/// </summary>
		Win32.SIZE IMenuItem.CheckSize {
			get { return this.rgPopupCheckSize; } 
			set { this.rgPopupCheckSize = value; }
        }

        Win32.SIZE IMenuItem.TextSize
        {
            get { return this.rgPopupTextSize; }
            set { this.rgPopupTextSize = value; }
        }

        Win32.SIZE IMenuItem.SeparatorSize
        {
            get { return this.rgPopupSepSize; }
            set { this.rgPopupSepSize = value; }
        }

        MenuItemTypes IMenuItem.Type { get { return this.GetItemType(); } }
		#endregion //IMenuItem methods
	}
}
