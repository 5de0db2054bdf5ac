using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Globalization;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// A toolbar of the module that IE shows as a band of its own (IE 7 and later). The native
	/// toolbar object (PDisp) and its window (Handle) are handed over by
	/// ADXIEModule.ADXIECommandDispatcher, which adds the Controls to it and routes clicks, focus and
	/// keys back here. The module finds the bar by CommandBarTag, a GUID in upper-case "D" format.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(true)]
	[ComVisible(false)]
	public sealed class ADXIECommandBar : System.ComponentModel.Component
	{
		private bool disposed;
		private string commandBarTag = Guid.NewGuid().ToString("D").ToUpper(CultureInfo.InvariantCulture);
		private string menuText = string.Empty;
		private int height = 24;
		private bool noGripper;
		private ADXIEToolBarPosition position = ADXIEToolBarPosition.tbpDefault;
		private ADXIECommandBarControlCollection controls;
		private IntPtr handle = IntPtr.Zero;
		private object pDisp;
		private ADXIEModule ieModule;
		private int selectedId;

		public ADXIECommandBar()
		{
			controls = new ADXIECommandBarControlCollection(this);
		}

		public ADXIECommandBar(IContainer container) : this()
		{
			container.Add(this);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && !disposed)
			{
				disposed = true;
				controls.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The tag that identifies the bar; any GUID form is stored as upper-case "D" format.
		/// </summary>
		[Browsable(true)]
		[Description("The GUID that identifies the command bar.")]
		public string CommandBarTag
		{
			get { lock (this) { return commandBarTag; } }
			set { lock (this) { commandBarTag = new Guid(value).ToString("D").ToUpper(CultureInfo.InvariantCulture); } }
		}

		[Browsable(true)]
		[DefaultValue("")]
		[Localizable(true)]
		[Description("The title of the command bar, also shown in IE's View | Toolbars menu.")]
		public string MenuText
		{
			get { lock (this) { return menuText; } }
			set { lock (this) { menuText = value; } }
		}

		[Browsable(true)]
		[DefaultValue(24)]
		[Description("The height of the command bar.")]
		public int Height
		{
			get { lock (this) { return height; } }
			set { lock (this) { height = value; } }
		}

		[Browsable(true)]
		[DefaultValue(false)]
		[Description("If true, no gripper is shown.")]
		public bool NoGripper
		{
			get { lock (this) { return noGripper; } }
			set { lock (this) { noGripper = value; } }
		}

		[Browsable(true)]
		[DefaultValue(ADXIEToolBarPosition.tbpDefault)]
		[TypeConverter(typeof(ADXIEToolBarPositionConvertor))]
		[Description("The position of the command bar.")]
		public ADXIEToolBarPosition Position
		{
			get { lock (this) { return position; } }
			set { lock (this) { position = value; } }
		}

		[Browsable(true)]
		[Description("Controls on the command bar.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Editor(typeof(ADXIECommandBarControlCollectionEditor), typeof(UITypeEditor))]
		public ADXIECommandBarControlCollection Controls
		{
			get { lock (this) { return controls; } }
		}

		/// <summary>
		/// The window of the IE toolbar; zero until the dispatcher has handed it over.
		/// </summary>
		[Browsable(false)]
		public IntPtr Handle
		{
			get { lock (this) { return handle; } }
		}

		/// <summary>
		/// The native toolbar object (AddButton, AddAdvancedControl, GetButtonLeft).
		/// </summary>
		[Browsable(false)]
		public object PDisp
		{
			get { lock (this) { return pDisp; } }
		}

		[Browsable(false)]
		public ADXIEModule IEModule
		{
			get { lock (this) { return ieModule; } }
			set { lock (this) { ieModule = value; } }
		}

		internal void SetHandle(int hwnd, object pDisp)
		{
			this.handle = (IntPtr)hwnd;
			this.pDisp = pDisp;
		}

		/// <summary>
		/// Places the windows of the advanced controls over the places the toolbar keeps for them:
		/// at the left of the control's toolbar item, vertically centred, as children of the toolbar.
		/// </summary>
		internal void Refresh()
		{
			for (int i = 0; i < controls.Count; i++)
			{
				ADXIECommandBarAdvancedControl ctrl = controls[i] as ADXIECommandBarAdvancedControl;
				if (ctrl != null && ctrl.Control != null && ctrl.Id > 0)
				{
					ctrl.Control.Left = Convert.ToInt32(pDisp.GetType().InvokeMember(
						"GetButtonLeft", BindingFlags.InvokeMethod, null, pDisp, new object[] { ctrl.Id }));
					ctrl.Control.Top = (this.Height - ctrl.Control.Height + 1) / 2;
					Win32.SetWindowLong(ctrl.Control.Handle, Win32.GWL_STYLE,
						Win32.GetWindowLong(ctrl.Control.Handle, Win32.GWL_STYLE) | Win32.WS_CHILD);
					Win32.SetParent(ctrl.Control.Handle, this.handle);
					Win32.ShowWindow(ctrl.Control.Handle, Win32.SW_SHOWNOACTIVATE);
				}
			}
		}

		internal void SetFocus()
		{
			Win32.SetFocus(this.handle);
		}

		/// <summary>
		/// Records the control that holds the focus (by its toolbar id).
		/// </summary>
		internal void SelectControl(int id)
		{
			this.selectedId = id;
		}

		/// <summary>
		/// The control after (forward) or before the selected one among the controls placed on the
		/// toolbar; with none selected, the first or the last; null past either end.
		/// </summary>
		internal ADXIECommandBarControl GetNextControl(bool forward)
		{
			int i = this.selectedId > 0 ? controls.IndexOf(this.selectedId) : -1;
			if (i < 0)
				i = forward ? -1 : controls.Count;
			for (i = forward ? i + 1 : i - 1; i >= 0 && i < controls.Count; i = forward ? i + 1 : i - 1)
			{
				if (controls[i].Id > 0)
					return controls[i];
			}
			return null;
		}

		/// <summary>
		/// Moves the focus to the next control; false (and nothing selected) when the focus has to
		/// leave the bar.
		/// </summary>
		internal bool SelectNextControl(bool forward)
		{
			ADXIECommandBarControl ctrl = GetNextControl(forward);
			if (ctrl != null && ctrl.SetFocus(forward))
				return true;
			this.selectedId = 0;
			return false;
		}
	}
}
