using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObroVik.IE
{
	/// <summary>
	/// Represents a drop-down button on an IE toolbar.
	/// </summary>
	[DesignTimeVisible(false)]
	[ComVisible(false)]
	[ToolboxItem(false)]
	public sealed class ADXIECommandBarPopup : ADXIECommandBarControl
	{
		private const byte BTNS_DROPDOWN = 0x08;
		private const byte BTNS_WHOLEDROPDOWN = 0x80;

		private ToolStripDropDownMenu contextMenu;
		private ADXIEToolbarDropDownStyle style = ADXIEToolbarDropDownStyle.tdsWholeDropDown;

		/// <summary>
		/// IE6 ADXIECommandBarPopup Constructor.
		/// </summary>
		public ADXIECommandBarPopup()
		{
			InitializeComponent();
		}
		/// <summary>
		/// IE6 ADXIECommandBarPopup Constructor.
		/// </summary>
		public ADXIECommandBarPopup(IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Releases the unmanaged resources used by the ADXIECommandBarPopup and optionally releases the managed resources.
		/// </summary>
		protected override void Dispose(bool disposing) 
		{
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
		}

		/// <summary>
		/// Returns the context menu for a control.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(null)]
		[Description("")]
        public ToolStripDropDownMenu ContextMenu
        {
            get { return contextMenu; }
            set { contextMenu = value; }
        }

		[Browsable(true)]
		[DefaultValue(ADXIEToolbarDropDownStyle.tdsWholeDropDown)]
		[Description("")]
        public ADXIEToolbarDropDownStyle Style
        {
            get { return style; }
            set { style = value; }
        }

        internal override byte GetStyle()
        {
            byte level = base.GetStyle();
            switch(style)
            {
                case ADXIEToolbarDropDownStyle.tdsWholeDropDown:
                    return (byte)(level | BTNS_WHOLEDROPDOWN);
                case ADXIEToolbarDropDownStyle.tdsDropDown:
                    return (byte)(level | BTNS_DROPDOWN);
                default:
                    return level;
            }
        }

        internal override void DoCreateMenu(int x, int y)
        {
            // Without a context menu the click shows nothing.
            if (contextMenu != null)
            {
                // Index -8 sets the owner of the menu window to the browser main window before the
                // menu is shown at the given screen point.
                Win32.SetWindowLong(contextMenu.Handle,-8,IEModule.MainWindowHandle); 
                contextMenu.Show(x, y);
            }
        }
	}
}
