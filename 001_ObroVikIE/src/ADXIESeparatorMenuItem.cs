/*
 * Supplies the separator line of a native popup menu by overriding the base item's hooks: it is
 * always disabled, and its menu info marks it as a separator carrying only the id it was given.
 */
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Windows.Forms;

using ObroVik.Editors.UtilityForms;

namespace ObroVik.IE
{
    [ToolboxItem(false)]
    [ComVisible(false)]
    [DesignTimeVisible(false)]
    [Designer(typeof(ADXIESeparatorMenuItemDesigner))]
    public sealed class ADXIESeparatorMenuItem : ADXIECustomMenuItem
    {
        #region Constructor & destructor ...

        public ADXIESeparatorMenuItem(System.ComponentModel.IContainer container)
        {
            container.Add(this);
            this.InitializeComponent();
        }

        public ADXIESeparatorMenuItem()
        {
            this.InitializeComponent();
        }

        #endregion // Constructor & destructor ...

        #region Dispose

        private bool disposed = false;

        protected override void Dispose(bool disposing)
        {            
            if (disposing && !disposed)
            {
                disposed = true;
            }

            base.Dispose(disposing);
        }

        #endregion // Dispose

        #region Component Designer generated code

        private void InitializeComponent()
        {
        }

        #endregion // Component Designer generated code

        /// <summary>
        /// Stays zero until GetMenuItemInfo assigns it, so GetItemId reports 0 before the menu is
        /// built.
        /// </summary>
        private short itemId;
        
        internal override short GetItemId()
        {
            return itemId;
        }

        /// <summary>
        /// Because this returns false, IMenuItem.IsGrayed reports true for every separator.
        /// </summary>
        internal override bool GetEnabled()
        {
            return false;
        }

        /// <summary>
        /// Stores the assigned id for later GetItemId calls, for example id 5 is kept as 5, then
        /// limits the mask to the type and id fields so the native menu ignores caption, state and
        /// submenu.
        /// </summary>
        internal override Win32.MENUITEMINFO GetMenuItemInfo(uint id)
        {
            this.itemId = (short)id;
            Win32.MENUITEMINFO result = base.GetMenuItemInfo(id);
            result.fMask = Win32.MIIM_FTYPE | Win32.MIIM_ID;
            result.fType = Win32.MFT_SEPARATOR;
            
            return result;
        }
    }
}
