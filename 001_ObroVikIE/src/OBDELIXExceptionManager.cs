/*
 * Provides two parts for error reporting: a wrapper type that tags exceptions thrown by the
 * extension's handlers, and a modal dialog. The dialog shows a caption and a message and, on
 * request, the full exception text. ShowDialog builds a new form on every call and picks the icon
 * and the button set from the WinForms enums. The using block disposes the form once the dialog
 * closes.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObroVik.IE
{
	/// <summary>
	/// Marks an exception thrown by the extension's own code (an event handler), as opposed to one of this library.
	/// </summary>
	[ComVisible(false)]
	public class ADXIEExternalException : Exception
	{
		/// <summary>
		/// The constructor is private, so Wrap is the only way to create one. The message is copied
		/// from the inner exception, so the wrapper reads the same.
		/// </summary>
		private ADXIEExternalException(Exception inner)
			: base(inner.Message, inner)
		{
		}

		/// <summary>
		/// Wraps an exception of the extension's code; InnerException is the original.
		/// </summary>
		public static Exception Wrap(Exception e)
		{
			// A new wrapper is made on every call, even when e is already wrapped.
			return new ADXIEExternalException(e);
		}
	}

	/// <summary>
	/// Shows an error to the user: a message box with a 'Details' section holding the exception.
	/// </summary>
	internal static class OBDELIXExceptionManager
	{
		public enum UserErrorDefaultButton
		{
			/// <summary>The first button is the default one.</summary>
			Default
		}

		public static DialogResult ShowDialog(string caption, string details, Exception e,
			MessageBoxButtons buttons, MessageBoxIcon icon, UserErrorDefaultButton defaultButton)
		{
			using(Form form = new Form())
			{
				form.Text = caption;
				form.FormBorderStyle = FormBorderStyle.FixedDialog;
				form.MinimizeBox = false;
				form.MaximizeBox = false;
				form.ShowInTaskbar = false;
				form.StartPosition = FormStartPosition.CenterScreen;
				form.ClientSize = new Size(460, 130);

				PictureBox picture = new PictureBox();
				picture.Bounds = new Rectangle(12, 12, 32, 32);
				Icon systemIcon = GetIcon(icon);
				if(systemIcon != null)
					picture.Image = systemIcon.ToBitmap();

				Label message = new Label();
				message.Bounds = new Rectangle(56, 12, 392, 70);
				// The label repeats the caption above the details, separated by one blank line.
				message.Text = caption + Environment.NewLine + Environment.NewLine + details;

				TextBox detailsBox = new TextBox();
				// The box lies at y = 130, just below the 130-pixel client area, so it stays out
				// of view until the details button enlarges the form to 302 (130 + 160 + 12
				// margin).
				detailsBox.Bounds = new Rectangle(12, 130, 436, 160);
				detailsBox.Multiline = true;
				detailsBox.ReadOnly = true;
				detailsBox.WordWrap = false;
				detailsBox.ScrollBars = ScrollBars.Both;
				detailsBox.Text = e != null ? e.ToString() : string.Empty;
				detailsBox.Visible = false;

				FlowLayoutPanel panel = new FlowLayoutPanel();
				panel.Bounds = new Rectangle(12, 90, 436, 32);
				panel.FlowDirection = FlowDirection.RightToLeft;
				DialogResult[] results = GetResults(buttons);
				// Buttons are added from the last result to the first into a right-to-left panel,
				// so the first result ends up leftmost and the order on screen matches GetResults.
				// Enter picks results[0] and Esc picks the last. For YesNoCancel that is Yes and
				// Cancel; for plain OK both are the same button.
				for(int i = results.Length - 1; i >= 0; i--)
				{
					Button button = new Button();
					button.Text = results[i].ToString();
					button.DialogResult = results[i];
					panel.Controls.Add(button);
					if(i == 0)
						form.AcceptButton = button;
					if(i == results.Length - 1)
						form.CancelButton = button;
				}
				Button detailsButton = new Button();
				detailsButton.Text = "Details >>";
				detailsButton.Click += delegate(object sender, EventArgs args)
				{
					detailsBox.Visible = !detailsBox.Visible;
					detailsButton.Text = detailsBox.Visible ? "Details <<" : "Details >>";
					form.ClientSize = new Size(460, detailsBox.Visible ? 302 : 130);
				};
				// Because it is added after the result buttons, the details button ends up to
				// their left.
				panel.Controls.Add(detailsButton);

				form.Controls.AddRange(new Control[] { picture, message, panel, detailsBox });
				// Returns the DialogResult of the clicked button; closing the window by its title
				// bar gives Cancel.
				return form.ShowDialog();
			}
		}

		private static Icon GetIcon(MessageBoxIcon icon)
		{
			switch(icon)
			{
				case MessageBoxIcon.Error:
					return SystemIcons.Error;
				case MessageBoxIcon.Question:
					return SystemIcons.Question;
				case MessageBoxIcon.Warning:
					return SystemIcons.Warning;
				case MessageBoxIcon.Information:
					return SystemIcons.Information;
				default:
					return null;
			}
		}

		private static DialogResult[] GetResults(MessageBoxButtons buttons)
		{
			switch(buttons)
			{
				case MessageBoxButtons.OKCancel:
					return new DialogResult[] { DialogResult.OK, DialogResult.Cancel };
				case MessageBoxButtons.AbortRetryIgnore:
					return new DialogResult[] { DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore };
				case MessageBoxButtons.YesNoCancel:
					return new DialogResult[] { DialogResult.Yes, DialogResult.No, DialogResult.Cancel };
				case MessageBoxButtons.YesNo:
					return new DialogResult[] { DialogResult.Yes, DialogResult.No };
				case MessageBoxButtons.RetryCancel:
					return new DialogResult[] { DialogResult.Retry, DialogResult.Cancel };
				default:
					return new DialogResult[] { DialogResult.OK };
			}
		}
	}
}
