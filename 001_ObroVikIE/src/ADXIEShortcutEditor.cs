/*
 * Supplies a drop-down list of keyboard shortcut names for a string property in the property grid.
 * The constructor fills one sorted ListBox per editor with a "(none)" entry, plus Ctrl, Shift and
 * Ctrl+Shift forms of the digits, the letters, F1 to F12 and the keys from AddAdditionalShortcuts.
 * EditValue preselects the current text, shows the list and returns the picked entry, or an empty
 * string for index 0.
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
	internal class ADXIEShortcutEditor : System.Drawing.Design.UITypeEditor
	{
		/// <summary>
		/// EditValue stores this service on each edit, so that listBox_MouseUp can close the
		/// drop-down.
		/// </summary>
		private System.Windows.Forms.Design.IWindowsFormsEditorService edSvc;
		private System.Windows.Forms.ListBox listBox;

		public ADXIEShortcutEditor()
		{
            char c = '\0';
			listBox = new System.Windows.Forms.ListBox();
			listBox.MouseUp += new System.Windows.Forms.MouseEventHandler(listBox_MouseUp);
			listBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
			listBox.HorizontalScrollbar = true;
			// Sorting places every entry alphabetically, so the positions in the list don't follow
			// the order of the Add calls.
			listBox.Sorted = true;
			listBox.BeginUpdate();
			listBox.Items.Add("(none)");
			// The loop walks character codes 48 to 90, which cover '0' to '9' and 'A' to 'Z'. The
			// codes between those two ranges are neither letters nor digits, so they add nothing.
			// Digit entries get a "D" before the character.
			for (int i = 48; i <= 90; i++)
			{
				c = Convert.ToChar(i);
				if (char.IsLetter(c))
				{
					listBox.Items.Add("Ctrl+" + Globals.ToUpperOBDELIXChar(c));
					listBox.Items.Add("Shift+" + Globals.ToUpperOBDELIXChar(c));
					listBox.Items.Add("Ctrl+Shift+" + Globals.ToUpperOBDELIXChar(c));
				}
				else if (char.IsDigit(c))
				{
					listBox.Items.Add("Ctrl+D" + Globals.ToUpperOBDELIXChar(c));
					listBox.Items.Add("Shift+D" + Globals.ToUpperOBDELIXChar(c));
					listBox.Items.Add("Ctrl+Shift+D" + Globals.ToUpperOBDELIXChar(c));
				}
			}
			for (int i = 1; i <= 12; i++)
			{
				listBox.Items.Add("Ctrl+F" + i.ToString());
				listBox.Items.Add("Shift+F" + i.ToString());
				listBox.Items.Add("Ctrl+Shift+F" + i.ToString());
			}
			AddAdditionalShortcuts("Ctrl");
			AddAdditionalShortcuts("Shift");
			AddAdditionalShortcuts("Ctrl+Shift");

			listBox.EndUpdate();
			listBox.Height = 180;
			listBox.Width = 150;
		}

		/// <summary>
		/// Adds 34 key names under one modifier prefix; for example, "Ctrl" gives "Ctrl+Insert". It
		/// is called once for each of the three prefixes.
		/// </summary>
		private void AddAdditionalShortcuts(string extension)
		{
			listBox.Items.Add(extension + "+Insert");
			listBox.Items.Add(extension + "+Delete");
			listBox.Items.Add(extension + "+Back");
			listBox.Items.Add(extension + "+Divide");
			listBox.Items.Add(extension + "+Multiply");
			listBox.Items.Add(extension + "+Subtract");
			listBox.Items.Add(extension + "+Clear");
			listBox.Items.Add(extension + "+Add");
			listBox.Items.Add(extension + "+Escape");
			listBox.Items.Add(extension + "+Space");
			listBox.Items.Add(extension + "+LWin");
			listBox.Items.Add(extension + "+RWin");
			listBox.Items.Add(extension + "+Apps");
			listBox.Items.Add(extension + "+NumLock");
			listBox.Items.Add(extension + "+Up");
			listBox.Items.Add(extension + "+Down");
			listBox.Items.Add(extension + "+Right");
			listBox.Items.Add(extension + "+Left");
			listBox.Items.Add(extension + "+Home");
			listBox.Items.Add(extension + "+End");
			listBox.Items.Add(extension + "+Pause");
			listBox.Items.Add(extension + "+Cancel");
			listBox.Items.Add(extension + "+Prior");
			listBox.Items.Add(extension + "+Next");
			listBox.Items.Add(extension + "+Oemtilde");
			listBox.Items.Add(extension + "+OemMinus");
			listBox.Items.Add(extension + "+OemPlus");
			listBox.Items.Add(extension + "+Oemcomma");
			listBox.Items.Add(extension + "+OemPeriod");
			listBox.Items.Add(extension + "+OemQuestion");
			listBox.Items.Add(extension + "+OemPipe");
			listBox.Items.Add(extension + "+Enter");
			listBox.Items.Add(extension + "+OemSemicolon");
			listBox.Items.Add(extension + "+OemQuotes");
		}

		// Displays the UI for value selection.
		//
		public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, System.IServiceProvider provider, object value)
		{
			// Without a context instance or a provider, the list is not shown and the incoming
			// value is returned unchanged.
			if (context != null && context.Instance != null && provider != null)
			{
				try
				{
					edSvc = (System.Windows.Forms.Design.IWindowsFormsEditorService)provider.GetService(typeof(System.Windows.Forms.Design.IWindowsFormsEditorService));

					if (edSvc != null)
					{
						if (value != null)
						{
							string shortcutText = (string)value;
							if (shortcutText == string.Empty)
							{
								listBox.SelectedIndex = 0;
							}
							else
							{
								// FindString returns the first entry that starts with the text,
								// ignoring case. A match at index 0 and no match (-1) both select
								// index 0, which the code treats as the empty choice.
								int index = listBox.FindString(shortcutText);
								if (index > 0)
								{
									listBox.SelectedIndex = index;
								}
								else
								{
									listBox.SelectedIndex = 0;
								}
							}
						}
						
						edSvc.DropDownControl(listBox);
						// After the drop-down closes, an index above 0 returns that entry's text
						// and index 0 returns an empty string. An index of -1 keeps the value that
						// was passed in.
						if (listBox.SelectedIndex > 0)
						{
							value =  listBox.Items[listBox.SelectedIndex];
						}
						else if (listBox.SelectedIndex == 0)
						{
							value = string.Empty;
						}
					}
				}
				catch (Exception exp)
				{
					// Errors, including a value that is not a string, go to a message box instead
					// of the designer, and the current value is returned.
					MessageBox.Show(exp.Message, exp.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			return value;
		}

		private void listBox_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			edSvc.CloseDropDown();	
		}

		/// <summary>
		/// The drop-down style applies only when a real instance is being edited; otherwise the
		/// base style is used.
		/// </summary>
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
