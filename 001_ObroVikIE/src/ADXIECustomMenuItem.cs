/*
 * Models one entry of a native popup menu as a designer component, exposing its state to
 * menu-drawing code through the IMenuItem interface. Each explicit IMenuItem member forwards to an
 * internal virtual hook whose default describes a plain enabled, unchecked item with no caption,
 * children, shortcut, id or menu handle, so subclasses change behavior only by overriding hooks.
 * An owning ADXIEMenuItemCollection is recorded through SetCollection, and disposal removes the
 * item from it again. The three popup SIZE values are only stored here and handed back unchanged
 * to whoever sets them.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using ObroVik.Editors.UtilityForms;

namespace ObroVik.IE
{
    [ToolboxItem(false)]
    [ComVisible(false)]
    [DesignTimeVisible(false)]
    public class ADXIECustomMenuItem : Component, IMenuItem
    {
        #region Constructor & destructor ...

        /// <summary>
        /// The item is added to the container before initialization, so disposing the container
        /// later also disposes this item.
        /// </summary>
        public ADXIECustomMenuItem(System.ComponentModel.IContainer container)
        {
            container.Add(this);
            this.InitializeComponent();
        }

        public ADXIECustomMenuItem()
        {
            this.InitializeComponent();
        }

        #endregion  // Constructor & destructor ...

        #region Dispose

        private bool disposed = false;

        /// <summary>
        /// Removal from the collection happens only on an explicit Dispose, not on the finalizer
        /// path, and the disposed flag stops a second Dispose from removing the item twice.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && !disposed)
            {
                disposed = true;
                // An item that was never given a collection through SetCollection has nothing to
                // detach from.
                if (collection != null)
                    collection.Remove(this);
            }

            base.Dispose(disposing);
        }

        #endregion  // Dispose

        #region Component Designer generated code

        private void InitializeComponent()
        {
        }

        #endregion // Component Designer generated code

        #region Properties ...

        private bool visible = true;

        /// <summary>
        /// The default of -1 matches the field initializer; reads and writes lock on the instance,
        /// so threads never see a half-written value.
        /// </summary>
        [DefaultValue(-1), Browsable(true)]
        [Description("")]
        public int Position
        {
            get {lock (this){ return this.position;}}
            set {lock (this){ this.position = value;}}
        }

        [DefaultValue(true), Browsable(true), Localizable(true)]
        [Description("")]
        public bool Visible
        {
            get {lock (this){ return this.visible;}}
            set {lock (this){ this.visible = value;}}
        }

        [Browsable(false)]
        public ADXIEMenuItemCollection Collection
        {
            get
            {
                return this.collection;
            }
        }

        /// <summary>
        /// This only records the owner and does not add the item to the collection's contents;
        /// Dispose later relies on this reference to remove the item.
        /// </summary>
        internal void SetCollection(ADXIEMenuItemCollection collection)
        {
            this.collection = collection;
        }

        #endregion  // Properties ...

        internal virtual void DoOnClick(object eventObject){}

        /// <summary>
        /// The base fills in only the structure size, taken from its marshaled layout, and the id.
        /// No fMask is set here, so subclasses must choose which fields the native call reads.
        /// </summary>
        internal virtual Win32.MENUITEMINFO GetMenuItemInfo(uint id)
        {
            Win32.MENUITEMINFO result = new Win32.MENUITEMINFO();
            result.cbSize = (uint)Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
            result.wID = id;
        
            return result;
        }

        internal IMenuItem AsMenuItem
        {
            get
            {
                return this;
            }
        }

        /// <summary>
        /// The base GetItems returns null, so an item reports itself as a parent only when a
        /// subclass returns a collection.
        /// </summary>
        [Browsable(false)]
        [Description("")]
        public bool IsParent
        {
            get
            {
                return (this.GetItems() != null);
            }
        }

        internal virtual string GetCaption()
        {
            return string.Empty;
        }

        internal virtual string GetDescription()
        {
            return string.Empty;
        }

        internal virtual ADXIEMenuItemCollection GetItems()
        {
            return null;
        }

        /// <summary>
        /// These explicit members keep the menu-facing view separate from the public API, so
        /// callers see them only through an IMenuItem reference such as AsMenuItem.
        /// </summary>
        string IMenuItem.Text
        {
            get
            {
                return this.GetCaption();
            }
        }

        string IMenuItem.Description
        {
            get
            {
                return this.GetDescription();
            }
        }

        ADXIEMenuItemCollection IMenuItem.Items
        {
            get
            {
                return this.GetItems();
            }
        }

        internal virtual bool GetEnabled()
        {
            return true;
        }

        /// <summary>
        /// Inverts the enabled hook, so an item that overrides GetEnabled to return false, like a
        /// separator, is reported as grayed.
        /// </summary>
        bool IMenuItem.IsGrayed
        {
            get
            {
                return !this.GetEnabled();
            }
        }

        virtual internal bool GetChecked()
        {
            return false;
        }

        bool IMenuItem.IsChecked
        {
            get
            {
                return this.GetChecked();
            }
        }

        virtual internal bool GetRadioCheck()
        {
            return false;
        }

        bool IMenuItem.IsRadioCheck
        {
            get
            {
                return this.GetRadioCheck();
            }
        }

        /// <summary>
        /// Separator status comes from the runtime type rather than a hook, so only
        /// ADXIESeparatorMenuItem instances report true.
        /// </summary>
        bool IMenuItem.IsSeparator
        {
            get
            {
                return (this is ADXIESeparatorMenuItem);
            }
        }

        virtual internal string GetShortcutText()
        {
            return string.Empty;
        }

        /// <summary>
        /// Both null and empty shortcut text count as having no shortcut.
        /// </summary>
        bool IMenuItem.HaveShortcut
        {
            get
            {
                return !string.IsNullOrEmpty(this.GetShortcutText());
            }
        }

        string IMenuItem.ShortcutText
        {
            get
            {
                return this.GetShortcutText();
            }
        }

        virtual internal short GetItemId()
        {
            return 0;
        }
        short IMenuItem.Id
        {
            get
            {
                return this.GetItemId();
            }
        }

        virtual internal IntPtr GetHMenu()
        {
            return IntPtr.Zero;
        }

        IntPtr IMenuItem.HMenu
        {
            get
            {
                return GetHMenu();
            }
        }

        /// <summary>
        /// The three sizes start as zero-filled structures and are only stored; no code shown here
        /// measures or changes them.
        /// </summary>
        Win32.SIZE IMenuItem.CheckSize
        {
            get
            {
                return rgPopupCheckSize;
            }
            set
            {
                rgPopupCheckSize = value;
            }
        }

        Win32.SIZE IMenuItem.TextSize
        {
            get
            {
                return rgPopupTextSize;
            }
            set
            {
                rgPopupTextSize = value;
            }
        }

        Win32.SIZE IMenuItem.SeparatorSize
        {
            get
            {
                return rgPopupSepSize;
            }
            set
            {
                rgPopupSepSize = value;
            }
        }

        virtual internal MenuItemTypes GetItemType()
        {
            return MenuItemTypes.mitUnknown;
        }

        MenuItemTypes IMenuItem.Type
        {
            get
            {
                return GetItemType();
            }
        }

        /// <summary>
        /// The owning collection; null until SetCollection is called, and it stays set after
        /// disposal.
        /// </summary>
        private ADXIEMenuItemCollection collection;
        private int position = -1;
        private Win32.SIZE rgPopupCheckSize, rgPopupTextSize, rgPopupSepSize;
    }
}
