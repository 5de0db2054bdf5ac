using System;

namespace ObroVik.IE
{
	/// <summary>
	/// An owner-drawn menu item as the context-menu code measures and draws it. Internal because it
	/// exposes Win32.SIZE; the sizes are stored by the measuring code for the drawing code.
	/// </summary>
	internal interface IMenuItem
	{
		ADXIEMenuItemCollection Items { get; }
		IntPtr HMenu { get; }
		MenuItemTypes Type { get; }
		Win32.SIZE CheckSize { get; set; }
		Win32.SIZE SeparatorSize { get; set; }
		Win32.SIZE TextSize { get; set; }
		bool HaveShortcut { get; }
		bool IsChecked { get; }
		bool IsGrayed { get; }
		bool IsParent { get; }
		bool IsRadioCheck { get; }
		bool IsSeparator { get; }
		short Id { get; }
		string Description { get; }
		string ShortcutText { get; }
		string Text { get; }
	}
}
