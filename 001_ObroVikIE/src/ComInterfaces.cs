using System;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// The shell's IObjectWithSite interface (ocidl.h): the browser hands a band or helper object its site.
	/// </summary>
	[ComImport]
	[Guid("FC4801A3-2BA9-11CF-A229-00AA003D7352")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IObjectWithSite
	{
		void SetSite([In, MarshalAs(UnmanagedType.IUnknown)] object site);
		void GetSite(ref Guid riid, [MarshalAs(UnmanagedType.IUnknown)] out object site);
	}

	/// <summary>
	/// The OLE IOleWindow interface (oleidl.h).
	/// </summary>
	[ComImport]
	[Guid("00000114-0000-0000-C000-000000000046")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IOleWindow
	{
		void GetWindow(out IntPtr hwnd);
		void ContextSensitiveHelp([In, MarshalAs(UnmanagedType.Bool)] bool enterMode);
	}

	/// <summary>
	/// The shell's IDeskBand interface (shobjidl.h), declared flat: the IOleWindow and IDockingWindow
	/// methods come first, in vtable order.
	/// </summary>
	[ComImport]
	[Guid("EB0FE172-1A3A-11D0-89B3-00A0C90A90AC")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IDeskBand
	{
		void GetWindow(out IntPtr hwnd);
		void ContextSensitiveHelp([In, MarshalAs(UnmanagedType.Bool)] bool enterMode);
		void ShowDW([In, MarshalAs(UnmanagedType.Bool)] bool show);
		void CloseDW([In] int reserved);
		void ResizeBorderDW(IntPtr borderRectangle, [In, MarshalAs(UnmanagedType.IUnknown)] object toolbarSite, [In, MarshalAs(UnmanagedType.Bool)] bool reserved);
		void GetBandInfo(int bandID, int viewMode, ref DESKBANDINFO info);
	}

	/// <summary>
	/// The shell's IInputObject interface (shobjidl.h). HasFocusIO and TranslateAcceleratorIO return S_OK or S_FALSE.
	/// </summary>
	[ComImport]
	[Guid("68284FAA-6A48-11D0-8C78-00C04FD918B4")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IInputObject
	{
		void UIActivateIO(int activate, ref MSG msg);
		[PreserveSig]
		int HasFocusIO();
		[PreserveSig]
		int TranslateAcceleratorIO(ref MSG msg);
	}

	/// <summary>
	/// The shell's IInputObjectSite interface (shobjidl.h).
	/// </summary>
	[ComImport]
	[Guid("F1DB8392-7331-11D0-8C99-00A0C92DBFE8")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IInputObjectSite
	{
		void OnFocusChangeIS([MarshalAs(UnmanagedType.IUnknown)] object punkObj, int fSetFocus);
	}

	/// <summary>
	/// The COM IServiceProvider interface (servprov.h).
	/// </summary>
	[ComImport]
	[Guid("6D5140C1-7436-11CE-8034-00AA006009FA")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IServiceProviderCOM
	{
		void QueryService(ref Guid guidService, ref Guid riid, [MarshalAs(UnmanagedType.IUnknown)] out object ppvObject);
	}

	/// <summary>
	/// The DESKBANDINFO structure (shobjidl.h).
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
	public struct DESKBANDINFO
	{
		public DBIM dwMask;
		public System.Drawing.Point ptMinSize;
		public System.Drawing.Point ptMaxSize;
		public System.Drawing.Point ptIntegral;
		public System.Drawing.Point ptActual;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 256)]
		public string wszTitle;
		public DBIMF dwModeFlags;
		public int crBkgnd;
	}

	/// <summary>
	/// DBIM_* values: the DESKBANDINFO members the browser asks for.
	/// </summary>
	[Flags]
	public enum DBIM : uint
	{
		MINSIZE = 0x1,
		MAXSIZE = 0x2,
		INTEGRAL = 0x4,
		ACTUAL = 0x8,
		TITLE = 0x10,
		MODEFLAGS = 0x20,
		BKCOLOR = 0x40
	}

	/// <summary>
	/// DBIMF_* band mode flags.
	/// </summary>
	[Flags]
	public enum DBIMF : uint
	{
		DBIMF_NORMAL = 0x0,
		DBIMF_VARIABLEHEIGHT = 0x8,
		DBIMF_USECHEVRON = 0x80,
		DBIMF_BREAK = 0x100,
		DBIMF_NOGRIPPER = 0x800
	}

	/// <summary>
	/// The Win32 MSG structure (32-bit layout).
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct MSG
	{
		public IntPtr hwnd;
		public int message;
		public int wParam;
		public int lParam;
		public int time;
		public System.Drawing.Point pt;
	}

	/// <summary>
	/// The Win32 POINT structure.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	internal struct POINT
	{
		public int x;
		public int y;
	}
}
