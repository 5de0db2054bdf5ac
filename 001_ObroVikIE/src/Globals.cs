using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Text;

[assembly: InternalsVisibleTo("ObroVik.IE.Tests")]

namespace ObroVik.IE
{
	/// <summary>
	/// String helpers that behave the same under every culture, and the browser's tab settings.
	/// </summary>
	internal static class Globals
	{
		private const string TabbedBrowsingKey = @"Software\Microsoft\Internet Explorer\TabbedBrowsing";

		/// <summary>
		/// True when both strings are equal ignoring case (window class names, file names, shortcut words).
		/// </summary>
		public static bool CompareOBDELIXStrings(string s1, string s2)
		{
			return string.Equals(s1, s2, StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// The index of value in s ignoring case, or -1.
		/// </summary>
		public static int IndexOfOBDELIXString(string s, string value)
		{
			return s.IndexOf(value, StringComparison.OrdinalIgnoreCase);
		}

		public static string ToUpperOBDELIXChar(char c)
		{
			return char.ToUpperInvariant(c).ToString();
		}

		public static string ToUpperOBDELIXString(string s)
		{
			return s.ToUpperInvariant();
		}

		/// <summary>
		/// The browser's "Enable Tabbed Browsing" setting; on unless the user turned it off.
		/// </summary>
		public static bool IsTabbedBrowsingEnabled()
		{
			return GetTabbedBrowsingFlag("Enabled");
		}

		/// <summary>
		/// The browser's "Enable Quick Tabs" setting; on unless the user turned it off.
		/// </summary>
		public static bool IsQuickTabsEnabled()
		{
			return GetTabbedBrowsingFlag("QuickTabsEnabled");
		}

		private static bool GetTabbedBrowsingFlag(string name)
		{
			using(OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey(TabbedBrowsingKey, false))
			{
				if(key.CurrentKey != null)
					return Convert.ToInt32(key.CurrentKey.GetValue(name, 1)) != 0;
			}
			return true;
		}
	}

	/// <summary>
	/// Interface and service ids used with the browser. Fields, not read-only: some calls pass them by ref.
	/// </summary>
	internal static class ExplorerGUIDs
	{
		public static Guid IID_IWebBrowserApp = new Guid("0002DF05-0000-0000-C000-000000000046");
		public static Guid IID_IUnknown = new Guid("00000000-0000-0000-C000-000000000046");
		public static Guid IID_IShellBrowser = new Guid("000214E2-0000-0000-C000-000000000046");
		public static Guid IID_IOleWindow = new Guid("00000114-0000-0000-C000-000000000046");
		public static Guid IID_IAccessible = new Guid("618736E0-3C3D-11CF-810C-00AA00389B71");
	}

	internal static class OBDELIXNativeMethods
	{
		public const int S_OK = 0;
		public const int S_FALSE = 1;
		public const int WM_KEYDOWN = 0x100;
	}

	/// <summary>
	/// Copies arrays of structures to and from unmanaged memory.
	/// </summary>
	internal static class MarshalEx
	{
		public static object[] PtrToStructureArray(IntPtr p, Type t, int count)
		{
			object[] items = new object[count];
			int size = Marshal.SizeOf(t);
			for(int i = 0; i < count; i++)
				items[i] = Marshal.PtrToStructure(new IntPtr(p.ToInt64() + (long)i * size), t);
			return items;
		}

		public static void StructureArrayToPtr(IntPtr p, object[] items)
		{
			long offset = p.ToInt64();
			foreach(object item in items)
			{
				Marshal.StructureToPtr(item, new IntPtr(offset), false);
				offset += Marshal.SizeOf(item);
			}
		}
	}

	/// <summary>
	/// Collects the windows below hwndParent (the top-level windows of all processes for IntPtr.Zero)
	/// whose class and caption are the given ones; a null name matches any. The modules and bars find
	/// the hidden messaging windows of all their instances this way, by the caption set to their type's FullName.
	/// </summary>
	internal class FindWindow
	{
		private ArrayList handles = new ArrayList();
		private string className;
		private string windowName;

		/// <param name="hwndParent">The window whose children are searched, or IntPtr.Zero for the top-level windows.</param>
		/// <param name="childAfter">Not used; the callers pass 0.</param>
		/// <param name="className">The window class, or null.</param>
		/// <param name="windowName">The window caption, or null.</param>
		public FindWindow(IntPtr hwndParent, int childAfter, string className, string windowName)
		{
			this.className = className;
			this.windowName = windowName;
			Win32.EnumChildWindows(hwndParent, new Win32.EnumWindowsCallback(OnWindow), IntPtr.Zero);
		}

		/// <summary>
		/// The handles (IntPtr) of the windows found.
		/// </summary>
		public ArrayList Handles
		{
			get { return handles; }
		}

		private bool OnWindow(IntPtr hWnd, IntPtr lParam)
		{
			if(Matches(hWnd, className, false) && Matches(hWnd, windowName, true))
				handles.Add(hWnd);
			return true;
		}

		private static bool Matches(IntPtr hWnd, string name, bool caption)
		{
			if(name == null)
				return true;
			// One character more than the name, so a longer text cannot match by its prefix.
			StringBuilder sb = new StringBuilder(name.Length + 2);
			if(caption)
				Win32.GetWindowText(hWnd, sb, sb.Capacity);
			else
				Win32.GetClassName(hWnd, sb, sb.Capacity);
			return Globals.CompareOBDELIXStrings(sb.ToString(), name);
		}
	}
}
