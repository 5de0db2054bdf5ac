/*
 * Hosts an arbitrary Windows Forms control as an item of an IE command bar. The Control property
 * holds the hosted control. GetStyle, HasChildren and SetFocus adjust the base command bar
 * behaviour to that control, so keyboard focus can move from the toolbar into the control.
 */
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Drawing.Design;


namespace ObroVik.IE
{
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	[ComVisible(false)]
	public sealed class ADXIECommandBarAdvancedControl : ADXIECommandBarControl 
	{
		private System.ComponentModel.IContainer components;

		public ADXIECommandBarAdvancedControl() 
		{
			InitializeComponent();
		}

		public ADXIECommandBarAdvancedControl(IContainer container) 
		{
			container.Add(this);
			InitializeComponent();
		}

		protected override void Dispose(bool disposing) 
		{
			if(disposing && (components != null)) 
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent() 
		{
			components = new System.ComponentModel.Container();
		}

		#region Properties
		//
		// Properties
		//
		private Control control = null;
		[
		Description(""),
		DefaultValue(null),
		Browsable(true)
		]
		public Control Control 
		{
			get 
			{
				return control;
			}
			set 
			{				
					control = value;
			}
		}
		#endregion

		#region internal
		/// <summary>
		/// Sets bit 0x1 and clears bit 0x10 of the base style. For example, a base style of 0x12
		/// becomes (0x12 | 0x1) &amp; ~0x10 = 0x03.
		/// </summary>
		internal override byte GetStyle() 
		{
			return (byte)((base.GetStyle() | 0x1) & (~0x10));
		}

		internal override bool HasChildren 
		{
			get 
			{
				return (control != null && control.HasChildren);
			}
		}

		[SuppressMessage("Microsoft.Reliability", "CA2001:AvoidCallingProblematicMethods", MessageId = "System.Windows.Forms.ContainerControl.Select")]
		internal override bool SetFocus(bool forward) 
		{
			// Returns false when there is no command bar or no hosted control, which leaves focus
			// handling to the caller. Otherwise it clears the toolbar's hot item with -1, moves
			// focus into the control, and then tells the command bar to select this item by Id.
			if (this.CommandBar != null && Control != null) 
			{ 
				
				Win32.SendMessage(this.CommandBar.Handle, Win32.TB_SETHOTITEM, -1, 0);

				Control.Select();

				if (Control.HasChildren) 
				{
					// Only container controls track an ActiveControl, so focus moves to the next
					// or previous child from it. For other controls that have children, focus
					// stays with the Select call above.
					if(Control is ContainerControl) 
					{
						Control nextC = Control.GetNextControl(((ContainerControl)Control).ActiveControl, forward);
						if(nextC != null)
							nextC.Focus();
					
					}
				}
				else 
				{
					Control.Focus();
				}

				this.CommandBar.SelectControl(this.Id);
				return true;
			}
			return false;
		}
		#endregion

	}
}
