using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// A separator line within the IE context menu. It is inserted like a command item (it takes
	/// the next id from the shared counter, and is owner-drawn from IE 8 on) but has no text and
	/// cannot be clicked.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false), ComVisible(false)]
	public sealed class ADXIEContextMenuSeparatorItem : ADXIECustomContextMenuCommandItem
	{
		private short itemId = 0;
		private IntPtr menuHandle = IntPtr.Zero;

		public ADXIEContextMenuSeparatorItem(IContainer container) : base(container)
		{
		}

		public ADXIEContextMenuSeparatorItem()
		{
		}

		internal override bool GetEnabled() { return false; }
		internal override MenuItemTypes GetItemType() { return MenuItemTypes.mitSeparator; }
		internal override short GetItemId() { return this.itemId; }
		internal override IntPtr GetHMenu() { return this.menuHandle; }

		internal override void DoCreateMenuItem(int hMenu, int defPosition, ADXIEMenuContexts currentContexts, ADXIEExtendedMenuContexts currentExtendedContexts, System.Drawing.Point menuLocation, int ieversion, bool isthemed, ref uint nextId)
		{
			if (hMenu != 0 && this.Visible)
			{
				// Position moves the separator earlier only, as for the command items.
				if ((Position >= 0) && (Position <= defPosition))
					defPosition = Position;
				Win32.MENUITEMINFO mii = new Win32.MENUITEMINFO();
				mii.cbSize = (uint)Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
				mii.wID = nextId = nextId + 1;
				mii.fMask = Win32.MIIM_FTYPE | Win32.MIIM_ID;
				mii.fType = Win32.MFT_SEPARATOR;
				if (ieversion >= 8)
					mii.fType |= Win32.MFT_OWNERDRAW;
				if (Win32.InsertMenuItem(new IntPtr(hMenu), (uint)defPosition, true, ref mii))
				{
					this.itemId = (short)mii.wID;
					this.menuHandle = new IntPtr(hMenu);
				}
			}
		}

		internal override bool DoReleaseMenuItem(int lpHMenu, ADXIEMenuContexts currentContexts, ADXIEExtendedMenuContexts currentExtendedContexts)
		{
			if ((lpHMenu != 0) && (this.menuHandle != IntPtr.Zero) && (lpHMenu == this.menuHandle.ToInt32()))
			{
				if (this.itemId > 0)
					Win32.RemoveMenu(new IntPtr(lpHMenu), (uint)this.itemId, Win32.MF_BYCOMMAND);
				this.itemId = 0;
				this.menuHandle = IntPtr.Zero;
				return true;
			}
			return false;
		}
	}
}
