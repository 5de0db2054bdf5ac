using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using ObroVik.IE;

namespace ObroVik.IE 
{
	#region ADXIEKeyboardShortcut
	/// <summary>
	/// The component defines a keyboard shortcut that an Internet Explorer user can press to interact with your solution.
	/// </summary>
	[Designer(typeof(IEShortcutsDesigner))]
	[ComVisible(false)]
	[ToolboxItem(false)]
	[ToolboxBitmap(typeof(ADXIEKeyboardShortcut), "Shortcut.bmp")]
	[DesignTimeVisible(true)]
	public sealed class ADXIEKeyboardShortcut : Component
	{
		private bool disposed = false;

		/// <summary>
		/// Occurs when the user presses the shortcut key combination in the host application.
		/// </summary>
		[Description("Occurs when the user presses the shortcut key combination in the host application.")]
		public event ADXIEKeyboardShortcut_EventHandler OnAction;

		private System.ComponentModel.Container components;

		private bool enabled = true;
		private string shortcutText = String.Empty;
		/// <summary>
		/// For internal use
		/// </summary>
		/// <param name="container"><see cref="System.ComponentModel.IContainer"/></param>
		public ADXIEKeyboardShortcut(System.ComponentModel.IContainer container) 
		{
			container.Add(this);
			InitializeComponent();
		}

		public ADXIEKeyboardShortcut()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Disposes of the resources (other than memory) used by the ADXIEKeyboardShortcut.
		/// </summary>
		/// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
		protected override void Dispose( bool disposing )
		{			
			if( disposing )
			{
				if (!disposed)
				{
					disposed = true;
				}
			}
			base.Dispose( disposing );
		}
		
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}

		/// <summary>
		/// True if the keyboard shortcut is enabled.
		/// </summary>
		[Description("True if the keyboard shortcut is enabled."), DefaultValue(true), Browsable(true)]
		public bool Enabled
		{
			get
			{
				return this.enabled;
			}
			set
			{
				this.enabled = value;
			}
		}

		/// <summary>
		/// Returns or sets the key combination for the current instance of the shortcut component.
		/// </summary>
		[Description("Returns or sets the key combination for the current instance of the shortcut component."), 
		DefaultValue(""), Browsable(true), Editor(typeof(ADXIEShortcutEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public string ShortcutText
		{
			get
			{
				return this.shortcutText;
			}
			set
			{
				// The text is normalized to modifiers in the fixed order Ctrl, Shift, Alt,
				// followed by the remaining letters and digits in upper case. For example, "
				// alt+shift f5 " becomes "Shift+Alt+F5". A null value gives an empty string.
				if (value != null)
				{
					this.shortcutText = value.Trim();
					if (this.shortcutText != String.Empty)
					{
						int index;
						string shortcut = String.Empty;
						// Only the first occurrence of each modifier word is removed. A second
						// "ctrl" stays in the text, and its letters end up in the key part.
						index = Globals.IndexOfOBDELIXString(this.shortcutText, "CTRL");
						if (index >= 0)
						{
							shortcut += "Ctrl+";
							this.shortcutText = this.shortcutText.Remove(index, 4);
						}

						index = Globals.IndexOfOBDELIXString(this.shortcutText, "SHIFT");
						if (index >= 0)
						{
							shortcut += "Shift+";
							this.shortcutText = this.shortcutText.Remove(index, 5);
						}

						index = Globals.IndexOfOBDELIXString(this.shortcutText, "ALT");
						if (index >= 0)
						{
							shortcut += "Alt+";
							this.shortcutText = this.shortcutText.Remove(index, 3);
						}

						this.shortcutText = Globals.ToUpperOBDELIXString(this.shortcutText);
						// Separators such as '+', '-' and spaces are dropped here, so "Ctrl+Page
						// Up" keeps only "PAGEUP" after the modifiers.
						for (int i = 0; i < this.shortcutText.Length; i++)
						{
							if (char.IsLetterOrDigit(this.shortcutText[i]))
							{
								shortcut += this.shortcutText[i];
							}
						}
						this.shortcutText = shortcut;
					}
				}
				else
				{
					this.shortcutText = String.Empty;
				}
			}
		}

		internal void DoAction()
		{
			// OnAction is raised only if someone has subscribed to it. Enabled is not checked
			// here.
			if (OnAction != null)
			{
				OnAction(this);
			}
		}
	}
	#endregion
}
