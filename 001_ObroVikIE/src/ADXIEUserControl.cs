namespace ObroVik.IE
{
	using System;
	using System.Collections;
	using System.ComponentModel;
	using System.Reflection;
	using System.Runtime.InteropServices;
	using System.Runtime.InteropServices.ComTypes;
	using System.Windows.Forms;

	/// <summary>
	/// Common base of the toolbar band (ADXIEToolbar) and the explorer bar (ADXIEBar): the browser
	/// object, the hidden messaging window, the keyboard hooks that turn shortcut presses into
	/// DoShortcutAction, the themed background and the browser's NavigateError event.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class ADXIEUserControl : UserControl
	{
		private delegate bool DllIsThemeActive();
		private delegate int DllDrawThemeParentBackground(IntPtr hwnd, IntPtr hdc, ref Win32.RECT prc);

		internal object ieObj;
		internal InternalMessaging nativeWindow;
		internal Win32.KeyboardHookProc keyboardProc1;
		internal Win32.KeyboardHookProc keyboardProc2;
		internal Win32.SendAsyncProc sendAsyncProc;
		/// <summary>Hook on the thread of the browser frame when that is not the control's thread.</summary>
		internal int hostWndHook;
		/// <summary>Hook on the control's own thread.</summary>
		internal int currentWndHook;
		/// <summary>ADXIEKeyboardShortcut components keyed by their upper-cased ShortcutText.</summary>
		internal SortedList shortcuts = new SortedList();
		internal IntPtr hThemeModule = IntPtr.Zero;
		/// <summary>Set while the browser is asked to show or hide the band (message 11780).</summary>
		internal bool inShowBrowserBar;
		/// <summary>True until the browser's first ShowDW call.</summary>
		internal bool firstStart = true;

		private bool baseDisposed;
		private DllIsThemeActive isThemeActive;
		private DllDrawThemeParentBackground drawThemeParentBackground;
		private IConnectionPoint connectionPoint;
		private ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper sinkHelper;

		/// <summary>
		/// Occurs when the browser fails to navigate to a page or frame.
		/// </summary>
		[Description("Occurs when the browser fails to navigate to a page or frame.")]
		public event ADXIENavigateError_EventHandler NavigateError;

		public ADXIEUserControl()
		{
			// The theme functions are resolved at run time, so the control also loads where
			// uxtheme is missing; hThemeModule stays zero there and the plain background is used.
			this.hThemeModule = Win32.LoadLibrary("UxTheme.dll");
			if (this.hThemeModule != IntPtr.Zero)
			{
				IntPtr p = Win32.GetProcAddress(this.hThemeModule, "IsThemeActive");
				if (p != IntPtr.Zero)
					this.isThemeActive = (DllIsThemeActive)Marshal.GetDelegateForFunctionPointer(p, typeof(DllIsThemeActive));
				p = Win32.GetProcAddress(this.hThemeModule, "DrawThemeParentBackground");
				if (p != IntPtr.Zero)
					this.drawThemeParentBackground = (DllDrawThemeParentBackground)Marshal.GetDelegateForFunctionPointer(p, typeof(DllDrawThemeParentBackground));
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && !this.baseDisposed)
			{
				this.baseDisposed = true;
				if (this.hostWndHook != 0)
				{
					Win32.UnhookWindowsHookEx(this.hostWndHook);
					this.hostWndHook = 0;
				}
				if (this.currentWndHook != 0)
				{
					Win32.UnhookWindowsHookEx(this.currentWndHook);
					this.currentWndHook = 0;
				}
				RemoveEvents();
				if (this.nativeWindow != null)
				{
					this.nativeWindow.Dispose();
					this.nativeWindow = null;
				}
				if (this.hThemeModule != IntPtr.Zero)
				{
					Win32.FreeLibrary(this.hThemeModule);
					this.hThemeModule = IntPtr.Zero;
				}
			}
			base.Dispose(disposing);
		}

		#region Hooks overridden by the bar and the toolbar

		internal virtual void CollectShortcuts() {}
		internal virtual void DoConnect() {}
		internal virtual void DoError(object sender, Exception e) {}
		internal virtual void DoIEBarActivate() {}
		internal virtual void DoIEBarDeactivate() {}
		internal virtual void DoOnSendMessage(Message msg) {}
		internal virtual void DoShortcutAction(int index) {}
		internal virtual void DoMouseActivate(int x, int y) {}

		#endregion

		#region Browser events

		/// <summary>
		/// Advises a DWebBrowserEvents2 sink on the browser so that NavigateError is raised; a sink
		/// advised by an earlier call is removed first.
		/// </summary>
		internal void InitEvents(object ie)
		{
			RemoveEvents();
			IConnectionPointContainer container = ie as IConnectionPointContainer;
			if (container != null)
			{
				Guid guid = typeof(ADXIEWebBrowserEvents).GUID;
				container.FindConnectionPoint(ref guid, out this.connectionPoint);
				if (this.connectionPoint != null)
				{
					this.sinkHelper = new ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
					this.sinkHelper.m_NavigateErrorDelegate = new ADXIENavigateErrorEventHandler_Internal(this.DoNavigateError);
					int cookie;
					this.connectionPoint.Advise(this.sinkHelper, out cookie);
					this.sinkHelper.m_dwCookie = cookie;
				}
			}
		}

		private void RemoveEvents()
		{
			if (this.connectionPoint != null)
			{
				try
				{
					this.connectionPoint.Unadvise(this.sinkHelper.m_dwCookie);
				}
				catch {}
				this.connectionPoint = null;
				this.sinkHelper = null;
			}
		}

		private void DoNavigateError(object pDisp, ref object url, ref object frame, ref object statusCode, ref bool cancel)
		{
			if (this.NavigateError != null)
			{
				try
				{
					ADXIENavigateErrorEventArgs e = new ADXIENavigateErrorEventArgs(pDisp, Convert.ToString(url),
						Convert.ToString(frame), Convert.ToInt32(statusCode), cancel);
					this.NavigateError(e);
					cancel = e.Cancel;
				}
				catch (Exception ex)
				{
					this.DoError(this, ADXIEExternalException.Wrap(ex));
				}
			}
		}

		/// <summary>
		/// Asks the browser to show or hide this band (IWebBrowser2.ShowBrowserBar with the class id).
		/// </summary>
		private void ShowBrowserBar(bool show)
		{
			if (this.ieObj != null)
			{
				this.inShowBrowserBar = true;
				try
				{
					this.ieObj.GetType().InvokeMember("ShowBrowserBar", BindingFlags.InvokeMethod, null, this.ieObj,
						new object[] { this.GetType().GUID.ToString("B"), show });
				}
				catch (Exception e)
				{
					this.DoError(this, e);
				}
				finally
				{
					this.inShowBrowserBar = false;
				}
			}
		}

		#endregion

		#region Keyboard shortcuts

		/// <summary>
		/// The position in the list of the enabled shortcut for the given virtual key and the
		/// modifiers now held, or -1. The list is keyed as CollectShortcuts keys it: the upper-cased
		/// normalised ShortcutText, e.g. "CTRL+SHIFT+F5" or "CTRL+D5" (key names as in Keys).
		/// </summary>
		internal static int IndexOfShortcut(SortedList list, int keyCode)
		{
			Keys modifiers = Control.ModifierKeys;
			string prefix = string.Empty;
			if ((modifiers & Keys.Control) != 0)
				prefix += "CTRL+";
			if ((modifiers & Keys.Shift) != 0)
				prefix += "SHIFT+";
			if ((modifiers & Keys.Alt) != 0)
				prefix += "ALT+";
			// One key code can carry several names (Prior and PageUp, Return and Enter ...).
			foreach (string name in Enum.GetNames(typeof(Keys)))
			{
				if ((int)Enum.Parse(typeof(Keys), name) == keyCode)
				{
					int index = list.IndexOfKey(prefix + Globals.ToUpperOBDELIXString(name));
					if (index >= 0 && ((ADXIEKeyboardShortcut)list.GetByIndex(index)).Enabled)
						return index;
				}
			}
			return -1;
		}

		/// <summary>
		/// A keyboard hook's key press (not a release) that matches a shortcut.
		/// </summary>
		private int FindShortcut(int nCode, IntPtr wParam, IntPtr lParam)
		{
			if (nCode < 0 || (lParam.ToInt64() & 0x80000000L) != 0)
				return -1;
			return IndexOfShortcut(this.shortcuts, wParam.ToInt32());
		}

		/// <summary>
		/// Keyboard hook of the control's thread: a shortcut runs at once and the key is swallowed.
		/// </summary>
		internal int GetMsgProc1(int nCode, IntPtr wParam, IntPtr lParam)
		{
			int index = FindShortcut(nCode, wParam, lParam);
			if (index >= 0)
			{
				DoShortcutAction(index);
				return 1;
			}
			return Win32.CallNextHookEx(this.currentWndHook, nCode, wParam, lParam);
		}

		/// <summary>
		/// Keyboard hook of the frame's thread: the shortcut is handed to the control's thread
		/// (SendAsyncProcHandler) and the key is swallowed.
		/// </summary>
		internal int GetMsgProc2(int nCode, IntPtr wParam, IntPtr lParam)
		{
			int index = FindShortcut(nCode, wParam, lParam);
			if (index >= 0 && this.IsHandleCreated)
			{
				this.BeginInvoke(this.sendAsyncProc, new object[] { IntPtr.Zero, 0u, (IntPtr)index, IntPtr.Zero });
				return 1;
			}
			return Win32.CallNextHookEx(this.hostWndHook, nCode, wParam, lParam);
		}

		/// <summary>
		/// Runs the shortcut whose position is dwData.
		/// </summary>
		internal void SendAsyncProcHandler(IntPtr hwnd, uint msg, IntPtr dwData, IntPtr lResult)
		{
			DoShortcutAction(dwData.ToInt32());
		}

		#endregion

		#region Theme

		internal bool IsThemeActive()
		{
			return this.isThemeActive != null && this.isThemeActive();
		}

		internal void DrawThemeParentBackground(IntPtr hwnd, IntPtr hdc, ref Win32.RECT r)
		{
			if (this.drawThemeParentBackground != null)
				this.drawThemeParentBackground(hwnd, hdc, ref r);
		}

		#endregion

		/// <summary>
		/// The hidden window of a bar or toolbar. Its caption is the control's type name, so
		/// SendMessageToAll and FindNativeWindows find every instance. It routes the private
		/// messages 11778/11779 (activate/deactivate), 11780 (show, lParam 1, or hide, 0) and 11781
		/// (connected) to the control, and every other message to DoOnSendMessage.
		/// </summary>
		internal class InternalMessaging : MessagingWindow
		{
			private ADXIEUserControl owner;

			public InternalMessaging(string windowName, ADXIEUserControl owner)
			{
				this.owner = owner;
				CreateParams cp = new CreateParams();
				cp.Caption = windowName;
				this.CreateHandle(cp);
			}

			protected override void WndProc(ref Message m)
			{
				switch (m.Msg)
				{
					case 11778:
						owner.DoIEBarActivate();
						break;
					case 11779:
						owner.DoIEBarDeactivate();
						break;
					case 11780:
						owner.ShowBrowserBar(m.LParam != IntPtr.Zero);
						break;
					case 11781:
						owner.CollectShortcuts();
						owner.DoConnect();
						break;
					default:
						owner.DoOnSendMessage(m);
						break;
				}
				base.WndProc(ref m);
			}
		}
	}

	/// <summary>
	/// Base of the hidden InternalMessaging windows of modules, bars and toolbars: Dispose gives the
	/// window up.
	/// </summary>
	internal class MessagingWindow : NativeWindow, IDisposable
	{
		public void Dispose()
		{
			if (this.Handle == IntPtr.Zero)
				return;
			try
			{
				this.DestroyHandle();
			}
			catch (InvalidCastException)
			{
				// Mono's X11 driver takes every window it destroys for a Control's; a plain
				// NativeWindow can only give its window up there.
				this.ReleaseHandle();
			}
		}
	}
}
