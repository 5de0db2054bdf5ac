/*
 * Subclasses the browser's document child window to add custom items to its context menu, draw
 * those items, and report which one the user picks. ConnectTo finds the child window, swaps in
 * IEServerWndProc and loads the theme metrics. On WM_CONTEXTMENU the element under the cursor is
 * classified into currentContexts, and WM_INITMENUPOPUP then inserts the matching items into the
 * ID range startId..endId. The menu-loop handlers run a message hook and post the chosen ID back
 * to the module. Measuring and drawing go through DynamicWndProc, a one-shot procedure that
 * ProcessIEServerWndMessages swaps onto the window named in a WM_MEASUREITEM or WM_DRAWITEM
 * message. Items are drawn with UxTheme functions when a theme is active; otherwise the themed
 * layout is emulated with GDI and system metrics.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;

namespace ObroVik.IE
{
  #region ContextMenuSubClass

  /// <summary>
  /// Holds the subclassing state for one browser window: the replaced window procedures and their
  /// pinned delegates, the custom command ID range, the detected menu context, and the theme handle
  /// and metrics used to measure and draw items. Dispose releases the theme handle and the loaded
  /// theme library.
  /// </summary>
  internal class ContextMenuSubClass : IDisposable
  {

    #region Theme API constants, structures and functions

    private const int TS_MIN = 0;      // minimum value
    /// <summary>
    /// Passed as the eSize argument of GetThemePartSize, which asks for the part's true size.
    /// </summary>
    private const int TS_TRUE = 1;      // true
    private const int TS_DRAW = 2;      // device context is for measuring, not painting

    /// <summary>
    /// Capacity of the buffer that receives window class names in ConnectTo; GetClassName truncates
    /// longer names to fit.
    /// </summary>
    private const int MAX_MENUITEM_LEN = 256;
    /// <summary>
    /// Theme class list passed to OpenThemeData; the handle it yields supplies the popup menu parts
    /// drawn in DoDrawItem.
    /// </summary>
    private const string VSCLASS_MENU = "MENU";

    /// <summary>
    /// Indices for GetSysColor and GetSysColorBrush, used only by the unthemed drawing path of
    /// DoDrawItem.
    /// </summary>
    private const int COLOR_GRAYTEXT = 17;
    private const int COLOR_MENU = 4;
    private const int COLOR_HIGHLIGHTTEXT = 14;
    private const int COLOR_HIGHLIGHT = 13;
    private const int COLOR_MENUTEXT = 7;

    /// <summary>
    /// Signatures of UxTheme exports. InitializeTheme binds them at run time through
    /// GetProcAddress, so the class has no static import of the library and falls back to emulated
    /// drawing when an export is missing.
    /// </summary>
    private delegate int DllCloseThemeData(IntPtr hTheme);
    private delegate int DllDrawThemeBackground(IntPtr hTheme, IntPtr hdc, int iPartId, int iStateId, ref Win32.RECT pRect, IntPtr pClipRect);
    private delegate void DllDrawThemeParentBackground(IntPtr hWnd, IntPtr hDC, ref Win32.RECT rect);
    private delegate int DllDrawThemeText(IntPtr hTheme, IntPtr hdc, int iPartId, int iStateId, [MarshalAs(UnmanagedType.LPWStr)]string pszText, int iCharCount, uint dwTextFlags, uint dwTextFlags2, ref Win32.RECT pRect);
    private delegate IntPtr DllGetThemeInt(IntPtr hTheme, int iPartId, int iStateId, int iPropId, ref int piVal);
    private delegate IntPtr DllGetThemeMargins(IntPtr hTheme, IntPtr hdc, int iPartId, int iStateId, int iPropId, IntPtr prc, ref Win32.MARGINS pMargins);
    private delegate IntPtr DllGetThemePartSize(IntPtr hTheme, IntPtr hdc, int iPartId, int iStateId, IntPtr prc, int eSize, ref Win32.SIZE psz);
    private delegate int DllGetThemeTextExtent(IntPtr hTheme, IntPtr hdc, int iPartId, int iStateId, [MarshalAs(UnmanagedType.LPWStr)]string pszText, uint iCharCount, uint dwTextFlags, IntPtr pBoundingRect, ref Win32.RECT pExtentRect);
    private delegate bool DllIsThemeActive();
    private delegate bool DllIsThemeBackgroundPartiallyTransparent(IntPtr hTheme, int iPartId, int iStateId);
    private delegate IntPtr DllOpenThemeData(IntPtr hwnd, [MarshalAs(UnmanagedType.LPWStr)]string pszClassList);

    #endregion Theme API constants, structures and functions

    #region Link
    // http://support.microsoft.com/kb/192991
    private bool disposed = false;
    /// <summary>
    /// Handle of the child window whose procedure is replaced. ConnectTo sets it during
    /// enumeration, and ProcessIEServerWndMessages compares it with the window of a theme change.
    /// </summary>
    public IntPtr hwndIEServer = IntPtr.Zero;
    /// <summary>
    /// Set once ConnectTo has found the child and replaced its procedure; Disconnect clears it
    /// before restoring the old procedure.
    /// </summary>
    public bool connected = false;
    public IntPtr hwndParent = IntPtr.Zero;
    ////
    public Win32.WndProc newIEServerWndProc = null;
    /// <summary>
    /// Delegate for the parent's replacement procedure; ParentWndProc restores oldParentWndProc on
    /// WM_NCDESTROY.
    /// </summary>
    public Win32.WndProc newParentWndProc = null;
    /// <summary>
    /// Delegate for the one-shot procedure that ProcessIEServerWndMessages swaps onto a menu
    /// window. oldDynamicWndProc holds what it replaced and is zeroed once restored.
    /// </summary>
    public Win32.WndProc dynamicWndProc = null;
    /// <summary>
    /// Previous procedure of the child window. Every message that IEServerWndProc does not answer
    /// itself is forwarded to it with CallWindowProc, and it is put back on Disconnect and on
    /// WM_NCDESTROY.
    /// </summary>
    public IntPtr oldIEServerWndProc = IntPtr.Zero;
    public IntPtr oldParentWndProc = IntPtr.Zero;
    public IntPtr oldDynamicWndProc = IntPtr.Zero;
    ////
    private int itemId = -1;
    /// <summary>
    /// Client coordinates of the last WM_CONTEXTMENU; they are passed to each created item and
    /// packed into the message posted by ExitMenuLoop.
    /// </summary>
    private Point menuLocation = Point.Empty;
    /// <summary>
    /// Menu handle from the WM_INITMENUPOPUP that added custom items; UnloadMenuPopup releases
    /// items only for this same handle.
    /// </summary>
    private IntPtr activeMenu = IntPtr.Zero;

    ////
    private IntPtr hThemeModule = IntPtr.Zero;
    /// <summary>
    /// Theme handle that OpenThemeData returns for the menu class; ReleaseTheme closes it before
    /// each reload and on Dispose.
    /// </summary>
    private IntPtr hTheme = IntPtr.Zero;
    /// <summary>
    /// True only when every UxTheme export resolved and a theme is active. It chooses between the
    /// themed and emulated paths in measuring, layout and drawing.
    /// </summary>
    private bool isThemed;

    // Menu theming members
    private Win32.SIZE sizePopupCheck = new Win32.SIZE();
    /// <summary>
    /// Part sizes and margins filled by InitializeCustomDrawing, either read from the theme or
    /// emulated from system metrics. DoMeasureItem and LayoutMenuItem combine them through
    /// ToMeasureSize and ToDrawRect.
    /// </summary>
    private Win32.SIZE sizePopupSeparator = new Win32.SIZE();
    private Win32.MARGINS marPopupCheck = new Win32.MARGINS();
    private Win32.MARGINS marPopupCheckBackground = new Win32.MARGINS();
    private Win32.MARGINS marPopupItem = new Win32.MARGINS();
    private Win32.MARGINS marPopupAccelerator = new Win32.MARGINS();
    private Win32.MARGINS marPopupText = new Win32.MARGINS();

    private int domainID = 0;

    /// <summary>
    /// Owning module. It supplies the browser object, its version, the window handles, the status
    /// bar text and the collection of custom context menu items.
    /// </summary>
    private ADXIEModule module = null;
    /// <summary>
    /// Set by WM_CONTEXTMENU once the document was read and cleared by the next WM_INITMENUPOPUP,
    /// so only the first popup after a context menu request gets custom items. InterMenuLoop also
    /// starts only while it is set.
    /// </summary>
    private bool modifyMenu = false;
    /// <summary>
    /// Set when at least one custom item was created in the active menu; UnloadMenuPopup checks it
    /// and clears it.
    /// </summary>
    private bool releaseMenu = false;
    /// <summary>
    /// Message hook that lives for one menu loop. It receives the hovered item from WM_MENUSELECT
    /// and reports the activated item to ExitMenuLoop.
    /// </summary>
    private CTXMessageFilterHook msgHook = null;
    /// <summary>
    /// Context flags built in WM_CONTEXTMENU. mcAll alone means nothing was classified; any other
    /// value is mcAll with extra bits ORed in.
    /// </summary>
    private ADXIEMenuContexts currentContexts = ADXIEMenuContexts.mcAll;
    private ADXIEExtendedMenuContexts currentExtendedContexts = ADXIEExtendedMenuContexts.ecNone;
    /// <summary>
    /// startId is computed once in the constructor. endId is reset to it at each WM_INITMENUPOPUP
    /// and advanced by each DoCreateMenuItem. Measuring, drawing, status text and ExitMenuLoop
    /// treat the inclusive range startId..endId as custom commands.
    /// </summary>
    private uint startId = 0;
    private uint endId = 0;
    /// <summary>
    /// Status bar text saved when the menu loop starts and restored when it ends, because
    /// WM_MENUSELECT overwrites it with item descriptions.
    /// </summary>
    private String currentStatusText = string.Empty;
    /// <summary>
    /// Keep the replacement procedure delegates from being collected while the window still holds
    /// their function pointers; DisconnectIEServer and DisconnectParent free them.
    /// </summary>
    private GCHandle newIEServerWndProcHandle;
    private GCHandle newParentWndProcHandle;
    private GCHandle dynamicWndProcHandle;
    /// <summary>
    /// Theme border sizes, 20 and 2 in emulated mode. They become the right and left text margins
    /// in marPopupText, and iPopupBorderSize also trims the shortcut rectangle on the right.
    /// </summary>
    private int iPopupBorderSize;
    private int iPopupBgBorderSize;
    /// <summary>
    /// Sum of the top and bottom check background margins; LayoutMenuItem subtracts it to undo what
    /// DoMeasureItem added to the check height.
    /// </summary>
    private int cyMarCheckBackground;
    /// <summary>
    /// Menu bar height from SM_CYMENU, set only on the emulated path and used there for the
    /// separator height.
    /// </summary>
    private int wMenuHeight;

    // Introduced DELEGATES for DllImport function pointers
    private DllIsThemeActive IsThemeActive = null;
    /// <summary>
    /// Bound UxTheme functions. Each stays null until InitializeTheme resolves it, and isThemed
    /// stays false while any of them is null.
    /// </summary>
    private DllDrawThemeParentBackground DrawThemeParentBackground = null;
    private DllOpenThemeData OpenThemeData = null;
    private DllGetThemePartSize GetThemePartSize = null;
    private DllGetThemeInt GetThemeInt = null;
    private DllGetThemeMargins GetThemeMargins = null;
    private DllCloseThemeData CloseThemeData = null;
    private DllGetThemeTextExtent GetThemeTextExtent = null;
    private DllIsThemeBackgroundPartiallyTransparent IsThemeBackgroundPartiallyTransparent = null;
    private DllDrawThemeBackground DrawThemeBackground = null;
    private DllDrawThemeText DrawThemeText = null;
    #endregion Link

    #region Methods
    /// <summary>
    /// Computes the first custom command ID from the module's assembly key token and type GUID, so
    /// a given module gets the same value on every run.
    /// </summary>
    public ContextMenuSubClass(ADXIEModule module)
    {
      this.module = module;
      this.startId = (uint)this.GetDefaultId();
    }

    /// <summary>
    /// The finalizer passes false, and Dispose(bool) releases nothing in that case, so the theme
    /// handle and library are freed only through an explicit Dispose.
    /// </summary>
    ~ContextMenuSubClass()
    {
      this.Dispose(false);
    }
    
    public void Dispose()
    {
      this.Dispose(true);
      GC.SuppressFinalize(this);
    }

    /// <summary>
    /// Runs its release once, because the disposed flag blocks a second pass. The theme handle is
    /// closed before the library that provides CloseThemeData is freed.
    /// </summary>
    private void Dispose(bool disposing)
    {
      if (disposing && !this.disposed)
      {
        this.disposed = true;
        this.ReleaseTheme();
        if (this.hThemeModule != IntPtr.Zero)
        {
          Win32.FreeLibrary(this.hThemeModule);
        }
      }
    }
    
    /// <summary>
    /// isThemed being true guarantees that CloseThemeData is bound, so this check avoids calling a
    /// null delegate.
    /// </summary>
    private void ReleaseTheme()
    {
      if (this.isThemed && this.hTheme != IntPtr.Zero)
      {
        this.CloseThemeData(this.hTheme);
        this.hTheme = IntPtr.Zero;
      }
    }

    /// <summary>
    /// Frees the pin on the child's procedure delegate after that window is destroyed, and disposes
    /// this object if the parent's delegate is no longer pinned either. DisconnectParent mirrors
    /// this, so whichever window goes last triggers Dispose.
    /// </summary>
    private void DisconnectIEServer()
    {
      if (newIEServerWndProcHandle.IsAllocated)
        newIEServerWndProcHandle.Free();
      if (!newParentWndProcHandle.IsAllocated)
        this.Dispose();
    }
    
    /// <summary>
    /// Counterpart of DisconnectIEServer for the parent window.
    /// </summary>
    private void DisconnectParent()
    {
      if (newParentWndProcHandle.IsAllocated)
        newParentWndProcHandle.Free();
      if (!newIEServerWndProcHandle.IsAllocated)
        this.Dispose();
    }

    public bool Connected
    {
      get
      {
        return this.connected;
      }
    }

    /// <summary>
    /// Does nothing once connected. Searches the descendants of hwnd for the first window whose
    /// class matches the server class name. If none is found, nothing is subclassed and Connected
    /// stays false, so a later call tries again.
    /// </summary>
    public void ConnectTo(IntPtr hwnd)
    {
      if (!this.connected)
      {
        // The callback returns false on the first match to stop the enumeration. It runs only
        // during EnumChildWindows, so the local delegate needs no pin.
        Win32.EnumWindowsCallback ec = new Win32.EnumWindowsCallback(
          delegate(IntPtr hWndEnum, IntPtr param)
            {
              StringBuilder sb = new StringBuilder(MAX_MENUITEM_LEN);
              Win32.GetClassName(hWndEnum, sb, sb.Capacity);
              if (Globals.CompareOBDELIXStrings(sb.ToString(), "Internet Explorer_Server"))
              {
                this.hwndIEServer = hWndEnum;
                return false;
              }
              return true;
            });
        Win32.EnumChildWindows(hwnd, ec, (IntPtr)0);
        if (this.hwndIEServer != IntPtr.Zero)
        {
          this.domainID = AppDomain.CurrentDomain.Id;
          this.newIEServerWndProc = new Win32.WndProc(this.IEServerWndProc);
          // The delegate must stay reachable for as long as its function pointer is installed as
          // the window procedure.
          this.newIEServerWndProcHandle = GCHandle.Alloc(this.newIEServerWndProc);
          // SetWindowLong returns the previous procedure, which is kept both for forwarding
          // messages and for restoring it later.
          this.oldIEServerWndProc = Win32.SetWindowLong(this.hwndIEServer,
            Win32.GWL_WNDPROC,
            Marshal.GetFunctionPointerForDelegate(this.newIEServerWndProc));
          // Theme support is set up first because InitializeCustomDrawing reads isThemed and calls
          // the bound functions.
          this.InitializeTheme();
          this.InitializeCustomDrawing();
          this.connected = true;
        }
      }
    }

    /// <summary>
    /// Clears the flag, then puts the saved procedure back on the child window.
    /// </summary>
    public void Disconnect()
    {
      if (this.connected)
      {
        this.connected = false;
        Win32.SetWindowLong(this.hwndIEServer,
          Win32.GWL_WNDPROC, this.oldIEServerWndProc);
      }
    }

    /// <summary>
    /// Reloads theme support; it is called from ConnectTo and on WM_THEMECHANGED. It needs browser
    /// version 8 or later and an OS major version of 6 or more; otherwise isThemed ends up false
    /// and drawing is emulated. The library is loaded once and each export resolved once, so
    /// repeated calls reuse them.
    /// </summary>
    private void InitializeTheme()
    {
      // Closes the previous theme handle while isThemed still reflects the earlier setup.
      this.ReleaseTheme();
      if (this.module.IEVersion >= 8 && Environment.OSVersion.Version.Major >= 6)
      {
        if (this.hThemeModule == IntPtr.Zero)
        {
          this.hThemeModule = Win32.LoadLibrary("UxTheme.dll");
        }
        if (this.hThemeModule != IntPtr.Zero)
        {
          if (this.IsThemeActive == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "IsThemeActive");
            if (p != IntPtr.Zero)
              this.IsThemeActive = (DllIsThemeActive)Marshal.GetDelegateForFunctionPointer(p, typeof(DllIsThemeActive));
          }
          if (this.DrawThemeParentBackground == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "DrawThemeParentBackground");
            if (p != IntPtr.Zero)
              this.DrawThemeParentBackground = (DllDrawThemeParentBackground)Marshal.GetDelegateForFunctionPointer(p, typeof(DllDrawThemeParentBackground));
          }
          if (this.OpenThemeData == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "OpenThemeData");
            if (p != IntPtr.Zero)
              this.OpenThemeData = (DllOpenThemeData)Marshal.GetDelegateForFunctionPointer(p, typeof(DllOpenThemeData));
          }
          if (this.GetThemePartSize == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "GetThemePartSize");
            if (p != IntPtr.Zero)
              this.GetThemePartSize = (DllGetThemePartSize)Marshal.GetDelegateForFunctionPointer(p, typeof(DllGetThemePartSize));
          }
          if (this.GetThemeInt == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "GetThemeInt");
            if (p != IntPtr.Zero)
              this.GetThemeInt = (DllGetThemeInt)Marshal.GetDelegateForFunctionPointer(p, typeof(DllGetThemeInt));
          }
          if (this.GetThemeMargins == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "GetThemeMargins");
            if (p != IntPtr.Zero)
              this.GetThemeMargins = (DllGetThemeMargins)Marshal.GetDelegateForFunctionPointer(p, typeof(DllGetThemeMargins));
          }
          if (this.CloseThemeData == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "CloseThemeData");
            if (p != IntPtr.Zero)
              this.CloseThemeData = (DllCloseThemeData)Marshal.GetDelegateForFunctionPointer(p, typeof(DllCloseThemeData));
          }
          if (this.GetThemeTextExtent == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "GetThemeTextExtent");
            if (p != IntPtr.Zero)
              this.GetThemeTextExtent = (DllGetThemeTextExtent)Marshal.GetDelegateForFunctionPointer(p, typeof(DllGetThemeTextExtent));
          }
          if (this.IsThemeBackgroundPartiallyTransparent == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "IsThemeBackgroundPartiallyTransparent");
            if (p != IntPtr.Zero)
              this.IsThemeBackgroundPartiallyTransparent = (DllIsThemeBackgroundPartiallyTransparent)Marshal.GetDelegateForFunctionPointer(p, typeof(DllIsThemeBackgroundPartiallyTransparent));
          }
          if (this.DrawThemeBackground == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "DrawThemeBackground");
            if (p != IntPtr.Zero)
              this.DrawThemeBackground = (DllDrawThemeBackground)Marshal.GetDelegateForFunctionPointer(p, typeof(DllDrawThemeBackground));
          }
          if (this.DrawThemeText == null)
          {
            IntPtr p = Win32.GetProcAddress(this.hThemeModule, "DrawThemeText");
            if (p != IntPtr.Zero)
              this.DrawThemeText = (DllDrawThemeText)Marshal.GetDelegateForFunctionPointer(p, typeof(DllDrawThemeText));
          }
        }
      }
      // The && chain short-circuits, so IsThemeActive is called only when all eleven exports are
      // bound. A missing export or an inactive theme leaves isThemed false.
      this.isThemed = (this.hThemeModule != IntPtr.Zero
        && this.IsThemeActive != null
        && this.DrawThemeParentBackground != null
        && this.OpenThemeData != null
        && this.GetThemePartSize != null
        && this.GetThemeInt != null
        && this.GetThemeMargins != null
        && this.CloseThemeData != null
        && this.GetThemeTextExtent != null
        && this.IsThemeBackgroundPartiallyTransparent != null
        && this.DrawThemeBackground != null
        && this.DrawThemeText != null
        && this.IsThemeActive() == true);
    }

    /// <summary>
    /// Fills the shared size and margin fields. The themed path reads them from the menu theme
    /// parts. The emulated path builds a 16x16 check glyph whose horizontal margins are half the
    /// difference from SM_CXMENUCHECK. The derived margins at the end are set on both paths.
    /// </summary>
    private void InitializeCustomDrawing()
    {
      if (this.isThemed == true)
      {
        // If OpenThemeData fails, the metric fields keep their earlier values and isThemed stays
        // true.
        this.hTheme = this.OpenThemeData(this.module.MainWindowHandle, ContextMenuSubClass.VSCLASS_MENU);
        if (this.hTheme != IntPtr.Zero)
        {
          this.GetThemePartSize(this.hTheme, IntPtr.Zero, 11 /*MP_POPUPCHECK*/, 0, IntPtr.Zero, TS_TRUE, ref this.sizePopupCheck);
          this.GetThemePartSize(this.hTheme, IntPtr.Zero, 15 /*MP_POPUPSEPARATOR*/, 0, IntPtr.Zero, TS_TRUE, ref this.sizePopupSeparator);
          this.GetThemeInt(this.hTheme, 14 /*MP_POPUPITEM*/, 0, 2403 /*TMT_BORDERSIZE*/, ref this.iPopupBorderSize);
          this.GetThemeInt(this.hTheme, 9 /*MP_POPUPBACKGROUND*/, 0, 2403 /*TMT_BORDERSIZE*/, ref this.iPopupBgBorderSize);
          this.GetThemeMargins(this.hTheme, IntPtr.Zero, 11 /*MP_POPUPCHECK*/, 0, 3602 /*TMT_CONTENTMARGINS*/, IntPtr.Zero, ref this.marPopupCheck);
          this.GetThemeMargins(this.hTheme, IntPtr.Zero, 12 /*MP_POPUPCHECKBACKGROUND*/, 0, 3602 /*TMT_CONTENTMARGINS*/, IntPtr.Zero, ref this.marPopupCheckBackground);
          this.GetThemeMargins(this.hTheme, IntPtr.Zero, 14 /*MP_POPUPITEM*/, 0, 3602 /*TMT_CONTENTMARGINS*/, IntPtr.Zero, ref this.marPopupItem);
        }
      }
      else
      {
        // Emulate themed menu
        int iMarCheckWidthHalf = (Win32.GetSystemMetrics(Win32.SM_CXMENUCHECK) - 16)/2;
        // Half the difference between the system check width and 16, made positive. A width of 13
        // gives (13 - 16) / 2 = -1, because integer division truncates toward zero, and then 1. A
        // width of 20 gives 2.
        if (iMarCheckWidthHalf < 0)
          iMarCheckWidthHalf *= -1;
        Win32.GetSystemMetrics(Win32.SM_CYMENUCHECK);
        wMenuHeight = Win32.GetSystemMetrics(Win32.SM_CYMENU);
        this.sizePopupCheck.cX = 16;
        this.sizePopupCheck.cY = 16;
        this.marPopupItem.cyBottomHeight = 0;
        this.marPopupItem.cyTopHeight = 0;
        // Widths of 15, 16 and 17 all give 0 here; the value is raised to 1 so the check keeps a
        // margin.
        if (iMarCheckWidthHalf == 0)
          iMarCheckWidthHalf = 1;
        this.marPopupCheck.cxLeftWidth = iMarCheckWidthHalf;
        this.marPopupCheck.cxRightWidth = iMarCheckWidthHalf;
        this.marPopupCheck.cyBottomHeight = 1;
        this.marPopupCheck.cyTopHeight = 1;
        this.marPopupCheckBackground.cxRightWidth = 2;
        this.marPopupCheckBackground.cxLeftWidth = 2;
        this.iPopupBorderSize = 20;
        this.iPopupBgBorderSize = 2;
      }

      // Accelerator margins are the item margins without horizontal padding.
      this.marPopupAccelerator = this.marPopupItem;
      this.marPopupAccelerator.cxLeftWidth = this.marPopupAccelerator.cxRightWidth = 0;

      // Text gets the item's vertical margins and the border sizes as horizontal padding; with
      // emulated values that is 2 on the left and 20 on the right.
      this.marPopupText = this.marPopupItem;
      this.marPopupText.cxRightWidth = this.iPopupBorderSize;
      this.marPopupText.cxLeftWidth = this.iPopupBgBorderSize;

      // Kept so LayoutMenuItem can subtract the padding that DoMeasureItem added to the check
      // height.
      this.cyMarCheckBackground = this.marPopupCheckBackground.cyTopHeight + this.marPopupCheckBackground.cyBottomHeight;

    }

    /// <summary>
    /// Reads four 32-bit values at param in the order lParam, wParam, message, hwnd, the layout of
    /// a 32-bit CWPSTRUCT, and reacts to menu messages sent to any window. For items in the custom
    /// ID range it swaps DynamicWndProc onto the target window, so the next measure or draw message
    /// there is handled by this class. It always returns false.
    /// </summary>
    internal bool ProcessIEServerWndMessages(IntPtr param)
    {
      uint lParam = (uint)Marshal.ReadInt32(param);
      uint wParam = (uint)Marshal.ReadInt32((IntPtr)(param.ToInt32() + 4));
      uint message = (uint)Marshal.ReadInt32((IntPtr)(param.ToInt32() + 8));
      uint hWnd = (uint)Marshal.ReadInt32((IntPtr)(param.ToInt32() + 12));
      // Menu loop and popup unload messages are handled here for every browser version;
      // IEServerWndProc handles the same messages only for version 7 or lower.
      if (message == Win32.WM_ENTERMENULOOP)
        this.InterMenuLoop();
      else if (message == Win32.WM_EXITMENULOOP)
        this.ExitMenuLoop();
      else if (message == 0x125) // WM_UNINITMENUPOPUP
      {
        this.UnloadMenuPopup((int)wParam);
      }
      else if (message == Win32.WM_MEASUREITEM)
      {
        Win32.MEASUREITEMSTRUCT misData = (Win32.MEASUREITEMSTRUCT)Marshal.PtrToStructure(new IntPtr(lParam), typeof(Win32.MEASUREITEMSTRUCT));
        // Only owner-drawn menu items whose ID lies in startId..endId trigger the swap, using the
        // range set by the last WM_INITMENUPOPUP.
        if (misData.CtlType == Win32.ODT_MENU && misData.itemID >= startId && misData.itemID <= endId)
        {
          // The replaced procedure is kept in oldDynamicWndProc, and DynamicWndProc restores it
          // after its first measure or draw message.
          this.dynamicWndProc = new Win32.WndProc(this.DynamicWndProc);
          this.dynamicWndProcHandle = GCHandle.Alloc(this.dynamicWndProc);
          this.oldDynamicWndProc = Win32.SetWindowLong(new IntPtr(hWnd),
            Win32.GWL_WNDPROC,
            Marshal.GetFunctionPointerForDelegate(this.dynamicWndProc));
        }
      }
      else if (message == Win32.WM_DRAWITEM)
      {
        Win32.DRAWITEMSTRUCT drwData = (Win32.DRAWITEMSTRUCT)Marshal.PtrToStructure(new IntPtr(lParam), typeof(Win32.DRAWITEMSTRUCT));
        if (drwData.CtlType == Win32.ODT_MENU && drwData.itemID >= startId && drwData.itemID <= endId)
        {
          this.dynamicWndProc = new Win32.WndProc(this.DynamicWndProc);
          this.dynamicWndProcHandle = GCHandle.Alloc(this.dynamicWndProc);
          this.oldDynamicWndProc = Win32.SetWindowLong(new IntPtr(hWnd),
            Win32.GWL_WNDPROC,
            Marshal.GetFunctionPointerForDelegate(this.dynamicWndProc));
        }
      }
      else if (message == Win32.WM_THEMECHANGED && (int)hWnd == this.hwndIEServer.ToInt32())
      {
        // A theme change on the subclassed child reloads the theme functions and metrics, so later
        // measuring and drawing follow the new theme.
        this.InitializeTheme();
        this.InitializeCustomDrawing();
      }

      return false;
    }

    /// <summary>
    /// One-shot procedure. It handles a single WM_MEASUREITEM or WM_DRAWITEM for a custom item and
    /// returns TRUE for it. A finally block restores the procedure it replaced, so an exception
    /// does not leave it installed. Every other message goes to the saved procedure.
    /// </summary>
    private int DynamicWndProc(IntPtr hwnd, uint msg, Int32 wParam, Int32 lParam)
    {
      int result = Win32.TRUE;
      if (msg == Win32.WM_MEASUREITEM)
      {
        try
        {
          Win32.MEASUREITEMSTRUCT misData = (Win32.MEASUREITEMSTRUCT)Marshal.PtrToStructure(new IntPtr(lParam), typeof(Win32.MEASUREITEMSTRUCT));
          // The ID is cut to 16 bits for the lookup; when the lookup yields null, nothing is
          // measured.
          IMenuItem item = this.module.ContextMenu.GetItemById((short)misData.itemID);
          if (item != null)
          {
            this.DoMeasureItem(misData, item);
            Marshal.StructureToPtr(misData, new IntPtr(lParam), true);
          }
        }
        finally
        {
          // Zeroing the saved pointer marks the swap as undone, so it is not restored a second
          // time.
          if (this.oldDynamicWndProc != IntPtr.Zero)
          {
            Win32.SetWindowLong(hwnd, Win32.GWL_WNDPROC, this.oldDynamicWndProc);
            this.oldDynamicWndProc = IntPtr.Zero;
          }
        }
      }
      else if (msg == Win32.WM_DRAWITEM)
      {
        try
        {
          Win32.DRAWITEMSTRUCT drwData = (Win32.DRAWITEMSTRUCT)Marshal.PtrToStructure(new IntPtr(lParam), typeof(Win32.DRAWITEMSTRUCT));
          IMenuItem item = this.module.ContextMenu.GetItemById((short)drwData.itemID);
          if (item != null)
          {
            this.DoDrawItem(drwData, item);
          }
        }
        finally
        {
          if (this.oldDynamicWndProc != IntPtr.Zero)
          {
            Win32.SetWindowLong(hwnd, Win32.GWL_WNDPROC, this.oldDynamicWndProc);
            this.oldDynamicWndProc = IntPtr.Zero;
          }
        }
      }
      else
        result = Win32.CallWindowProc(this.oldDynamicWndProc, hwnd, (int)msg, wParam, lParam);
      return result;
    }

    #region Emulate MeasureItem
    /// <summary>
    /// Grows a content size by margins on all sides. For example, 16x16 with a margin of 1 on each
    /// side gives 18x18. ToDrawRect applies the same margins inward.
    /// </summary>
    private Win32.SIZE ToMeasureSize(ref Win32.SIZE psizeDraw, ref Win32.MARGINS pmargins)
    {
      Win32.SIZE sizeRet = Win32.SIZE.Empty;
      sizeRet.cX = psizeDraw.cX + pmargins.cxLeftWidth + pmargins.cxRightWidth;
      sizeRet.cY = psizeDraw.cY + pmargins.cyTopHeight + pmargins.cyBottomHeight;
      return sizeRet;
    }

    /// <summary>
    /// Creates a new font from the system menu font. The caller owns it and must select it out and
    /// delete it, as DoMeasureItem does. On major version 6 or later the larger structure is used,
    /// because cbSize must match the structure layout the running system expects.
    /// </summary>
    private IntPtr GetMenuFont()
    {
      if (Environment.OSVersion.Version.Major > 5) // Windows Vista, 7 or higher
      {
        Win32.NONCLIENTMETRICS_Vista ncm = new Win32.NONCLIENTMETRICS_Vista();
        ncm.cbSize = (uint)Marshal.SizeOf(ncm);
        Win32.SystemParametersInfo(Win32.SPI_GETNONCLIENTMETRICS, ncm.cbSize, ref ncm, 0);
        return Win32.CreateFontIndirect(ref ncm.lfMenuFont);
      }
      Win32.NONCLIENTMETRICS_XP ncmXP = new Win32.NONCLIENTMETRICS_XP();
      ncmXP.cbSize = (uint)Marshal.SizeOf(ncmXP);
      Win32.SystemParametersInfo(Win32.SPI_GETNONCLIENTMETRICS, ncmXP.cbSize, ref ncmXP, 0);
      return Win32.CreateFontIndirect(ref ncmXP.lfMenuFont);
    }

    /// <summary>
    /// Computes the width and height of a custom item from its check, separator and text parts, and
    /// stores each part size on the item for LayoutMenuItem. Themed width is the check, plus the
    /// check background margins, plus the text. Emulated width is the text size only. Height is the
    /// separator height for separators, otherwise the largest of the check, separator and text
    /// heights.
    /// </summary>
    private void DoMeasureItem(Win32.MEASUREITEMSTRUCT misData, IMenuItem item)
    {
      int height = 0;
      int width = 0;

      // Part sizes are reset so any part not measured in this call is zero, and LayoutMenuItem
      // then skips it.
      item.CheckSize = Win32.SIZE.Empty;
      item.SeparatorSize = Win32.SIZE.Empty;
      item.TextSize = Win32.SIZE.Empty;

      Win32.SIZE sizePopupCheckBitmap;
      sizePopupCheckBitmap = this.sizePopupCheck;
      // The check height includes the check background margins; cyMarCheckBackground removes them
      // again during layout.
      sizePopupCheckBitmap.cY += (this.marPopupCheckBackground.cyTopHeight + this.marPopupCheckBackground.cyBottomHeight);
      // With emulated metrics and a check margin of 1, the 16x16 glyph stays 16x16 here because
      // the background margins are zero, and then becomes 18x18.
      item.CheckSize = this.ToMeasureSize(ref sizePopupCheckBitmap, ref this.marPopupCheck);

      if (this.isThemed == true)
      {
        width += item.CheckSize.cX;
        if (item.Type == MenuItemTypes.mitSeparator)
        {
          // Separator size is the check width with the theme's separator height, padded by the
          // item margins.
          sizePopupCheckBitmap = this.sizePopupCheck;
          sizePopupCheckBitmap.cY = this.sizePopupSeparator.cY;
          item.SeparatorSize = this.ToMeasureSize(ref sizePopupCheckBitmap, ref this.marPopupItem);
        }
        else
        {
          width += this.marPopupCheckBackground.cxLeftWidth + this.marPopupCheckBackground.cxRightWidth;
          // Empty text is not measured, so the text size stays zero.
          if (item.Text.Length > 0)
          {
            Win32.RECT tRect = new Win32.RECT();
            IntPtr dc = Win32.GetDC(module.MainWindowHandle);
            if (dc != IntPtr.Zero)
            {
              IntPtr menuFont = this.GetMenuFont();
              IntPtr oldFont = Win32.SelectObject(dc, menuFont);
              // Label and shortcut are measured as one string, so the width covers both.
              if (item.HaveShortcut)
              {
                string lbl = item.Text + item.ShortcutText;
                this.GetThemeTextExtent(this.hTheme,
                  dc, 14 /*MP_POPUPITEM*/, 0,
                  lbl, (uint)lbl.Length,
                  Win32.DT_SINGLELINE, IntPtr.Zero,
                  ref tRect);
              }
              else
              {
                this.GetThemeTextExtent(this.hTheme,
                  dc, 14 /*MP_POPUPITEM*/, 0,
                  item.Text, (uint)item.Text.Length,
                  Win32.DT_SINGLELINE, IntPtr.Zero,
                  ref tRect);
              }
              Win32.SelectObject(dc, oldFont);
              Win32.DeleteObject(menuFont);
              // Right and bottom of the extent rectangle serve as width and height, with one pixel
              // less height, before padding by marPopupText.
              sizePopupCheckBitmap.cX = tRect.Right;
              sizePopupCheckBitmap.cY = tRect.Bottom - 1;
              item.TextSize = this.ToMeasureSize(ref sizePopupCheckBitmap, ref this.marPopupText);
              width += item.TextSize.cX;
              Win32.ReleaseDC(this.module.MainWindowHandle, dc);
            }
          }
        }
      }
      else if (item.IsSeparator)
      {
        sizePopupCheckBitmap = this.sizePopupCheck;
        // Emulated separator height is half the menu bar height minus one; an SM_CYMENU of 20
        // gives 9.
        sizePopupCheckBitmap.cY = this.wMenuHeight / 2 - 1;
        item.SeparatorSize = this.ToMeasureSize(ref sizePopupCheckBitmap, ref this.marPopupItem);
      }
      else
      {
        IntPtr dc = Win32.GetDC(this.module.MainWindowHandle);
        if (dc != IntPtr.Zero)
        {
          Win32.SIZE sizeMetrics = new Win32.SIZE();
          string lbl = item.Text;
          IntPtr menuFont = this.GetMenuFont();
          IntPtr oldFont = Win32.SelectObject(dc, menuFont);
          if (item.HaveShortcut)
            lbl += item.ShortcutText;
          else
            if (lbl.Length == 0)
              lbl = " "; // at least we are doing close approx
          Win32.GetTextExtentPoint32(dc, lbl, lbl.Length, ref sizeMetrics);
          Win32.SelectObject(dc, oldFont);
          Win32.DeleteObject(menuFont);
          sizePopupCheckBitmap.cX = sizeMetrics.cX;
          sizePopupCheckBitmap.cY = sizeMetrics.cY;
          // Text height is at least SM_CYMENU minus one. A 60x15 extent with an SM_CYMENU of 20
          // becomes 60x19; with emulated text margins of 2 and 20 the text size is then 82x19.
          int iMinHeight = Win32.GetSystemMetrics(Win32.SM_CYMENU) - 1;
          if (iMinHeight > sizePopupCheckBitmap.cY)
            sizePopupCheckBitmap.cY = iMinHeight;
          item.TextSize = this.ToMeasureSize(ref sizePopupCheckBitmap, ref this.marPopupText);
          width += item.TextSize.cX;
          Win32.ReleaseDC(this.module.MainWindowHandle, dc);
        }
      }

      // Emulated example: a check 18 high, no separator and text 19 high give a height of 19.
      if (item.Type == MenuItemTypes.mitSeparator)
        height = item.SeparatorSize.cY;
      else
      {
        height = item.CheckSize.cY;
        if (item.SeparatorSize.cY > height) height = item.SeparatorSize.cY;
        if (item.TextSize.cY > height) height = item.TextSize.cY;
      }

      misData.itemWidth = (uint)width;
      misData.itemHeight = (uint)height;
    }
    #endregion Emulate MeasureItem

    #region Emulate DrawItem
    /// <summary>
    /// Rectangles for each drawn part of one item, built by LayoutMenuItem from the rectangle in
    /// DRAWITEMSTRUCT. Parts that are not laid out stay as empty rectangles.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    private struct DRAWITEMMETRICS
    {
      public Win32.RECT rcSelection;
      public Win32.RECT rcGutter;
      public Win32.RECT rcCheckBackground;
      public Win32.RECT rgrcPopupCheckSize;
      public Win32.RECT rgrcPopupTextSize;
      public Win32.RECT rgrcPopupSepSize;
      public Win32.RECT rgrcPopupShortcutSize;
    }

    /// <summary>
    /// State numbers passed as iStateId to the theme functions for the popup item part.
    /// </summary>
    private enum POPUPITEMSTATES
    {
      MPI_NORMAL = 1,
      MPI_HOT = 2,
      MPI_DISABLED = 3,
      MPI_DISABLEDHOT = 4,
    };

    /// <summary>
    /// State numbers for the check background part, derived from the item state by
    /// ToCheckBackgroundStateId.
    /// </summary>
    private enum POPUPCHECKBACKGROUNDSTATES 
    {
      MCB_DISABLED = 1,
      MCB_NORMAL = 2,
      MCB_BITMAP = 3,
    };


    /// <summary>
    /// State numbers for the check glyph part; bullets are used for radio-check items.
    /// </summary>
    private enum POPUPCHECKSTATES
    {
      MC_CHECKMARKNORMAL = 1,
      MC_CHECKMARKDISABLED = 2,
      MC_BULLETNORMAL = 3,
      MC_BULLETDISABLED = 4,
    };

    /// <summary>
    /// Maps owner-draw state bits to a popup item state. An item counts as selected when hot-lit or
    /// selected, and as disabled when any bit of the 0x0084 mask is set. For example, selected and
    /// disabled gives MPI_DISABLEDHOT.
    /// </summary>
    private ContextMenuSubClass.POPUPITEMSTATES ToItemStateId(uint uItemState)
    {
      bool isSelected = ((uItemState & (Win32.ODS_HOTLIGHT | Win32.ODS_SELECTED)) != 0);
      bool isDisabled = ((uItemState & 0x0084) != 0);
      ContextMenuSubClass.POPUPITEMSTATES iStateId;
      if (isSelected)
        iStateId = (isDisabled) ? POPUPITEMSTATES.MPI_DISABLEDHOT : POPUPITEMSTATES.MPI_HOT;
      else
        iStateId = (isDisabled) ? POPUPITEMSTATES.MPI_DISABLED : POPUPITEMSTATES.MPI_NORMAL;
      return iStateId;
    }

    /// <summary>
    /// Width of a rectangle; negative when Right lies left of Left.
    /// </summary>
    private int RectWidth(Win32.RECT r)
    {
      return r.Right - r.Left;
    }

    private int RectHeight(Win32.RECT r)
    {
      return r.Bottom - r.Top;
    }

    /// <summary>
    /// Shrinks a rectangle by margins on every side, the inverse of ToMeasureSize. For example,
    /// (0,0,18,18) with margins of 1 gives (1,1,17,17).
    /// </summary>
    private Win32.RECT ToDrawRect(ref Win32.RECT prcMeasure, ref Win32.MARGINS pmargins)
    {
      Win32.RECT rcRet = new Win32.RECT();
      Win32.SetRect(ref rcRet,
        prcMeasure.Left + pmargins.cxLeftWidth,
        prcMeasure.Top + pmargins.cyTopHeight,
        prcMeasure.Right - pmargins.cxRightWidth,
        prcMeasure.Bottom - pmargins.cyBottomHeight);
      return rcRet;
    }

    /// <summary>
    /// Disabled and disabled-hot items get the disabled background; normal and hot items share the
    /// normal one.
    /// </summary>
    private ContextMenuSubClass.POPUPCHECKBACKGROUNDSTATES ToCheckBackgroundStateId(ContextMenuSubClass.POPUPITEMSTATES iStateId)
    {
      ContextMenuSubClass.POPUPCHECKBACKGROUNDSTATES cb;
      if (iStateId == POPUPITEMSTATES.MPI_DISABLED || iStateId == POPUPITEMSTATES.MPI_DISABLEDHOT)
        cb = POPUPCHECKBACKGROUNDSTATES.MCB_DISABLED;
      else /* MPI_NORMAL, MPI_HOT */
        cb = POPUPCHECKBACKGROUNDSTATES.MCB_NORMAL;
      return cb;
    }

    /// <summary>
    /// Picks a bullet for radio-check items and a check mark otherwise, each in a disabled or
    /// normal variant.
    /// </summary>
    private ContextMenuSubClass.POPUPCHECKSTATES ToCheckStateId(IMenuItem item, ContextMenuSubClass.POPUPITEMSTATES iStateId)
    {
      ContextMenuSubClass.POPUPCHECKSTATES cs;
      if (item.IsRadioCheck == true)
      {
        if (iStateId == POPUPITEMSTATES.MPI_DISABLED || iStateId == POPUPITEMSTATES.MPI_DISABLEDHOT)
          cs = POPUPCHECKSTATES.MC_BULLETDISABLED;
        else /* MPI_NORMAL, MPI_HOT */
          cs = POPUPCHECKSTATES.MC_BULLETNORMAL;
      }
      else
      {
        if (iStateId == POPUPITEMSTATES.MPI_DISABLED || iStateId == POPUPITEMSTATES.MPI_DISABLEDHOT)
          cs = POPUPCHECKSTATES.MC_CHECKMARKDISABLED;
        else /* MPI_NORMAL, MPI_HOT */
          cs = POPUPCHECKSTATES.MC_CHECKMARKNORMAL;
      }
      return cs;
    }

    /// <summary>
    /// Lays out the item's parts left to right from its left margin: check, separator, then text.
    /// Each part is centred vertically by (item height - part height) / 2. The check background,
    /// the gutter, and either the separator line or the selection rectangle are placed after that.
    /// For example, in an item 24 high, text 19 high moves down by 2.
    /// </summary>
    private DRAWITEMMETRICS LayoutMenuItem(IMenuItem mi, Win32.DRAWITEMSTRUCT dis)
    {
      DRAWITEMMETRICS di = new DRAWITEMMETRICS();
      int dcHeight = this.RectHeight(dis.rcItem);
      bool isSeparator = mi.Type == MenuItemTypes.mitSeparator;
      int itemLeft = dis.rcItem.Left + this.marPopupItem.cxLeftWidth;
      int itemTop = dis.rcItem.Top;
      Win32.RECT _rc = new Win32.RECT();
      int cx;
      int cy;

      if (mi.CheckSize.cX > 0)
      {
        itemLeft += this.marPopupCheckBackground.cxLeftWidth;
        cx = mi.CheckSize.cX;
        // Removes the background padding that DoMeasureItem added to the check height.
        cy = mi.CheckSize.cY - this.cyMarCheckBackground;
        Win32.SetRect(ref _rc,
          itemLeft,
          itemTop,
          (itemLeft + cx),
          (itemTop + cy));
        di.rgrcPopupCheckSize = this.ToDrawRect(ref _rc, ref this.marPopupCheck);
        Win32.OffsetRect(ref di.rgrcPopupCheckSize, 0, ((dcHeight - cy) / 2));
        itemLeft += this.marPopupCheckBackground.cxRightWidth;
        itemLeft += cx;
      }
      if (mi.SeparatorSize.cX > 0)
      {
        cx = mi.SeparatorSize.cX;
        cy = mi.SeparatorSize.cY;
        Win32.SetRect(ref _rc,
          itemLeft,
          itemTop,
          (itemLeft + cx),
          (itemTop + cy));
        di.rgrcPopupSepSize = this.ToDrawRect(ref _rc, ref this.marPopupText);
        Win32.OffsetRect(ref di.rgrcPopupSepSize, 0, ((dcHeight - cy) / 2));
        itemLeft += cx;
      }
      if (mi.TextSize.cX > 0)
      {
        cx = mi.TextSize.cX;
        cy = mi.TextSize.cY;
        Win32.SetRect(ref _rc,
          itemLeft,
          itemTop,
          (itemLeft + cx),
          (itemTop + cy));
        di.rgrcPopupTextSize = this.ToDrawRect(ref _rc, ref this.marPopupText);
        Win32.OffsetRect(ref di.rgrcPopupTextSize, 0, ((dcHeight - cy) / 2));
        // The shortcut shares the text's top, bottom and left edge but runs to the item's right
        // edge minus iPopupBorderSize, so right-aligned shortcut text ends near the item's right
        // side.
        Win32.SetRect(ref di.rgrcPopupShortcutSize,
          di.rgrcPopupTextSize.Left, di.rgrcPopupTextSize.Top,
          dis.rcItem.Right - this.iPopupBorderSize,
          di.rgrcPopupTextSize.Bottom);
        itemLeft += cx;
      }

      // The check background uses the check size even when no check part was laid out. It is grown
      // by the background margins here and shrunk by them again in ToDrawRect.
      cx = mi.CheckSize.cX;
      cy = mi.CheckSize.cY - this.cyMarCheckBackground;
      Win32.SIZE s;
      s.cX = cx;
      s.cY = cy;
      Win32.SIZE sizePopupCheckBackgroundBitmap = this.ToMeasureSize(ref s, ref this.marPopupCheckBackground);
      itemLeft = dis.rcItem.Left + this.marPopupItem.cxLeftWidth;
      Win32.SetRect(ref _rc,
        itemLeft,
        itemTop,
        (itemLeft + sizePopupCheckBackgroundBitmap.cX),
        (itemTop + sizePopupCheckBackgroundBitmap.cY));
      di.rcCheckBackground = this.ToDrawRect(ref _rc, ref this.marPopupCheckBackground);
      Win32.OffsetRect(ref di.rcCheckBackground, 0, ((dcHeight - sizePopupCheckBackgroundBitmap.cY) / 2));
      itemLeft = dis.rcItem.Left;

      // The gutter runs from the item's left edge across the left item margin and the check
      // background, ending one pixel short, and covers the full item height.
      s.cX = mi.CheckSize.cX;
      sizePopupCheckBackgroundBitmap = this.ToMeasureSize(ref s, ref this.marPopupCheckBackground);
      Win32.SetRect(ref di.rcGutter,
        itemLeft,
        itemTop,
        (itemLeft + this.marPopupItem.cxLeftWidth + sizePopupCheckBackgroundBitmap.cX - 1),
        (itemTop + dcHeight));
      // A separator gets a line from just right of the gutter to the right item margin; any other
      // item gets a selection rectangle inside the item margins.
      if (isSeparator == true)
      {
        itemLeft = di.rcGutter.Right + this.marPopupItem.cxLeftWidth;
        Win32.SetRect(ref _rc,
          itemLeft,
          itemTop,
          dis.rcItem.Right - this.marPopupItem.cxRightWidth,
          (itemTop + mi.SeparatorSize.cY));
        di.rgrcPopupSepSize = this.ToDrawRect(ref _rc, ref this.marPopupItem);
        Win32.OffsetRect(ref di.rgrcPopupSepSize, 0, ((dcHeight - mi.SeparatorSize.cY) / 2));
      }
      else
      {
        itemLeft = dis.rcItem.Left + this.marPopupItem.cxLeftWidth;
        Win32.SetRect(ref di.rcSelection,
          itemLeft,
          itemTop,
          dis.rcItem.Right - this.marPopupItem.cxRightWidth,
          (itemTop + dcHeight));
      }

      return di;
    }

    /// <summary>
    /// Draws a custom item into the DC given in DRAWITEMSTRUCT. Empty rectangles and focus-only
    /// actions are skipped; only a full draw or a selection change paints. The DC state is saved
    /// and restored around the drawing, so the colours, background mode and objects changed here do
    /// not carry over to the menu's own painting.
    /// </summary>
    private void DoDrawItem(Win32.DRAWITEMSTRUCT drwData, IMenuItem item)
    {
      if (Win32.IsRectEmpty(ref drwData.rcItem))
        return;
      if (drwData.itemAction != Win32.ODA_DRAWENTIRE && drwData.itemAction != Win32.ODA_SELECT)
        return;

      int dcSave = 0;
      try
      {
        dcSave = Win32.SaveDC(drwData.hDC);

        DRAWITEMMETRICS di;

        // Layout is computed for both paths; the emulated path uses only the check, text and
        // shortcut rectangles.
        POPUPITEMSTATES iStateId = this.ToItemStateId(drwData.itemState);
        di = this.LayoutMenuItem(item, drwData);
        if (this.isThemed == true)
        {
          /* Below repeats a weird Win32 API problem where the
           * menu thinks it is painting a non transparent menu
           * even when it is transparent. Hence, force the parent
           * behind to be drawn to properly display the menu
           * under transparency and just afterward the useful
           * work of drawing the real menu. */
          if (this.IsThemeBackgroundPartiallyTransparent(this.hTheme, 14 /*MP_POPUPITEM*/, (int)iStateId) == true)
          {
            this.DrawThemeBackground(this.hTheme, drwData.hDC, 9 /*MP_POPUPBACKGROUND*/, 0, ref drwData.rcItem, IntPtr.Zero);
          }

          // Drawing order matters: gutter first, then the item background, then the check
          // background and glyph, with text last on top.
          this.DrawThemeBackground(this.hTheme, drwData.hDC, 13 /*MP_POPUPGUTTER*/, 0/*Normal*/, ref di.rcGutter, IntPtr.Zero);
          if (item.Type == MenuItemTypes.mitSeparator)
          {
            this.DrawThemeBackground(this.hTheme, drwData.hDC, 15 /*MP_POPUPSEPARATOR*/, 0, ref di.rgrcPopupSepSize, IntPtr.Zero);
          }
          else
          {
            this.DrawThemeBackground(this.hTheme, drwData.hDC, 14 /*MP_POPUPITEM*/, (int)iStateId, ref di.rcSelection, IntPtr.Zero);
            if (item.IsChecked == true)
            {
              this.DrawThemeBackground(this.hTheme, drwData.hDC, 12 /*MP_POPUPCHECKBACKGROUND*/, (int)this.ToCheckBackgroundStateId(iStateId), ref di.rcCheckBackground, IntPtr.Zero);
              this.DrawThemeBackground(this.hTheme, drwData.hDC, 11 /*MP_POPUPCHECK*/, (int)this.ToCheckStateId(item, iStateId), ref di.rgrcPopupCheckSize, IntPtr.Zero);
            }
            // Text is left-aligned and centred vertically in its rectangle.
            this.DrawThemeText(this.hTheme, drwData.hDC, 14 /*MP_POPUPITEM*/, (int)iStateId,
              item.Text, item.Text.Length, (Win32.DT_SINGLELINE | Win32.DT_LEFT | Win32.DT_VCENTER), 0, ref di.rgrcPopupTextSize);
            if (item.HaveShortcut)
            {
              this.DrawThemeText(this.hTheme, drwData.hDC, 14 /*MP_POPUPITEM*/, (int)iStateId,
                item.ShortcutText, item.ShortcutText.Length, (Win32.DT_SINGLELINE | Win32.DT_RIGHT | Win32.DT_VCENTER), 0, ref di.rgrcPopupShortcutSize);
            }
          }
        }
        else
        {
          bool bSelected = ((drwData.itemState & Win32.ODS_SELECTED) != 0);
          // Selected items get the highlight brush. The background is filled only when the item is
          // selected or the action is a selection change; a selection change also repaints the
          // plain menu colour when the selection moves away.
          IntPtr bkBrush = Win32.GetSysColorBrush(bSelected == true ? COLOR_HIGHLIGHT : COLOR_MENU);
          if (bSelected == true || drwData.itemAction == Win32.ODA_SELECT)
            Win32.FillRect(drwData.hDC, ref drwData.rcItem, bkBrush);
          if (item.IsSeparator == false)
          {
            if (item.IsChecked)
              this.DrawCheckMark(drwData.hDC, item.IsRadioCheck, bSelected, ref di.rgrcPopupCheckSize);

            Win32.SetBkMode(drwData.hDC, Win32.TRANSPARENT);
            // For grayed items the gray text colour takes precedence over the selection colour.
            uint dwColor = Win32.GetSysColor(item.IsGrayed == true ? COLOR_GRAYTEXT : (bSelected == true ? COLOR_HIGHLIGHTTEXT : COLOR_MENUTEXT));
            Win32.SetTextColor(drwData.hDC, dwColor);
            Win32.DrawText(drwData.hDC, item.Text, item.Text.Length, ref di.rgrcPopupTextSize, (Win32.DT_SINGLELINE | Win32.DT_LEFT | Win32.DT_VCENTER));
            if (item.HaveShortcut)
              Win32.DrawText(drwData.hDC, item.ShortcutText, item.ShortcutText.Length, ref di.rgrcPopupShortcutSize, (Win32.DT_SINGLELINE | Win32.DT_RIGHT | Win32.DT_VCENTER));
          }
        }
      }
      finally
      {
        // SaveDC returns zero on failure, and then there is nothing to restore.
        if (dcSave != 0)
          Win32.RestoreDC(drwData.hDC, dcSave);
      }
    }

    /// <summary>
    /// Creates a bitmap the size of the check part with the bullet glyph drawn by DrawFrameControl
    /// and returns it; the caller must delete it. Returns zero if the DC or bitmap cannot be
    /// created. A memory DC starts with a one-pixel monochrome bitmap, so the compatible bitmap
    /// made from it is monochrome.
    /// </summary>
    private IntPtr CreateBulletBitmap()
    {
      IntPtr hDC = IntPtr.Zero;
      IntPtr hBitmap = IntPtr.Zero;
      hDC = Win32.CreateCompatibleDC(IntPtr.Zero);
      if (hDC != IntPtr.Zero)
      {
        hBitmap = Win32.CreateCompatibleBitmap(hDC,
          this.sizePopupCheck.cX,
          this.sizePopupCheck.cY);
        if (hBitmap != IntPtr.Zero)
        {
          IntPtr oldBitmap = Win32.SelectObject(hDC, hBitmap);
          Win32.RECT rc;
          rc.Left = 0;
          rc.Top = 0;
          rc.Right = this.sizePopupCheck.cX;
          rc.Bottom = this.sizePopupCheck.cY;
          Win32.DrawFrameControl(hDC, ref rc, Win32.DFC_MENU, Win32.DFCS_MENUBULLET);
          Win32.SelectObject(hDC, oldBitmap);
        }
        Win32.DeleteDC(hDC);
      }
      return hBitmap;
    }

    /// <summary>
    /// Same as CreateBulletBitmap but draws the check mark glyph.
    /// </summary>
    private IntPtr CreateCheckBitmap() 
    {
      IntPtr hDC = IntPtr.Zero;
      IntPtr hBitmap = IntPtr.Zero;
      hDC = Win32.CreateCompatibleDC(IntPtr.Zero);
      if (hDC != IntPtr.Zero)
      {
        hBitmap = Win32.CreateCompatibleBitmap(hDC,
          this.sizePopupCheck.cX,
          this.sizePopupCheck.cY);
        if (hBitmap != IntPtr.Zero)
        {
          IntPtr oldBitmap = Win32.SelectObject(hDC, hBitmap);
          Win32.RECT rc;
          rc.Left = 0;
          rc.Top = 0;
          rc.Right = this.sizePopupCheck.cX;
          rc.Bottom = this.sizePopupCheck.cY;
          Win32.DrawFrameControl(hDC, ref rc, Win32.DFC_MENU, Win32.DFCS_MENUCHECK);
          Win32.SelectObject(hDC, oldBitmap);
        }
        Win32.DeleteDC(hDC);
      }
      return hBitmap;
    }

    /// <summary>
    /// Draws the check or bullet glyph at rc by blitting a monochrome glyph bitmap. During the blit
    /// the text and background colours map the bitmap's bits, so both are set first and restored
    /// afterwards. The raster operation depends on the selection state. rc is passed by reference
    /// and is shifted in place by one or two pixels.
    /// </summary>
    private void DrawCheckMark(IntPtr hdc, bool bRadioCheck, bool bSelected, ref Win32.RECT rc)
    {
      uint cr;
      IntPtr hBulletDC;
      uint color;
      uint dwColor;
      IntPtr hBitmap;
      IntPtr oldBitmap;
      Win32.BITMAP bm = new Win32.BITMAP();

      if (bSelected)
        cr = 0x00B8074A;
      else
        cr = 0x008800C6; // SRCAND
      hBulletDC = Win32.CreateCompatibleDC(hdc);
      if (hBulletDC != IntPtr.Zero)
      {
        if (bRadioCheck == true)
          hBitmap = this.CreateBulletBitmap();
        else
          hBitmap = this.CreateCheckBitmap();
        // Without a bitmap the memory DC is freed and nothing is drawn.
        if (hBitmap == IntPtr.Zero)
        {
          Win32.DeleteDC(hBulletDC);
          return;
        }
        // The blit size comes from the bitmap itself, not from rc.
        Win32.GetObject(hBitmap, Marshal.SizeOf(bm), ref bm);
        oldBitmap = Win32.SelectObject(hBulletDC, hBitmap);
        dwColor = Win32.SetTextColor(hdc, 0);
        color = Win32.SetBkColor(hdc, 16777215);
        if (bRadioCheck == true)
          Win32.OffsetRect(ref rc, 1, 1);
        else
          Win32.OffsetRect(ref rc, 2, 1);
        Win32.BitBlt(hdc, rc.Left,
          rc.Top,
          bm.bmWidth,
          bm.bmHeight,
          hBulletDC,
          0, 0,
          cr);
        Win32.SetTextColor(hdc, dwColor);
        Win32.SetBkColor(hdc, color);
        // The glyph bitmap is selected out of the memory DC before it is deleted, since GDI
        // objects are not deleted while selected into a DC.
        Win32.SelectObject(hBulletDC, oldBitmap);
        Win32.DeleteObject(hBitmap);
        Win32.DeleteDC(hBulletDC);
      }
    }
    #endregion Emulate DrawItem

    /// <summary>
    /// Replacement procedure for the child window. It classifies the context menu target, inserts
    /// custom items when the popup initialises and shows custom item descriptions in the status
    /// bar. It also runs menu loop handling for browser version 7 or lower and restores the old
    /// procedure when the window is destroyed. Messages fall through to the previous procedure
    /// unless a branch returns its own result.
    /// </summary>
    private int IEServerWndProc(IntPtr hwnd, uint msg, Int32 wParam, Int32 lParam)
    {
      if (msg == Win32.WM_CONTEXTMENU)
      {
        IHTMLElement elem = null;
        IHTMLDocument2 doc = null;
        IHTMLSelectionObject sel = null;
        try
        {
          POINT pt = new POINT();
          // Screen coordinates arrive packed in lParam. The low word is sign-extended through
          // short, and the arithmetic shift keeps the sign of y, so positions left of or above the
          // primary screen stay negative.
          pt.x = (short)(lParam & 0xffff);
          pt.y = lParam >> 16;
          Win32.ScreenToClient(this.hwndIEServer, ref pt);
          this.menuLocation.X = pt.x;
          this.menuLocation.Y = pt.y;

          // Contexts are reset for each request, so a failed lookup leaves only mcAll.
          this.currentContexts = ADXIEMenuContexts.mcAll;
          this.currentExtendedContexts = ADXIEExtendedMenuContexts.ecNone;

          // The document is read late-bound, by property name, from the browser object.
          doc = this.module.IEObj.GetType().InvokeMember("Document", BindingFlags.GetProperty, null, this.module.IEObj, null) as IHTMLDocument2; 
          if (doc != null)
          {
            sel = doc.selection;

            // A text selection takes precedence over the element under the cursor.
            if (Globals.CompareOBDELIXStrings(sel.type, "Text"))
              this.currentContexts |= ADXIEMenuContexts.mcTextSelection;
            else
            {
              // elementFromPoint takes client coordinates, hence the ScreenToClient above. The
              // type tests run in order and the first interface the element supports decides the
              // contexts, so reordering the chain can change the result for elements that support
              // several.
              elem = doc.elementFromPoint(pt.x, pt.y);
              if (elem is IHTMLAnchorElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcAnchor;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecAnchor;
              }
              else if (elem is IHTMLAreaElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecArea;
              }
              else if (elem is IHTMLBlockElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecBlock;
              }
              else if (elem is IHTMLBodyElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecBody;
              }
              else if (elem is IHTMLBRElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecBR;
              }
              else if (elem is IHTMLButtonElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecButton;
              }
              else if (elem is IHTMLEmbedElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecEmbed;
              }
              else if (elem is IHTMLFieldSetElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecFieldSet;
              }
              else if (elem is IHTMLFontElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecFont;
              }
              else if (elem is IHTMLFormElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecForm;
              }
              else if (elem is IHTMLFrameElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecFrame;
              }
              else if (elem is IHTMLFrameSetElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecFrameSet;
              }
              else if (elem is IHTMLImgElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcImages;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecImage;
              }
              else if (elem is IHTMLInputButtonElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecInputButton;
              }
              else if (elem is IHTMLInputFileElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecInputFile;
              }
              else if (elem is IHTMLInputImage)
              {
                this.currentContexts |= ADXIEMenuContexts.mcImages;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecInputImage;
              }
              else if (elem is IHTMLInputTextElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecInputText;
              }
              else if (elem is IHTMLLabelElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecLabel;
              }
              else if (elem is IHTMLLinkElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcAnchor;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecLink;
              }
              else if (elem is IHTMLListElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecList;
              }
              else if (elem is IHTMLMapElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecMap;
              }
              else if (elem is IHTMLMarqueeElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecMarquee;
              }
              else if (elem is IHTMLObjectElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecObject;
              }
              else if (elem is IHTMLOptionElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecOption;
              }
              else if (elem is IHTMLOptionButtonElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecOptionButton;
              }
              else if (elem is IHTMLParaElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecPara;
              }
              else if (elem is IHTMLParamElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecParam;
              }
              else if (elem is IHTMLPhraseElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecPhrase;
              }
              else if (elem is IHTMLScriptElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecScript;
              }
              else if (elem is IHTMLSelectElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecSelect;
              }
              else if (elem is IHTMLStyleElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecStyle;
              }
              else if (elem is IHTMLTable)
              {
                this.currentContexts |= ADXIEMenuContexts.mcTables;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecTable;
              }
              else if (elem is IHTMLTableCaption)
              {
                this.currentContexts |= ADXIEMenuContexts.mcTables;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecTableCaption;
              }
              else if (elem is IHTMLTableCell)
              {
                this.currentContexts |= ADXIEMenuContexts.mcTables;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecTableCell;
              }
              else if (elem is IHTMLTableCol)
              {
                this.currentContexts |= ADXIEMenuContexts.mcTables;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecTableCol;
              }
              else if (elem is IHTMLTableRow)
              {
                this.currentContexts |= ADXIEMenuContexts.mcTables;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecTableRow;
              }
              else if (elem is IHTMLTableSection)
              {
                this.currentContexts |= ADXIEMenuContexts.mcTables;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecTableSection;
              }
              else if (elem is IHTMLTextAreaElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecTextArea;
              }
              else if (elem is IHTMLTitleElement)
              {
                this.currentContexts |= ADXIEMenuContexts.mcControls;
                this.currentExtendedContexts |= ADXIEExtendedMenuContexts.ecTitle;
              }
              else
                this.currentContexts |= ADXIEMenuContexts.mcDefault;
            }
            // Set only when the document was read without an exception; the next WM_INITMENUPOPUP
            // then adds the items.
            this.modifyMenu = true;
          }
        }
        catch
        { }
        finally
        {
          // COM references are released on every path, including after a swallowed exception.
          if (elem != null)
            Marshal.ReleaseComObject(elem);
          if (sel != null)
            Marshal.ReleaseComObject(sel);
          if (doc != null)
            Marshal.ReleaseComObject(doc);
        }
      }
      else if (msg == Win32.WM_INITMENUPOPUP)
      {
        int result = 0;
        bool found = false;
        if (this.modifyMenu == true)
        {
          // The previous procedure runs first so the browser fills the menu; custom items are then
          // inserted into what it built.
          this.activeMenu = (IntPtr)wParam;
          result = Win32.CallWindowProc(this.oldIEServerWndProc, hwnd, (int)msg, wParam, lParam);
          try
          {
            // endId restarts at startId and each DoCreateMenuItem advances it through the
            // reference, so after the loops startId..endId covers the created IDs.
            this.endId = this.startId;
            // Items go in before the last separator of the menu, or at its end when it has none.
            int position = this.GetDefaultPosition((IntPtr)wParam);
            // With contexts other than bare mcAll, items must match the current flags; with bare
            // mcAll, only items that declare mcAll are added.
            if (this.currentContexts != ADXIEMenuContexts.mcAll)
            {
              foreach (ADXIECustomContextMenuCommandItem contextMenuItem in this.module.ContextMenu)
              {
                // An item is added when its Contexts include every bit of currentContexts, or when
                // it declares no context at all. With mcAll|mcAnchor as the current set, an item
                // must carry both of those bits.
                if (((contextMenuItem.Contexts & this.currentContexts) == this.currentContexts) || contextMenuItem.Contexts == ADXIEMenuContexts.mcAll)
                {
                  // An item with extended contexts must also contain every current extended flag.
                  // An item with ecAnchor is added for an anchor, for example, but not for an
                  // image, which sets ecImage.
                  if (contextMenuItem.ExtendedContexts != ADXIEExtendedMenuContexts.ecNone)
                  {
                    if ((contextMenuItem.ExtendedContexts & this.currentExtendedContexts) == this.currentExtendedContexts)
                    {
                      this.releaseMenu = true;
                      contextMenuItem.DoCreateMenuItem(wParam, position, this.currentContexts, this.currentExtendedContexts, this.menuLocation, this.module.IEVersion, this.isThemed, ref this.endId);
                      position += 1;
                    }
                  }
                  else
                  {
                    this.releaseMenu = true;
                    contextMenuItem.DoCreateMenuItem(wParam, position, this.currentContexts, this.currentExtendedContexts, this.menuLocation, this.module.IEVersion, this.isThemed, ref this.endId);
                    position += 1;
                  }
                }
              }
            }
            else
            {
              foreach (ADXIECustomContextMenuCommandItem contextMenuItem in this.module.ContextMenu)
              {
                if (contextMenuItem.Contexts == ADXIEMenuContexts.mcAll)
                {
                  this.releaseMenu = true;
                  contextMenuItem.DoCreateMenuItem(wParam, position, this.currentContexts, this.currentExtendedContexts, this.menuLocation, this.module.IEVersion, this.isThemed, ref this.endId);
                  position += 1;
                }
              }
            }
          }
          finally
          {
            // Cleared even if item creation throws, so later popups are not given items again.
            this.modifyMenu = false;
          }
        }
        else
        {
          found = false;
          // For a popup that belongs to a custom item, TRUE is returned without calling the
          // previous procedure; every other popup passes through to it.
          foreach(ADXIECustomContextMenuCommandItem contextMenuItem in this.module.ContextMenu)
          {
            if (contextMenuItem.IsPopupHandleValid(wParam) == true)
            {
              result = Win32.TRUE;
              found = true;
              break;
            }
          }
          if (found == false)
            result = Win32.CallWindowProc(this.oldIEServerWndProc, hwnd, (int)msg, wParam, lParam);
        }
        return result;
      }
      else if (msg == 293) // WM_UNINITMENUPOPUP
      {
        // For browser version 8 or later this message is handled in ProcessIEServerWndMessages
        // instead.
        if (this.module.IEVersion <= 7)
          this.UnloadMenuPopup(wParam);
      }
      else if (msg == Win32.WM_MENUSELECT)
      {
        // The previous procedure runs first and its result is returned; the status text set below
        // replaces whatever it showed.
        int rc = Win32.CallWindowProc(this.oldIEServerWndProc, hwnd, (int)msg, wParam, lParam);
        this.itemId = -1;
        uint uFlags = ((uint)wParam >> 16);
        // A high word of 0xFFFF means the menu closed, so no item is looked up.
        if (uFlags != 0xFFFF)
        {
          int wIDCmd = (wParam & 0xffff);
          Win32.MENUITEMINFO mii = new Win32.MENUITEMINFO();
          mii.cbSize = (uint)Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
          // For a command item the low word is its ID; for a submenu it is a position, so the ID
          // is read from the item at that position.
          if ((uFlags & Win32.MF_POPUP) != Win32.MF_POPUP)
          {
            this.itemId = wIDCmd;
            if (this.msgHook != null)
            {
              this.msgHook.ItemId = this.itemId;
              this.msgHook.HMenu = lParam;
            }
          }
          else
          {
            mii.fMask = Win32.MIIM_FTYPE | Win32.MIIM_ID;
            if (Win32.GetMenuItemInfo(new IntPtr(lParam), (uint)wIDCmd, true, ref mii))
            {
              wIDCmd = (int)mii.wID;
            }
          }
          // Only non-separator items inside the custom range get a description. The pointer stored
          // four bytes into the item data is read as the description string; the text is empty
          // when either pointer is zero.
          if (wIDCmd >= this.startId && wIDCmd <= this.endId && (uFlags & Win32.MFT_SEPARATOR) == 0)
          {
            mii.fMask = Win32.MIIM_DATA;

            // Get the menu item ptr
            if (Win32.GetMenuItemInfo(new IntPtr(lParam), (uint)wIDCmd, false, ref mii))
            {
              String description = String.Empty;
              if (mii.dwItemData != IntPtr.Zero)
              {
                IntPtr ptrDescription = (IntPtr)Marshal.ReadInt32((IntPtr)(mii.dwItemData.ToInt32() + 4));
                if (ptrDescription != IntPtr.Zero)
                {
                  description = System.Runtime.InteropServices.Marshal.PtrToStringAuto(ptrDescription);
                }
              }
              this.module.ChangeStatusText(description);
            }
          }
        }
        return rc;
      }
      else if (msg == Win32.WM_ENTERMENULOOP)
      {
        if (this.module.IEVersion <= 7)
          this.InterMenuLoop();
      }
      else if (msg == Win32.WM_EXITMENULOOP)
      {
        if (this.module.IEVersion <= 7)
          this.ExitMenuLoop();
      }
      else if (msg == Win32.WM_NCDESTROY)
      {
        // The old procedure is put back before the delegate's pin is freed, so the window no
        // longer points at the delegate when it becomes collectable; the message still reaches the
        // previous procedure below.
        Win32.SetWindowLong(hwnd, 
          Win32.GWL_WNDPROC, this.oldIEServerWndProc);
        this.DisconnectIEServer();
      }

      return Win32.CallWindowProc(this.oldIEServerWndProc, hwnd, (int)msg, wParam, lParam);
    }

    /// <summary>
    /// Replacement procedure for the parent window. It passes every message to the saved procedure
    /// and unhooks itself on WM_NCDESTROY.
    /// </summary>
    private int ParentWndProc(IntPtr hwnd, uint msg, Int32 wParam, Int32 lParam)
    {
      if (msg == Win32.WM_NCDESTROY)
      {
        Win32.SetWindowLong(hwnd,
          Win32.GWL_WNDPROC, this.oldParentWndProc);
        this.DisconnectParent();
      }
      return Win32.CallWindowProc(this.oldParentWndProc, hwnd, (int)msg, wParam, lParam);
    }

    /// <summary>
    /// Starts the message hook for a menu loop, but only while modifyMenu is set: that is, after a
    /// context menu request was classified and before its popup was initialised. The current status
    /// text is saved for ExitMenuLoop.
    /// </summary>
    private void InterMenuLoop()
    {
      if (this.modifyMenu == false)
        return;
      this.currentStatusText = this.module.GetStatusText();
      this.msgHook = new CTXMessageFilterHook();
      this.msgHook.ConnectTo(this.hwndIEServer);
    }

    /// <summary>
    /// Ends a menu loop that InterMenuLoop started. If the activated item is a custom command, the
    /// commands of items that did not match the current contexts are cleared, and the command is
    /// posted to the module's native window. The status text is then restored and the hook
    /// disposed.
    /// </summary>
    private void ExitMenuLoop()
    {
      if (this.msgHook == null)
        return;
      // An activated ID of zero means no item was picked.
      if (this.msgHook.ActivatedItemId != 0 && (this.msgHook.ActivatedItemId >= this.startId && this.msgHook.ActivatedItemId <= this.endId))
      {
        if (this.currentContexts != ADXIEMenuContexts.mcAll)
        {
          foreach (ADXIECustomContextMenuCommandItem contextMenuItem in this.module.ContextMenu)
          {
            if (contextMenuItem.Contexts != ADXIEMenuContexts.mcAll)
            {
              // Items lacking any current context bit are cleared. Items that match but declare
              // extended contexts are cleared when they lack any current extended bit, mirroring
              // the insertion test.
              if ((contextMenuItem.Contexts & this.currentContexts) != this.currentContexts)
              {
                contextMenuItem.ClearCommands();
              }
              else if (contextMenuItem.ExtendedContexts != ADXIEExtendedMenuContexts.ecNone)
              {
                if ((contextMenuItem.ExtendedContexts & this.currentExtendedContexts) != this.currentExtendedContexts)
                {
                  contextMenuItem.ClearCommands();
                }
              }
            }
          }
        }
        else
        {
          // With no current context, only the items bound to some context are cleared. Items with
          // mcAll keep their commands.
          foreach (ADXIECustomContextMenuCommandItem contextMenuItem in this.module.ContextMenu)
          {
            if (contextMenuItem.Contexts != ADXIEMenuContexts.mcAll)
            {
              contextMenuItem.ClearCommands();
            }
          }
        }
        // wParam carries the activated ID. lParam packs the menu location with Y in the high word
        // and X in the low word; X 100 and Y 50 give 50 * 65536 + 100 = 3276900.
        Win32.PostMessage(this.module.NativeWindowHandle, 0x2E2Cu, (IntPtr)(long)this.msgHook.ActivatedItemId, (IntPtr)((this.menuLocation.Y << 16) | (this.menuLocation.X & 0xffff)));
      }
      this.module.ChangeStatusText(this.currentStatusText);
      this.msgHook.Dispose();
      this.msgHook = null;
    }

    /// <summary>
    /// Releases the custom items only for the popup that received them, and only once: releaseMenu
    /// is cleared even if a release throws.
    /// </summary>
    private void UnloadMenuPopup(int wParam)
    {
      if (this.releaseMenu == false || (int)this.activeMenu != wParam)
        return;
      try
      {
        foreach (ADXIECustomContextMenuCommandItem contextMenuItem in this.module.ContextMenu)
        {
          contextMenuItem.DoReleaseMenuItem(wParam, this.currentContexts, this.currentExtendedContexts);
        }
      }
      finally
      {
        this.releaseMenu = false;
      }
    }

    /// <summary>
    /// Derives the first custom command ID from two weighted byte sums: the assembly's public key
    /// token bytes and the 16 bytes of the module type's GUID, each byte multiplied by its position
    /// counted from 1. The short casts make each sum wrap within 16 bits. The GUID sum is added
    /// only when the total plus 100 stays within short.MaxValue; otherwise the token sum alone is
    /// returned. Token bytes 1 and 2 give 5; with a GUID sum of 300, 405 fits, so 305 is returned.
    /// </summary>
    private short GetDefaultId()
    {
      short guidToken = 0;
      short tokenSum = 0;

      byte[] token = this.module.GetType().Assembly.GetName().GetPublicKeyToken();
      // A null token leaves the token sum at 0, and so does an empty token, whose loop does not
      // run.
      if (token != null)
        for (int i = 0; i < token.Length; i++)
        {
          tokenSum = (short)(tokenSum + token[i] * (i + 1));
        }
      byte[] bytes = this.module.GetType().GUID.ToByteArray();
      for (int i = 0; i < bytes.Length; i++)
      {
        guidToken = (short)(guidToken + bytes[i] * (i + 1));
      }
      if(tokenSum + guidToken + 100 <= short.MaxValue)
        tokenSum = (short)(tokenSum + guidToken);
      return tokenSum;
    }

    /// <summary>
    /// Returns the index of the last separator in the menu, or the item count when it has none. An
    /// empty menu, or a count that fails, gives 0. For example, items A, separator, B, separator, C
    /// give 3, so custom items land before the final separator.
    /// </summary>
    private int GetDefaultPosition(IntPtr hmenu)
    {
      int position = 0;
      Win32.MENUITEMINFO mii = new Win32.MENUITEMINFO();
      mii.cbSize = (uint)Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
      mii.fMask = Win32.MIIM_FTYPE | Win32.MIIM_ID;
      int itemsCount = Win32.GetMenuItemCount(hmenu);
      if (itemsCount > 0)
      {
        position = itemsCount;
        for (int i = 0; i < itemsCount; i++)
        {
          if (Win32.GetMenuItemInfo(hmenu, (uint)i, true, ref mii))
          {
            if ((Win32.MFT_SEPARATOR & mii.fType) == Win32.MFT_SEPARATOR)
            {
              position = i;
            }
          }
        }
      }
      return position;
    }

    #region MENUITEM structure
    /// <summary>
    /// Pairs a MENUITEMINFO with its IMenuItem. Dispose only suppresses finalization, and the
    /// finalizer only calls Dispose, so neither frees anything.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    private class MENUITEM : IDisposable
    {
      public Win32.MENUITEMINFO mii;
      public IMenuItem pmid;

      public MENUITEM()
      {
        mii = new Win32.MENUITEMINFO();
      }

      ~MENUITEM()
      {
        this.Dispose();
      }

      public void Dispose()
      {
        GC.SuppressFinalize(this); 
      }
    }
    #endregion MENUITEM structure

    #endregion Methods
    }
  #endregion
}
