using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Text;

namespace ObroVik.IE
{
	/// <summary>
	/// Puts the module's main-menu items on IE's menu bar: one button per top-level item on the
	/// menu bar's toolbar (the "ToolbarWindow32" named "Menu Bar" in a "ReBarWindow32" of the frame).
	/// The toolbar is subclassed: a press on such a button opens the item's popup under it (or
	/// clicks a plain item), a MainMenuMessageFilterHook moves to the neighbouring menus with the
	/// arrow keys and the mouse (message 11818 back to the toolbar), and the chosen item gets
	/// DoOnClick. Only the module of the active tab answers; the others pass the messages on.
	/// With no items or no menu bar window, ConnectTo does nothing.
	/// </summary>
	internal class MainMenuSubClass : IDisposable
	{
		private const int FirstButtonId = 0x7E00;
		private const int VK_DOWN = 0x28;
		private const uint TBSTATE_ENABLED = 0x04;

		private ADXIEModule module;
		private bool connected;
		private IntPtr hwndMainMenu = IntPtr.Zero;
		private IntPtr oldMainMenuWndProc = IntPtr.Zero;
		private Win32.WndProc newMainMenuWndProc;
		private GCHandle newMainMenuWndProcHandle;
		/// <summary>Toolbar command id → top-level item.</summary>
		private SortedList buttons = new SortedList();
		/// <summary>Menu id → item, for the popup being shown.</summary>
		private SortedList menuItems = new SortedList();

		public MainMenuSubClass(ADXIEModule module)
		{
			this.module = module;
		}

		public void ConnectTo(IntPtr hwndFrame, IntPtr hwndTab, IList items, int ieVersion)
		{
			if (this.connected || items == null || items.Count == 0)
				return;
			this.hwndMainMenu = FindMenuBar(hwndFrame);
			if (this.hwndMainMenu == IntPtr.Zero)
				return;
			int idCommand = FirstButtonId;
			foreach (ADXIECustomMenuItem item in items)
			{
				if (!item.Visible)
					continue;
				// The buttons are added once per frame; the modules of other tabs find them by id.
				if (Win32.SendMessage(this.hwndMainMenu, Win32.TB_COMMANDTOINDEX, idCommand, 0) < 0)
				{
					Win32.TBBUTTON tb = new Win32.TBBUTTON();
					tb.iBitmap = -2; // I_IMAGENONE
					tb.idCommand = idCommand;
					tb.fsState = (byte)TBSTATE_ENABLED;
					tb.fsStyle = (byte)(item is ADXIESeparatorMenuItem ? 0x01 : 0x10 | 0x40); // BTNS_SEP : BTNS_AUTOSIZE | BTNS_SHOWTEXT
					tb.iString = Marshal.StringToHGlobalAuto(item.AsMenuItem.Text).ToInt32();
					Win32.SendMessage(this.hwndMainMenu, Win32.TB_ADDBUTTONS, 1u, ref tb);
				}
				this.buttons[idCommand] = item;
				idCommand++;
			}
			this.newMainMenuWndProc = new Win32.WndProc(this.MainMenuWndProc);
			this.newMainMenuWndProcHandle = GCHandle.Alloc(this.newMainMenuWndProc);
			this.oldMainMenuWndProc = Win32.SetWindowLong(this.hwndMainMenu, Win32.GWL_WNDPROC,
				Marshal.GetFunctionPointerForDelegate(this.newMainMenuWndProc));
			this.connected = true;
		}

		/// <summary>
		/// The subclass is taken back only while it is the toolbar's current procedure; otherwise
		/// (another tab subclassed the toolbar later) it stays in the chain and passes everything on.
		/// </summary>
		public void Dispose()
		{
			if (this.connected)
			{
				this.connected = false;
				IntPtr current = (IntPtr)(int)Win32.GetWindowLong(this.hwndMainMenu, Win32.GWL_WNDPROC);
				if (current == Marshal.GetFunctionPointerForDelegate(this.newMainMenuWndProc))
				{
					Win32.SetWindowLong(this.hwndMainMenu, Win32.GWL_WNDPROC, this.oldMainMenuWndProc);
					this.newMainMenuWndProcHandle.Free();
				}
			}
		}

		private static IntPtr FindMenuBar(IntPtr hwndFrame)
		{
			IntPtr result = IntPtr.Zero;
			Win32.EnumChildWindows(hwndFrame, new Win32.EnumWindowsCallback(delegate(IntPtr hWnd, IntPtr param)
			{
				StringBuilder text = new StringBuilder(256);
				Win32.GetClassName(hWnd, text, text.Capacity);
				if (Globals.CompareOBDELIXStrings(text.ToString(), "ToolbarWindow32"))
				{
					Win32.GetClassName(Win32.GetParent(hWnd), text, text.Capacity);
					if (Globals.CompareOBDELIXStrings(text.ToString(), "ReBarWindow32"))
					{
						Win32.GetWindowText(hWnd, text, text.Capacity);
						if (Globals.CompareOBDELIXStrings(text.ToString(), "Menu Bar"))
						{
							result = hWnd;
							return false;
						}
					}
				}
				return true;
			}), IntPtr.Zero);
			return result;
		}

		private int MainMenuWndProc(IntPtr hwnd, uint msg, int wParam, int lParam)
		{
			if (this.connected && this.module.IsTabActive())
			{
				if (msg == Win32.WM_LBUTTONDOWN)
				{
					POINT pt = new POINT();
					pt.x = (short)(lParam & 0xFFFF);
					pt.y = (short)(lParam >> 16);
					int index = Win32.SendMessage(hwnd, Win32.TB_HITTEST, 0, ref pt);
					if (GetItem(index) != null)
					{
						ShowMenu(index);
						return 0;
					}
				}
				else if (msg == Win32.WM_ADWAT_CBNBUTTONREPLACEKEYDOWN)
				{
					// From the hook: wParam the item whose menu was open and lParam VK_LEFT or
					// VK_RIGHT, or lParam 0 with wParam the item under the mouse.
					int index = (lParam == 0) ? wParam : NextButton(wParam, lParam == Win32.VK_LEFT ? -1 : 1);
					if (index >= 0)
					{
						if (GetItem(index) != null)
							ShowMenu(index);
						else
						{
							// One of IE's own menus: the menu bar opens it on a down arrow.
							Win32.SendMessage(hwnd, Win32.TB_SETHOTITEM, index, 0);
							Win32.PostMessage(hwnd, Win32.WM_KEYDOWN, VK_DOWN, 0);
						}
						return 0;
					}
				}
			}
			return Win32.CallWindowProc(this.oldMainMenuWndProc, hwnd, (int)msg, wParam, lParam);
		}

		private ADXIECustomMenuItem GetItem(int index)
		{
			if (index < 0)
				return null;
			Win32.TBBUTTON tb = new Win32.TBBUTTON();
			Win32.SendMessage(this.hwndMainMenu, Win32.TB_GETBUTTON, (uint)index, ref tb);
			return this.buttons[tb.idCommand] as ADXIECustomMenuItem;
		}

		/// <summary>
		/// The next enabled, visible, non-separator button in the given direction, wrapping round;
		/// -1 when there is none other than the start.
		/// </summary>
		private int NextButton(int index, int step)
		{
			int count = Win32.SendMessage(this.hwndMainMenu, Win32.TB_BUTTONCOUNT, 0, 0);
			for (int i = 1; i < count; i++)
			{
				int next = ((index + step * i) % count + count) % count;
				Win32.TBBUTTON tb = new Win32.TBBUTTON();
				Win32.SendMessage(this.hwndMainMenu, Win32.TB_GETBUTTON, (uint)next, ref tb);
				if (((tb.fsStyle & (int)Win32.TBStyles.BTNS_SEP) != (int)Win32.TBStyles.BTNS_SEP) && ((tb.fsState & (int)Win32.TBStyles.TBSTATE_ENABLED) == (int)Win32.TBStyles.TBSTATE_ENABLED) && ((tb.fsState & (int)Win32.TBStyles.TBSTATE_HIDDEN) != (int)Win32.TBStyles.TBSTATE_HIDDEN))
					return next;
			}
			return -1;
		}

		private void ShowMenu(int index)
		{
			ADXIECustomMenuItem item = GetItem(index);
			if (item.GetItems() == null)
			{
				DoClick(item);
				return;
			}
			Win32.TBBUTTON tb = new Win32.TBBUTTON();
			Win32.SendMessage(this.hwndMainMenu, Win32.TB_GETBUTTON, (uint)index, ref tb);
			Win32.RECT rc = new Win32.RECT();
			Win32.SendMessage(this.hwndMainMenu, Win32.TB_GETRECT, tb.idCommand, ref rc);
			Win32.MapWindowPoints(this.hwndMainMenu, IntPtr.Zero, ref rc, 2);
			Win32.TPMPARAMS tpm = new Win32.TPMPARAMS();
			tpm.cbSize = (uint)Marshal.SizeOf(typeof(Win32.TPMPARAMS));
			tpm.rcExclude = rc;

			IntPtr hMenu = Win32.CreatePopupMenu();
			uint id = 0;
			this.menuItems.Clear();
			FillMenu(hMenu, item.GetItems(), ref id);
			Win32.SendMessage(this.hwndMainMenu, Win32.TB_SETHOTITEM, index, 0);
			MainMenuMessageFilterHook hook = new MainMenuMessageFilterHook();
			int result = 0;
			try
			{
				hook.ActiveCommand = index;
				hook.ConnectTo(hMenu, this.hwndMainMenu);
				result = Win32.TrackPopupMenuEx(hMenu, Win32.TPM_VERTICAL | Win32.TPM_RETURNCMD,
					rc.Left, rc.Bottom, this.hwndMainMenu, ref tpm);
			}
			finally
			{
				hook.Dispose();
				Win32.DestroyMenu(hMenu);
				Win32.SendMessage(this.hwndMainMenu, Win32.TB_SETHOTITEM, -1, 0);
			}
			if (result > 0 && this.menuItems.ContainsKey((uint)result))
				DoClick(this.menuItems[(uint)result] as ADXIECustomMenuItem);
		}

		/// <summary>
		/// Inserts the visible items (sub-popups recursively) with ids 1, 2, ... and records the
		/// clickable ones.
		/// </summary>
		private void FillMenu(IntPtr hMenu, ADXIEMenuItemCollection items, ref uint id)
		{
			uint pos = 0;
			foreach (ADXIECustomMenuItem ci in items)
			{
				if (!ci.Visible)
					continue;
				Win32.MENUITEMINFO mii = ci.GetMenuItemInfo(++id);
				Win32.InsertMenuItem(hMenu, pos++, true, ref mii);
				if (ci.GetItems() != null)
					FillMenu(mii.hSubMenu, ci.GetItems(), ref id);
				else
					this.menuItems[mii.wID] = ci;
			}
		}

		private void DoClick(ADXIECustomMenuItem item)
		{
			try
			{
				item.DoOnClick(null);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}
	}
}
