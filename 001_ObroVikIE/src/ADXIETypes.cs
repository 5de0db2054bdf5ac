using System;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// Values of the ADXIEToolBarPosition enumeration specify where the browser places a toolbar.
	/// </summary>
	[ComVisible(false)]
	public enum ADXIEToolBarPosition
	{
		/// <summary>
		/// The toolbar keeps the position chosen by the browser.
		/// </summary>
		tbpDefault = 0,
		/// <summary>
		/// The toolbar may share a row with other toolbars.
		/// </summary>
		tbpAny = 1,
		/// <summary>
		/// The toolbar starts a new row.
		/// </summary>
		tbpNewRow = 2
	}

	/// <summary>
	/// Values of the ADXIEToolbarDropDownStyle enumeration specify how a Command Bar popup button opens its menu.
	/// </summary>
	[ComVisible(false)]
	public enum ADXIEToolbarDropDownStyle
	{
		/// <summary>
		/// A separate arrow opens the menu; the button itself raises a click.
		/// </summary>
		tdsDropDown = 0,
		/// <summary>
		/// The whole button opens the menu.
		/// </summary>
		tdsWholeDropDown = 1
	}

	/// <summary>
	/// The kind of an owner-drawn menu item.
	/// </summary>
	internal enum MenuItemTypes
	{
		mitUnknown,
		mitCommand,
		mitSubmenu,
		mitSeparator
	}

	/// <summary>
	/// The block a custom menu item's dwItemData points at: the item text and, at offset 4, the status-bar description.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	internal struct CustomMenuData
	{
		public IntPtr lpszText;
		public IntPtr lpszDescription;
	}

	/// <summary>
	/// Windows hook ids (winuser.h WH_*).
	/// </summary>
	internal enum HookType
	{
		WH_MSGFILTER = -1,
		WH_MOUSE = 7
	}

	/// <summary>
	/// A timer that carries the title buffer of a tab message to be posted again.
	/// </summary>
	internal class MyTimer : System.Timers.Timer
	{
		public IntPtr lpData1;
	}
}
