/*
 * Collects the platform calls, structures, callbacks and message numbers that the IE code uses to
 * subclass toolbar windows, hook menu loops, draw owner-drawn menus, read system metrics and talk
 * to its own windows. The struct layouts follow the 32-bit Windows layouts, as do the int fields
 * and parameters that stand for wParam, lParam and pointer-sized values. Callers fill a struct,
 * pass it by ref to one of the API overloads, and read back what the call wrote. The private
 * message numbers form one table, so the sender and receiver of each message must agree on every
 * value.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using Accessibility;
using ObroVik.IE;

namespace ObroVik.MSO
{
	/// <summary>
	/// Declarations of the Windows API (user32, kernel32, gdi32, comctl32, oleacc) that the IE framework calls,
	/// with the structures, callbacks and constants of the Windows SDK and the private messages the framework
	/// posts to its own windows and to the injected code of the IE frame.
	/// </summary>
	internal static class Win32
	{
		#region Callbacks

		/// <summary>
		/// The window-procedure shape used for subclassing. SetWindowLong with GWL_WNDPROC installs
		/// a pointer to such a delegate, and the delegate must stay referenced for as long as the
		/// window can call it; MainMenuSubClass holds it with a GCHandle.
		/// </summary>
		public delegate int WndProc(IntPtr hwnd, uint msg, int wParam, int lParam);
		/// <summary>
		/// The hook delegates share one signature. Separate types let each SetWindowsHookEx
		/// overload take the matching kind, and every installed delegate must stay referenced until
		/// UnhookWindowsHookEx.
		/// </summary>
		public delegate int KeyboardHookProc(int nCode, IntPtr wParam, IntPtr lParam);
		public delegate int CallMsgFilter(int nCode, IntPtr wParam, IntPtr lParam);
		public delegate int CallWndRetHookProc(int nCode, IntPtr wParam, IntPtr lParam);
		public delegate int CallWndHookProc(int nCode, IntPtr wParam, IntPtr lParam);
		public delegate int MouseHookProc(int nCode, IntPtr wParam, IntPtr lParam);
		/// <summary>
		/// Return true to go on enumerating and false to stop; FindMenuBar returns false once it
		/// has found the menu bar.
		/// </summary>
		public delegate bool EnumWindowsCallback(IntPtr hWnd, IntPtr lParam);
		public delegate void SendAsyncProc(IntPtr hwnd, uint msg, IntPtr dwData, IntPtr lResult);

		#endregion

		#region Structures

		/// <summary>
		/// Window and screen rectangles. Right and Bottom lie one past the last pixel, so width is
		/// Right - Left. The four ints are two points in a row, which is why MapWindowPoints
		/// converts it with cPoints 2.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct RECT
		{
			public int Left;
			public int Top;
			public int Right;
			public int Bottom;

			public RECT(int left, int top, int right, int bottom)
			{
				Left = left;
				Top = top;
				Right = right;
				Bottom = bottom;
			}
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct SIZE
		{
			public int cX;
			public int cY;

			public static readonly SIZE Empty = new SIZE();
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct MARGINS
		{
			public int cxLeftWidth;
			public int cxRightWidth;
			public int cyTopHeight;
			public int cyBottomHeight;
		}

		/// <summary>
		/// cbSize must be set to the struct's marshalled size, and fMask chooses which of the other
		/// fields the menu functions read or write. dwTypeData holds the text pointer and cch its
		/// length.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct MENUITEMINFO
		{
			public uint cbSize;
			public uint fMask;
			public uint fType;
			public uint fState;
			public uint wID;
			public IntPtr hSubMenu;
			public IntPtr hbmpChecked;
			public IntPtr hbmpUnchecked;
			public IntPtr dwItemData;
			public IntPtr dwTypeData;
			public uint cch;
			public IntPtr hbmpItem;
		}

		/// <summary>
		/// Read from the lParam of WM_DRAWITEM. For a menu, CtlType is ODT_MENU, itemAction tells
		/// whether the whole item or only its selection is to be drawn, and itemState carries flags
		/// such as ODS_SELECTED.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct DRAWITEMSTRUCT
		{
			public uint CtlType;
			public uint CtlID;
			public uint itemID;
			public uint itemAction;
			public uint itemState;
			public IntPtr hwndItem;
			public IntPtr hDC;
			public RECT rcItem;
			public IntPtr itemData;
		}

		/// <summary>
		/// Read from the lParam of WM_MEASUREITEM; the owner writes itemWidth and itemHeight back
		/// into the same memory to size the item.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct MEASUREITEMSTRUCT
		{
			public uint CtlType;
			public uint CtlID;
			public uint itemID;
			public uint itemWidth;
			public uint itemHeight;
			public IntPtr itemData;
		}

		/// <summary>
		/// Filled by GetObject from a bitmap handle; bmBits is zero unless the bitmap is a DIB
		/// section.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct BITMAP
		{
			public int bmType;
			public int bmWidth;
			public int bmHeight;
			public int bmWidthBytes;
			public ushort bmPlanes;
			public ushort bmBitsPixel;
			public IntPtr bmBits;
		}

		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
		public struct LOGFONT
		{
			public int lfHeight;
			public int lfWidth;
			public int lfEscapement;
			public int lfOrientation;
			public int lfWeight;
			public byte lfItalic;
			public byte lfUnderline;
			public byte lfStrikeOut;
			public byte lfCharSet;
			public byte lfOutPrecision;
			public byte lfClipPrecision;
			public byte lfQuality;
			public byte lfPitchAndFamily;
			/// <summary>
			/// Exactly 32 UTF-16 units including the terminator, so a face name keeps at most 31
			/// characters.
			/// </summary>
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
			public string lfFaceName;
		}

		/// <summary>NONCLIENTMETRICS as Windows XP knows it.</summary>
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
		public struct NONCLIENTMETRICS_XP
		{
			/// <summary>
			/// cbSize tells SystemParametersInfo which layout the buffer has. Windows XP rejects
			/// the larger Vista size, so the XP layout is the one to pass there.
			/// </summary>
			public uint cbSize;
			public int iBorderWidth;
			public int iScrollWidth;
			public int iScrollHeight;
			public int iCaptionWidth;
			public int iCaptionHeight;
			public LOGFONT lfCaptionFont;
			public int iSmCaptionWidth;
			public int iSmCaptionHeight;
			public LOGFONT lfSmCaptionFont;
			public int iMenuWidth;
			public int iMenuHeight;
			public LOGFONT lfMenuFont;
			public LOGFONT lfStatusFont;
			public LOGFONT lfMessageFont;
		}

		/// <summary>NONCLIENTMETRICS from Windows Vista on (one more field).</summary>
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
		public struct NONCLIENTMETRICS_Vista
		{
			public uint cbSize;
			public int iBorderWidth;
			public int iScrollWidth;
			public int iScrollHeight;
			public int iCaptionWidth;
			public int iCaptionHeight;
			public LOGFONT lfCaptionFont;
			public int iSmCaptionWidth;
			public int iSmCaptionHeight;
			public LOGFONT lfSmCaptionFont;
			public int iMenuWidth;
			public int iMenuHeight;
			public LOGFONT lfMenuFont;
			public LOGFONT lfStatusFont;
			public LOGFONT lfMessageFont;
			/// <summary>
			/// The one field beyond the XP layout, 4 bytes more.
			/// </summary>
			public int iPaddedBorderWidth;
		}

		/// <summary>MSG; a class so that it can be filled by Marshal.PtrToStructure(IntPtr, object).</summary>
		[StructLayout(LayoutKind.Sequential)]
		public class Msg
		{
			/// <summary>
			/// wParam and lParam as int match the 32-bit MSG layout that PtrToStructure reads.
			/// </summary>
			public IntPtr hwnd;
			public int message;
			public int wParam;
			public int lParam;
			public int time;
			public POINT pt;
		}

		/// <summary>NMHDR; a class so that it can be filled by Marshal.PtrToStructure(IntPtr, object).</summary>
		[StructLayout(LayoutKind.Sequential)]
		public class NMHDR
		{
			/// <summary>
			/// The header at the start of every WM_NOTIFY lParam. code holds a notification such as
			/// TBN_DROPDOWN, and the longer NMTBHOTITEM and NMTOOLBAR begin with the same three
			/// fields.
			/// </summary>
			public IntPtr hwndFrom;
			public int idFrom;
			public int code;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct NMTBHOTITEM
		{
			public IntPtr hwndFrom;
			public int idFrom;
			public int code;
			/// <summary>
			/// The old and new hot command ids of TBN_HOTITEMCHANGE; dwFlags says what caused the
			/// change.
			/// </summary>
			public int idOld;
			public int idNew;
			public uint dwFlags;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct NMTOOLBAR
		{
			public IntPtr hwndFrom;
			public int idFrom;
			public int code;
			public int iItem;
			public TBBUTTON tbButton;
			public int cchText;
			public IntPtr pszText;
			public RECT rcButton;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct TBBUTTON
		{
			/// <summary>
			/// iBitmap -2 is I_IMAGENONE, as ConnectTo uses it. The two reserved bytes pad the
			/// struct to a 4-byte boundary, and iString holds either a string index or a string
			/// pointer cut to int.
			/// </summary>
			public int iBitmap;
			public int idCommand;
			public byte fsState;
			public byte fsStyle;
			public byte bReserved0;
			public byte bReserved1;
			public int dwData;
			public int iString;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct TBBUTTONINFO
		{
			/// <summary>
			/// dwMask selects which fields TB_GETBUTTONINFO or TB_SETBUTTONINFO handle (TBIF_IMAGE,
			/// TBIF_TEXT, TBIF_STYLE); cbSize must be set first.
			/// </summary>
			public int cbSize;
			public uint dwMask;
			public int idCommand;
			public int iImage;
			public byte fsState;
			public byte fsStyle;
			public ushort cx;
			public IntPtr lParam;
			public IntPtr pszText;
			public int cchText;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct TPMPARAMS
		{
			/// <summary>
			/// rcExclude is in screen coordinates. TrackPopupMenuEx places the popup so that it
			/// does not cover this rectangle, which in ShowMenu is the toolbar button mapped by
			/// MapWindowPoints.
			/// </summary>
			public uint cbSize;
			public RECT rcExclude;
		}

		/// <summary>MOUSEHOOKSTRUCT; a class so that it can be filled by Marshal.PtrToStructure(IntPtr, object).</summary>
		[StructLayout(LayoutKind.Sequential)]
		public class MOUSEHOOKSTRUCT
		{
			/// <summary>
			/// Read from the lParam of a mouse hook; pt is in screen coordinates, and hwnd is the
			/// window that will get the message.
			/// </summary>
			public POINT pt;
			public IntPtr hwnd;
			public uint wHitTestCode;
			public IntPtr dwExtraInfo;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct REBARBANDINFO
		{
			/// <summary>
			/// Used with the rebar's band messages; fMask selects the fields, and cbSize must be
			/// set before the call.
			/// </summary>
			public uint cbSize;
			public uint fMask;
			public uint fStyle;
			public uint clrFore;
			public uint clrBack;
			public IntPtr lpText;
			public uint cch;
			public int iImage;
			public IntPtr hwndChild;
			public uint cxMinChild;
			public uint cyMinChild;
			public uint cx;
			public IntPtr hbmBack;
			public uint wID;
			public uint cyChild;
			public uint cyMaxChild;
			public uint cyIntegral;
			public uint cxIdeal;
			public IntPtr lParam;
			public uint cxHeader;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct COPYDATASTRUCT
		{
			/// <summary>
			/// dwData tags the data, cbData is its length in bytes and lpData points to it. The
			/// receiver may read the data only while handling WM_COPYDATA.
			/// </summary>
			public IntPtr dwData;
			public uint cbData;
			public IntPtr lpData;
		}

		/// <summary>The windows of a tab, sent to the IE frame in WM_COPYDATA.</summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct MESSAGEDATAREC
		{
			/// <summary>
			/// Window handles as uint, the size they have in a 32-bit process.
			/// </summary>
			public uint nativeHWnd;
			public uint tabHWnd;
		}

		/// <summary>The data of WM_COPYDATA to the IE frame: the module's atom and the windows of the tab.</summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct REMOTEDATAREC
		{
			/// <summary>
			/// The atom comes first, followed by the two handles: 12 bytes in all.
			/// </summary>
			public uint atom;
			public MESSAGEDATAREC data;
		}

		#endregion

		#region Enumerations

		public enum AccStateEnum
		{
			/// <summary>
			/// Accessible role numbers: 0x25 is a page tab and 0x2B a push button.
			/// </summary>
			ROLE_SYSTEM_PAGETAB = 0x25,
			ROLE_SYSTEM_PUSHBUTTON = 0x2B
		}

		/// <summary>
		/// The same numbers as several int constants below, as an enum. WM_ADXDISPLAYMENU is not a
		/// separate message but 11818 again.
		/// </summary>
		public enum Msgs
		{
			WM_CANCELMODE = 0x1F,
			WM_KEYDOWN = 0x100,
			WM_KEYUP = 0x101,
			WM_INITMENUPOPUP = 0x117,
			WM_MOUSEMOVE = 0x200,
			WM_LBUTTONDOWN = 0x201,
			WM_LBUTTONUP = 0x202,
			TB_GETBUTTON = 0x417,
			TB_BUTTONCOUNT = 0x418,
			TB_HITTEST = 0x445,
			/// <summary>The same message as <see cref="Win32.WM_ADWAT_CBNBUTTONREPLACEKEYDOWN"/>.</summary>
			WM_ADXDISPLAYMENU = WM_ADWAT_CBNBUTTONREPLACEKEYDOWN
		}

		public enum TBIF
		{
			TBIF_IMAGE = 0x1,
			TBIF_TEXT = 0x2,
			TBIF_STYLE = 0x8
		}

		public enum TBSTATE
		{
			TBSTATE_PRESSED = 0x2,
			TBSTATE_ENABLED = 0x4,
			TBSTATE_HIDDEN = 0x8
		}

		/// <summary>
		/// BTNS_WHOLEDROPDOWN makes the whole button open its dropdown, while BTNS_DROPDOWN adds a
		/// separate arrow part.
		/// </summary>
		public enum TBSTYLE
		{
			BTNS_CHECK = 0x2,
			BTNS_DROPDOWN = 0x8,
			BTNS_SHOWTEXT = 0x40,
			BTNS_WHOLEDROPDOWN = 0x80
		}

		/// <summary>
		/// Mixes a style bit with state bits: BTNS_SEP is tested against TBBUTTON.fsStyle and the
		/// two TBSTATE values against fsState, as NextButton does.
		/// </summary>
		public enum TBStyles
		{
			BTNS_SEP = 0x1,
			TBSTATE_ENABLED = 0x4,
			TBSTATE_HIDDEN = 0x8
		}

		public enum VIRTUALKEYS
		{
			VK_DOWN = 0x28
		}

		#endregion

		#region Constants

		/// <summary>
		/// TRUE, and the HRESULTs S_OK (0) and S_FALSE (1). Both HRESULTs are success codes, so a
		/// check for failure must look for negative values, not for non-zero ones.
		/// </summary>
		public const int TRUE = 1;
		public const int S_OK = 0;
		public const int S_FALSE = 1;

		/// <summary>
		/// Index for Get/SetWindowLong: -4 reads or replaces the window procedure. SetWindowLong
		/// returns the previous procedure, which must be kept to pass messages on through
		/// CallWindowProc.
		/// </summary>
		public const int GWL_WNDPROC = -4;
		public const int GWL_STYLE = -16;
		public const uint WS_CHILD = 0x40000000;
		public const int SW_SHOWNOACTIVATE = 4;

		/// <summary>
		/// Hook types. A WH_MSGFILTER hook sees the messages of its thread's modal loops, and nCode
		/// MSGF_MENU (2) marks those of a menu, so a menu hook can react to keys while
		/// TrackPopupMenuEx runs.
		/// </summary>
		public const int WH_MSGFILTER = -1;
		public const int WH_KEYBOARD = 2;
		public const int WH_CALLWNDPROC = 4;
		public const int WH_CALLWNDPROCRET = 12;
		public const int MSGF_MENU = 2;
		/// <summary>
		/// Object id for AccessibleObjectFromWindow that asks for the window's client area.
		/// </summary>
		public const int OBJID_CLIENT = -4;
		/// <summary>CHILDID_SELF: the accessible object itself rather than one of its children.</summary>
		public static object VariantSelf = 0;

		/// <summary>
		/// Standard window messages. WM_NOTIFY carries an NMHDR in lParam, WM_DRAWITEM and
		/// WM_MEASUREITEM carry the structs above, and WM_COPYDATA carries a COPYDATASTRUCT.
		/// </summary>
		public const int WM_DRAWITEM = 0x2B;
		public const int WM_MEASUREITEM = 0x2C;
		public const int WM_COPYDATA = 0x4A;
		public const int WM_NOTIFY = 0x4E;
		public const int WM_CONTEXTMENU = 0x7B;
		public const int WM_NCDESTROY = 0x82;
		public const int WM_KEYDOWN = 0x100;
		public const int WM_KEYUP = 0x101;
		public const int WM_COMMAND = 0x111;
		public const int WM_INITMENUPOPUP = 0x117;
		public const int WM_MENUSELECT = 0x11F;
		public const int WM_MOUSEMOVE = 0x200;
		public const int WM_LBUTTONDOWN = 0x201;
		public const int WM_LBUTTONUP = 0x202;
		public const int WM_RBUTTONUP = 0x205;
		public const int WM_ENTERMENULOOP = 0x211;
		public const int WM_EXITMENULOOP = 0x212;
		public const int WM_THEMECHANGED = 0x31A;

		/// <summary>
		/// MFS_ENABLED, MFS_UNCHECKED, MF_STRING and MF_BYCOMMAND are 0, so they mean the absence
		/// of the other bits and cannot be tested with &amp;. MFS_GRAYED and MFS_DISABLED share the
		/// two bits 0x3, so state &amp; 0x3 being non-zero means the item is not enabled.
		/// </summary>
		public const uint MFS_ENABLED = 0x0;
		public const uint MFS_UNCHECKED = 0x0;
		public const uint MFS_GRAYED = 0x3;
		public const uint MFS_DISABLED = 0x3;
		public const uint MFS_CHECKED = 0x8;
		public const uint MFS_HILITE = 0x80;
		public const uint MFT_OWNERDRAW = 0x100;
		public const uint MFT_RADIOCHECK = 0x200;
		public const uint MFT_SEPARATOR = 0x800;
		public const uint MF_STRING = 0x0;
		public const uint MF_BYCOMMAND = 0x0;
		public const uint MF_POPUP = 0x10;
		public const uint MF_HILITE = 0x80;
		public const uint MIIM_STATE = 0x1;
		public const uint MIIM_ID = 0x2;
		public const uint MIIM_DATA = 0x20;
		public const uint MIIM_STRING = 0x40;
		public const uint MIIM_FTYPE = 0x100;
		/// <summary>
		/// With TPM_RETURNCMD, TrackPopupMenuEx returns the chosen id instead of sending
		/// WM_COMMAND, and 0 when the menu closes without a choice, so no item id may be 0.
		/// TPM_VERTICAL makes it keep rcExclude uncovered vertically first.
		/// </summary>
		public const uint TPM_VERTICAL = 0x40;
		public const uint TPM_RETURNCMD = 0x100;

		/// <summary>
		/// Owner-draw values read from DRAWITEMSTRUCT: CtlType ODT_MENU, itemAction ODA_*,
		/// itemState ODS_*.
		/// </summary>
		public const uint ODT_MENU = 1;
		public const uint ODA_DRAWENTIRE = 0x1;
		public const uint ODA_SELECT = 0x2;
		public const uint ODS_SELECTED = 0x1;
		public const uint ODS_HOTLIGHT = 0x40;
		/// <summary>
		/// DrawText format flags; DT_VCENTER takes effect only together with DT_SINGLELINE.
		/// </summary>
		public const uint DT_LEFT = 0x0;
		public const uint DT_RIGHT = 0x2;
		public const uint DT_VCENTER = 0x4;
		public const uint DT_SINGLELINE = 0x20;
		/// <summary>
		/// DrawFrameControl with DFC_MENU draws the check mark (DFCS_MENUCHECK) or the radio bullet
		/// (DFCS_MENUBULLET) into the given rectangle.
		/// </summary>
		public const uint DFC_MENU = 2;
		public const uint DFCS_MENUCHECK = 0x1;
		public const uint DFCS_MENUBULLET = 0x2;
		public const int TRANSPARENT = 1;
		/// <summary>
		/// GetSystemMetrics indexes: the menu bar height and the size of a menu check mark.
		/// </summary>
		public const int SM_CYMENU = 15;
		public const int SM_CXMENUCHECK = 71;
		public const int SM_CYMENUCHECK = 72;
		/// <summary>
		/// The SystemParametersInfo action that fills a NONCLIENTMETRICS, which includes
		/// lfMenuFont.
		/// </summary>
		public const uint SPI_GETNONCLIENTMETRICS = 0x29;

		/// <summary>
		/// VK_LEFT and VK_RIGHT are the lParam values that come with 11818 when the arrow keys move
		/// between menus.
		/// </summary>
		public const int VK_RETURN = 0x0D;
		public const int VK_LEFT = 0x25;
		public const int VK_RIGHT = 0x27;

		/// <summary>
		/// Toolbar messages are WM_USER (0x400) plus an offset. TB_COMMANDTOINDEX gives -1 for an
		/// unknown command id, which ConnectTo relies on to add each button only once.
		/// </summary>
		public const int TB_SETSTATE = 0x411;
		public const int TB_GETSTATE = 0x412;
		public const int TB_GETBUTTON = 0x417;
		public const int TB_BUTTONCOUNT = 0x418;
		public const int TB_COMMANDTOINDEX = 0x419;
		public const int TB_SETIMAGELIST = 0x430;
		public const int TB_GETIMAGELIST = 0x431;
		public const int TB_GETRECT = 0x433;
		public const int TB_GETBUTTONINFO = 0x43F;
		public const int TB_SETBUTTONINFO = 0x440;
		public const int TB_ADDBUTTONS = 0x444;
		public const int TB_HITTEST = 0x445;
		public const int TB_SETHOTITEM = 0x448;
		/// <summary>
		/// Toolbar notifications count down from TBN_FIRST (-700): TBN_DROPDOWN is -710 and
		/// TBN_HOTITEMCHANGE -713. TTN_GETDISPINFO (-530) is the Unicode tooltip request, TTN_FIRST
		/// (-520) minus 10.
		/// </summary>
		public const int TBN_ENDADJUST = -704;
		public const int TBN_QUERYINSERT = -706;
		public const int TBN_QUERYDELETE = -707;
		public const int TBN_DROPDOWN = -710;
		public const int TBN_HOTITEMCHANGE = -713;
		public const int TBN_GETBUTTONINFO = -720;
		public const int TBN_INITCUSTOMIZE = -723;
		public const int TTN_GETDISPINFO = -530;

		/// <summary>
		/// Status bar messages, again based on WM_USER; SB_SETTEXT 0x40B is the Unicode
		/// SB_SETTEXTW.
		/// </summary>
		public const int SB_SETTEXT = 0x40B;
		public const int SB_GETTEXTLENGTHW = 0x40C;
		public const int SB_GETTEXTW = 0x40D;
		public const int SB_ISSIMPLE = 0x40E;

		#endregion

		#region Private messages

		// Module window -> DirectUI window of the tab band, and the reply back with the same number
		// (ADXIEModule's TabActivate/TabFirst/TabNext/TabPrev messages).
		public const int WM_ADWATCHECKQUICKTAB = 11783;
		/// <summary>Activates the first page tab (ADXIEModule's TabFirstMessage).</summary>
		public const int WM_ADWATQUICKTABCLOSE = 11787;
		/// <summary>
		/// All private numbers lie in the WM_USER range (0x0400 to 0x7FFF), so they mean something
		/// only to windows that expect them, and each needs the same value on the sending and
		/// receiving side.
		/// </summary>
		public const int WM_ADWATQUICKTABFOCUS = 11789;
		public const int WM_ADWATCHECKQUICKTABFOCUS = 11790;
		// Module -> module window (replies of the main thread).
		public const int WM_ADWAT_CBNBUTTONCLICKEVENT = 11796;
		public const int WM_ADWAT_CBNBUTTONCLICKEVENTMENU = 11797;
		public const int WM_ADWAT_CBNBUTTONGETPOPUP = 11798;
		public const int WM_ADWATCUSTOMLBTNDOWN = 11799;
		// Tab band -> module window.
		public const int WM_ADXSELTAB = 11800;
		public const int WM_ADXCLOSETAB = 11801;
		public const int WM_ADXBEFORENAVIGATETAB = 11802;
		public const int WM_ADXNAVIGATECOMPLETETAB = 11803;
		// ADXIECustomCommand -> commands window (ADXIECustomCommand's xmcIE* messages).
		public const int WM_ADWAT_SETIOBJECTENABLED = 11806;
		public const int WM_ADWAT_SETIOBJECTHIDDEN = 11807;
		public const int WM_ADWAT_SETICOMMANDTOOLTIP = 11808;
		public const int WM_ADWAT_SETICOMMANDCHECKED = 11810;
		public const int WM_ADWAT_SETICOMMANDTEXT = 11811;
		public const int WM_ADWAT_SETICOMMANDICON = 11812;
		public const int WM_ADWAT_SETICOMMANDICON_LARGEIMAGE = 11813;
		public const int WM_ADWAT_SETICOMMANDSTYLE = 11814;
		public const int WM_ADWAT_CBNBUTTONSHIFTMENU = 11815;
		public const int WM_ADWAT_FILTERHOOK = 11816;
		/// <summary>Menu hook -> toolbar: wParam the button, lParam the key direction (the 11818 of the main menu hook).</summary>
		public const int WM_ADWAT_CBNBUTTONREPLACEKEYDOWN = 11818;
		// Main thread -> IE frame, caught by the main thread's own hook.
		public const int WM_ADWATABCTRLFIND = 11824;
		public const int WM_ADWATABBASECHANGESUBCL = 11825;
		public const int WM_ADWATBLSETUPHOOKY = 11826;
		public const int WM_ADWATMOUSESETUPHOOKY = 11827;
		public const int WM_ADWAKEYSETUPHOOK = 11828;
		// Main thread -> DirectUI window of the tab band.
		public const int WM_ADXTHREADGETQUICKTAB = 11829;
		public const int WM_ADXTHREADQUICKTAB = 11830;

		#endregion

		#region Functions

		/// <summary>
		/// Packs two 16-bit halves into one int as MAKELONG does. Low 10 and high 20 give (20
		/// &lt;&lt; 16) | 10 = 1310730. A negative low such as -1 is masked to 0xFFFF, while high
		/// is shifted as it is, so its bits above 15 are lost.
		/// </summary>
		public static int MakeLong(int low, int high)
		{
			return (high << 16) | (low & 0xffff);
		}

		/// <summary>
		/// AccessibleChildren fills rgvarChildren with up to cChildren entries, starting at
		/// iChildStart, and reports the count in pcObtained. Each entry is an IAccessible or a
		/// child id.
		/// </summary>
		[DllImport("oleacc.dll")]
		public static extern int AccessibleChildren(IAccessible paccContainer, int iChildStart, int cChildren, [Out] object[] rgvarChildren, out int pcObtained);
		[DllImport("oleacc.dll")]
		public static extern int AccessibleObjectFromWindow(IntPtr hwnd, int dwObjectID, ref Guid riid, ref IAccessible ppvObject);

		[DllImport("kernel32.dll")]
		public static extern int GetCurrentThreadId();
		/// <summary>
		/// LoadLibrary and FreeLibrary count references, so every successful load needs one
		/// FreeLibrary. GetProcAddress takes an ANSI name, hence ExactSpelling with no A/W suffix.
		/// </summary>
		[DllImport("kernel32.dll", CharSet = CharSet.Unicode, EntryPoint = "LoadLibraryW")]
		public static extern IntPtr LoadLibrary(string lpFileName);
		[DllImport("kernel32.dll", CharSet = CharSet.Ansi, ExactSpelling = true)]
		public static extern IntPtr GetProcAddress(IntPtr hModule, string lpProcName);
		[DllImport("kernel32.dll")]
		public static extern bool FreeLibrary(IntPtr hModule);

		[DllImport("comctl32.dll")]
		public static extern int ImageList_Add(IntPtr himl, IntPtr hbmImage, IntPtr hbmMask);
		[DllImport("comctl32.dll")]
		public static extern bool ImageList_GetIconSize(IntPtr himl, ref int cx, ref int cy);
		[DllImport("comctl32.dll")]
		public static extern int ImageList_GetImageCount(IntPtr himl);

		/// <summary>
		/// GDI calls. A DC from CreateCompatibleDC is freed with DeleteDC and one from GetDC with
		/// ReleaseDC, and an object replaced by SelectObject is selected back before its DC goes.
		/// </summary>
		[DllImport("gdi32.dll")]
		public static extern bool BitBlt(IntPtr hdc, int x, int y, int cx, int cy, IntPtr hdcSrc, int x1, int y1, uint rop);
		[DllImport("gdi32.dll")]
		public static extern IntPtr CreateCompatibleBitmap(IntPtr hdc, int cx, int cy);
		[DllImport("gdi32.dll")]
		public static extern IntPtr CreateCompatibleDC(IntPtr hdc);
		[DllImport("gdi32.dll", CharSet = CharSet.Unicode, EntryPoint = "CreateFontIndirectW")]
		public static extern IntPtr CreateFontIndirect(ref LOGFONT lplf);
		[DllImport("gdi32.dll")]
		public static extern bool DeleteDC(IntPtr hdc);
		[DllImport("gdi32.dll")]
		public static extern bool DeleteObject(IntPtr ho);
		[DllImport("gdi32.dll", EntryPoint = "GetObjectW")]
		public static extern int GetObject(IntPtr h, int c, ref BITMAP pv);
		[DllImport("gdi32.dll", CharSet = CharSet.Unicode, EntryPoint = "GetTextExtentPoint32W")]
		public static extern bool GetTextExtentPoint32(IntPtr hdc, string lpString, int c, ref SIZE psizl);
		[DllImport("gdi32.dll")]
		public static extern bool RestoreDC(IntPtr hdc, int nSavedDC);
		[DllImport("gdi32.dll")]
		public static extern int SaveDC(IntPtr hdc);
		[DllImport("gdi32.dll")]
		public static extern IntPtr SelectObject(IntPtr hdc, IntPtr h);
		[DllImport("gdi32.dll")]
		public static extern uint SetBkColor(IntPtr hdc, uint color);
		[DllImport("gdi32.dll")]
		public static extern int SetBkMode(IntPtr hdc, int mode);
		[DllImport("gdi32.dll")]
		public static extern uint SetTextColor(IntPtr hdc, uint color);

		/// <summary>
		/// Passes a hook message on; the hook handle is the int that SetWindowsHookEx returned.
		/// </summary>
		[DllImport("user32.dll")]
		public static extern int CallNextHookEx(int hhk, int nCode, IntPtr wParam, IntPtr lParam);
		/// <summary>
		/// Hands a message to the procedure that subclassing replaced, as MainMenuWndProc does for
		/// everything it does not handle.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "CallWindowProcW")]
		public static extern int CallWindowProc(IntPtr lpPrevWndFunc, IntPtr hWnd, int msg, int wParam, int lParam);
		[DllImport("user32.dll")]
		public static extern IntPtr CreatePopupMenu();
		[DllImport("user32.dll")]
		public static extern bool DestroyMenu(IntPtr hMenu);
		[DllImport("user32.dll", EntryPoint = "DispatchMessageW")]
		public static extern IntPtr DispatchMessage(ref MSG lpMsg);
		[DllImport("user32.dll")]
		public static extern bool DrawFrameControl(IntPtr hdc, ref RECT lprc, uint uType, uint uState);
		[DllImport("user32.dll", CharSet = CharSet.Unicode, EntryPoint = "DrawTextW")]
		public static extern int DrawText(IntPtr hdc, string lpchText, int cchText, ref RECT lprc, uint format);
		/// <summary>
		/// Enumerates all descendants, not only direct children, which is why FindMenuBar also
		/// checks the parent's class.
		/// </summary>
		[DllImport("user32.dll")]
		public static extern bool EnumChildWindows(IntPtr hWndParent, EnumWindowsCallback lpEnumFunc, IntPtr lParam);
		[DllImport("user32.dll")]
		public static extern int FillRect(IntPtr hDC, ref RECT lprc, IntPtr hbr);
		[DllImport("user32.dll", CharSet = CharSet.Unicode, EntryPoint = "GetClassNameW")]
		public static extern int GetClassName(IntPtr hWnd, StringBuilder lpClassName, int nMaxCount);
		[DllImport("user32.dll")]
		public static extern IntPtr GetDC(IntPtr hWnd);
		[DllImport("user32.dll")]
		public static extern IntPtr GetDlgItem(IntPtr hDlg, int nIDDlgItem);
		[DllImport("user32.dll")]
		public static extern IntPtr GetFocus();
		[DllImport("user32.dll")]
		public static extern int GetMenuItemCount(IntPtr hMenu);
		[DllImport("user32.dll")]
		public static extern uint GetMenuItemID(IntPtr hMenu, int nPos);
		[DllImport("user32.dll", EntryPoint = "GetMenuItemInfoW")]
		public static extern bool GetMenuItemInfo(IntPtr hMenu, uint item, bool fByPosition, ref MENUITEMINFO lpmii);
		[DllImport("user32.dll")]
		public static extern IntPtr GetParent(IntPtr hWnd);
		[DllImport("user32.dll")]
		public static extern uint GetSysColor(int nIndex);
		[DllImport("user32.dll")]
		public static extern IntPtr GetSysColorBrush(int nIndex);
		[DllImport("user32.dll")]
		public static extern int GetSystemMetrics(int nIndex);
		/// <summary>
		/// Returns uint, so code that compares the result with a pointer casts it through int.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "GetWindowLongW")]
		public static extern uint GetWindowLong(IntPtr hWnd, int nIndex);
		[DllImport("user32.dll")]
		public static extern int GetWindowRect(IntPtr hWnd, ref RECT lpRect);
		[DllImport("user32.dll", CharSet = CharSet.Unicode, EntryPoint = "GetWindowTextW")]
		public static extern int GetWindowText(IntPtr hWnd, StringBuilder lpString, int nMaxCount);
		[DllImport("user32.dll")]
		public static extern int GetWindowThreadProcessId(IntPtr hWnd, IntPtr lpdwProcessId);
		[DllImport("user32.dll")]
		public static extern int GetWindowThreadProcessId(IntPtr hWnd, ref uint lpdwProcessId);
		[DllImport("user32.dll")]
		public static extern bool HiliteMenuItem(IntPtr hWnd, IntPtr hMenu, int uIDHiliteItem, uint uHilite);
		[DllImport("user32.dll", EntryPoint = "InsertMenuItemW")]
		public static extern bool InsertMenuItem(IntPtr hmenu, uint item, bool fByPosition, ref MENUITEMINFO lpmi);
		[DllImport("user32.dll")]
		public static extern bool IsRectEmpty(ref RECT lprc);
		[DllImport("user32.dll")]
		public static extern int IsWindowVisible(IntPtr hWnd);
		/// <summary>
		/// With hWndTo zero the points are mapped to screen coordinates, and cPoints 2 treats the
		/// RECT as its two corner points.
		/// </summary>
		[DllImport("user32.dll")]
		public static extern int MapWindowPoints(IntPtr hWndFrom, IntPtr hWndTo, ref RECT lpPoints, int cPoints);
		/// <summary>
		/// Returns the zero-based position of the item at ptScreen, or -1 when there is none.
		/// </summary>
		[DllImport("user32.dll")]
		public static extern int MenuItemFromPoint(IntPtr hWnd, IntPtr hMenu, POINT ptScreen);
		[DllImport("user32.dll")]
		public static extern bool OffsetRect(ref RECT lprc, int dx, int dy);
		/// <summary>
		/// lpMsg must point to a buffer large enough for a MSG, which the Msg class can read back
		/// with Marshal.PtrToStructure.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "PeekMessageW")]
		public static extern bool PeekMessage(IntPtr lpMsg, IntPtr hWnd, int wMsgFilterMin, int wMsgFilterMax, int wRemoveMsg);
		[DllImport("user32.dll", EntryPoint = "PostMessageW")]
		public static extern int PostMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);
		[DllImport("user32.dll", EntryPoint = "PostMessageW")]
		public static extern int PostMessage(IntPtr hWnd, uint msg, int wParam, int lParam);
		[DllImport("user32.dll")]
		public static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);
		[DllImport("user32.dll")]
		public static extern bool RemoveMenu(IntPtr hMenu, uint uPosition, uint uFlags);
		[DllImport("user32.dll")]
		public static extern bool ScreenToClient(IntPtr hWnd, ref POINT lpPoint);
		/// <summary>
		/// SendMessage waits until the target window has processed the message. The ref overloads
		/// pass the address of the caller's struct, so the window writes its answer there before
		/// the call returns.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "SendMessageW")]
		public static extern int SendMessage(IntPtr hWnd, uint msg, int wParam, int lParam);
		[DllImport("user32.dll", EntryPoint = "SendMessageW")]
		public static extern int SendMessage(IntPtr hWnd, uint msg, int wParam, ref RECT lParam);
		[DllImport("user32.dll", EntryPoint = "SendMessageW")]
		public static extern int SendMessage(IntPtr hWnd, uint msg, int wParam, ref POINT lParam);
		[DllImport("user32.dll", EntryPoint = "SendMessageW")]
		public static extern int SendMessage(IntPtr hWnd, uint msg, uint wParam, ref TBBUTTON lParam);
		[DllImport("user32.dll", EntryPoint = "SendMessageW")]
		public static extern int SendMessage(IntPtr hWnd, uint msg, uint wParam, ref TBBUTTONINFO lParam);
		[DllImport("user32.dll", EntryPoint = "SendMessageW")]
		public static extern int SendMessage(IntPtr hWnd, uint msg, uint wParam, ref REBARBANDINFO lParam);
		[DllImport("user32.dll")]
		public static extern IntPtr SetFocus(IntPtr hWnd);
		[DllImport("user32.dll")]
		public static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);
		[DllImport("user32.dll")]
		public static extern bool SetRect(ref RECT lprc, int xLeft, int yTop, int xRight, int yBottom);
		/// <summary>
		/// The IntPtr overload returns the previous value, which is the old window procedure when
		/// nIndex is GWL_WNDPROC.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "SetWindowLongW")]
		public static extern IntPtr SetWindowLong(IntPtr hWnd, int nIndex, IntPtr dwNewLong);
		[DllImport("user32.dll", EntryPoint = "SetWindowLongW")]
		public static extern uint SetWindowLong(IntPtr hWnd, int nIndex, uint dwNewLong);
		/// <summary>
		/// Each overload returns the hook handle, or 0 on failure. For a hook on a thread of this
		/// process, hmod can be IntPtr.Zero with dwThreadId from GetCurrentThreadId.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "SetWindowsHookExW")]
		public static extern int SetWindowsHookEx(int idHook, CallMsgFilter lpfn, IntPtr hmod, int dwThreadId);
		[DllImport("user32.dll", EntryPoint = "SetWindowsHookExW")]
		public static extern int SetWindowsHookEx(int idHook, KeyboardHookProc lpfn, IntPtr hmod, int dwThreadId);
		[DllImport("user32.dll", EntryPoint = "SetWindowsHookExW")]
		public static extern int SetWindowsHookEx(int idHook, CallWndRetHookProc lpfn, IntPtr hmod, int dwThreadId);
		[DllImport("user32.dll", EntryPoint = "SetWindowsHookExW")]
		public static extern int SetWindowsHookEx(int idHook, CallWndHookProc lpfn, IntPtr hmod, int dwThreadId);
		[DllImport("user32.dll", EntryPoint = "SetWindowsHookExW")]
		public static extern int SetWindowsHookEx(int idHook, MouseHookProc lpfn, IntPtr hmod, int dwThreadId);
		[DllImport("user32.dll")]
		public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);
		/// <summary>
		/// The struct's cbSize must be set before the call and decides how much the system fills.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "SystemParametersInfoW")]
		public static extern bool SystemParametersInfo(uint uiAction, uint uiParam, ref NONCLIENTMETRICS_Vista pvParam, int fWinIni);
		[DllImport("user32.dll", EntryPoint = "SystemParametersInfoW")]
		public static extern bool SystemParametersInfo(uint uiAction, uint uiParam, ref NONCLIENTMETRICS_XP pvParam, int fWinIni);
		/// <summary>
		/// Runs a modal menu loop until the menu closes. Other windows of the thread keep getting
		/// messages meanwhile, and a WH_MSGFILTER hook set up before the call sees the menu's
		/// messages.
		/// </summary>
		[DllImport("user32.dll")]
		public static extern int TrackPopupMenuEx(IntPtr hMenu, uint uFlags, int x, int y, IntPtr hwnd, ref TPMPARAMS lptpm);
		[DllImport("user32.dll")]
		public static extern bool TranslateMessage(ref MSG lpMsg);
		[DllImport("user32.dll")]
		public static extern bool UnhookWindowsHookEx(int hhk);

		#endregion
	}

	/// <summary>
	/// Status bar messages the module sends as numbers.
	/// </summary>
	internal static class OBDELIXConst
	{
		/// <summary>CCM_GETUNICODEFORMAT as a status bar message.</summary>
		public const int SB_GETUNICODEFORMAT = 0x2006;
		/// <summary>
		/// The same number as Win32.SB_SETTEXT. SB_GETUNICODEFORMAT is CCM_FIRST (0x2000) plus 6,
		/// the common-control message asked of the status bar.
		/// </summary>
		public const int SB_SETTEXTW = 0x040B;
	}
}
