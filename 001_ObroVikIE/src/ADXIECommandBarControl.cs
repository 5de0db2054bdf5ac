using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// Base of the controls of an ADXIECommandBar (buttons, popups, advanced controls). A control
	/// becomes part of the IE toolbar when ADXIECommandDispatcher adds it there and gives it the
	/// toolbar's id for it (SetId); clicks on that id are raised as OnClick.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	[ComVisible(false)]
	public class ADXIECommandBarControl : System.ComponentModel.Component
	{
		private const byte BTNS_AUTOSIZE = 0x10;
		private const byte BTNS_SHOWTEXT = 0x40;
		private const byte TBSTATE_ENABLED = 0x04;

		private bool disposed;
		private ADXIECommandBarControlCollection collection;
		private ADXIEModule ieModule;
		private ADXIECommandBar commandBar;
		private object pDisp;
		private int id;
		private string caption = string.Empty;
		private string toolTip = string.Empty;

		public ADXIECommandBarControl()
		{
		}

		public ADXIECommandBarControl(IContainer container)
		{
			container.Add(this);
		}

		/// <summary>
		/// Removes the control from its command bar once.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && !disposed)
			{
				disposed = true;
				if (collection != null)
					collection.Remove(this);
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Occurs when the user clicks the control on the toolbar.
		/// </summary>
		[Description("Occurs when the user clicks the control.")]
		public event EventHandler OnClick;

		[DefaultValue("")]
		[Localizable(true)]
		[Description("The caption of the control.")]
		public string Caption
		{
			get { lock (this) { return caption; } }
			set { lock (this) { caption = value; } }
		}

		[DefaultValue("")]
		[Localizable(true)]
		[Description("The tooltip of the control.")]
		public string ToolTip
		{
			get { lock (this) { return toolTip; } }
			set { lock (this) { toolTip = value; } }
		}

		[Browsable(false)]
		public ADXIEModule IEModule
		{
			get { lock (this) { return ieModule; } }
			set { lock (this) { ieModule = value; } }
		}

		/// <summary>
		/// The toolbar's id of the control; 0 until the control has been added to a toolbar.
		/// </summary>
		[Browsable(false)]
		public int Id
		{
			get { lock (this) { return id; } }
		}

		[Browsable(false)]
		public ADXIECommandBar CommandBar
		{
			get { lock (this) { return commandBar; } }
		}

		[Browsable(false)]
		public ADXIECommandBarControlCollection Collection
		{
			get { lock (this) { return collection; } }
		}

		internal void SetCollection(ADXIECommandBarControlCollection collection)
		{
			this.collection = collection;
		}

		internal void SetId(object pDisp, int id, ADXIECommandBar bar)
		{
			this.pDisp = pDisp;
			this.id = id;
			this.commandBar = bar;
		}

		/// <summary>
		/// The toolbar button style: an auto-sized button showing its caption.
		/// </summary>
		internal virtual byte GetStyle()
		{
			return BTNS_AUTOSIZE | BTNS_SHOWTEXT;
		}

		internal virtual byte GetState()
		{
			return TBSTATE_ENABLED;
		}

		internal virtual bool HasChildren
		{
			get { return false; }
		}

		/// <summary>
		/// Makes the control the toolbar's hot item. False when the control is not on a toolbar.
		/// </summary>
		internal virtual bool SetFocus(bool forward)
		{
			if (this.CommandBar != null && this.Id > 0)
			{
				int index = Win32.SendMessage(this.CommandBar.Handle, Win32.TB_COMMANDTOINDEX, this.Id, 0);
				Win32.SendMessage(this.CommandBar.Handle, Win32.TB_SETHOTITEM, index, 0);
				this.CommandBar.SelectControl(this.Id);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Raises OnClick; a handler's exception goes to the module's error handling.
		/// </summary>
		internal void DoClick()
		{
			if (OnClick != null)
			{
				try
				{
					OnClick(this, EventArgs.Empty);
				}
				catch (Exception ex)
				{
					if (this.IEModule != null)
						this.IEModule.DoError(this, ADXIEExternalException.Wrap(ex));
				}
			}
		}

		/// <summary>
		/// Shows the drop-down of a control at the given screen point; only popups have one.
		/// </summary>
		internal virtual void DoCreateMenu(int x, int y)
		{
		}
	}
}
