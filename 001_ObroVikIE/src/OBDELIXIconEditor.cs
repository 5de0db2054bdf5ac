/*
 * Offers a drop-down of resource names for an icon property at design time. Each EditValue call
 * clears the list and, when the root designer is an IEModuleDesigner, lets its ScanResxs fill the
 * list. It then shows the list through the editor service. The chosen name is returned, and kept
 * in NewValue, only when it differs from the current value. A mouse-up on the list closes the
 * drop-down.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using Microsoft.Win32;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Drawing.Drawing2D;

namespace ObroVik.IE
{
	internal class OBDELIXIconEditor : System.Drawing.Design.UITypeEditor
	{
		private System.Windows.Forms.Design.IWindowsFormsEditorService edSvc;
		private System.Windows.Forms.ListBox listBox;
		/// <summary>
		/// This is reset to empty at the start of each edit, so it holds a name only when the last
		/// edit changed the value.
		/// </summary>
		private string newValue = string.Empty;

		public OBDELIXIconEditor()
		{
			listBox = new System.Windows.Forms.ListBox();
			listBox.MouseUp += new System.Windows.Forms.MouseEventHandler(listBox_MouseUp);
			listBox.BeginUpdate();
			listBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
			listBox.Sorted = true;
			listBox.HorizontalScrollbar = true;
			listBox.Width = 200;
			listBox.Height = 150;
			listBox.EndUpdate();
		}

		public string NewValue
		{
			get
			{
				return newValue;
			}
			set
			{
				newValue = value;
			}
		}
		// Displays the UI for value selection.
		//
		public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, System.IServiceProvider provider, object value)
		{
			newValue = string.Empty;
			try
			{
				edSvc = (System.Windows.Forms.Design.IWindowsFormsEditorService)provider.GetService(typeof(System.Windows.Forms.Design.IWindowsFormsEditorService));

				if (edSvc != null)
				{
					System.ComponentModel.Design.IDesignerHost host = provider.GetService(typeof(System.ComponentModel.Design.IDesignerHost)) as IDesignerHost;
					if (host != null)
					{
						System.ComponentModel.Design.IDesigner rootDesigner = host.GetDesigner(host.RootComponent);
						if (rootDesigner != null)
						{
							// The list is cleared each time so that names from an earlier scan
							// don't stay. With any other root designer, the list is shown empty.
							listBox.Items.Clear();
							if (rootDesigner is IEModuleDesigner)
							{
								(rootDesigner as IEModuleDesigner).ScanResxs(listBox);
							}
							
							edSvc.DropDownControl(listBox);
							// An index of -1 means nothing was picked. Picking the current name
							// leaves both value and NewValue untouched.
							if (listBox.SelectedIndex > -1 && (string)value != (string)listBox.Items[listBox.SelectedIndex])
							{
								newValue = (string)listBox.Items[listBox.SelectedIndex];
								value = newValue;
							}
						}
					}
				}
			}
			catch(Exception exp)
			{
				// Any failure, including a null provider, shows a message box and returns the
				// incoming value.
				MessageBox.Show(exp.Message, exp.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			return value;
		}

		private void listBox_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			edSvc.CloseDropDown();	
		}

		public override bool IsDropDownResizable
		{
			get
			{
				return true;
			}
		}

		public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
		{
			if (context != null && context.Instance != null)
			{
				return System.Drawing.Design.UITypeEditorEditStyle.DropDown;
			}

			return base.GetEditStyle(context);
		}
	}
}
