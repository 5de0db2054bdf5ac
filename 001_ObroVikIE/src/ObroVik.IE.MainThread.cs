/*
 * Lets managed code in each AppDomain take over window procedures of an IE frame and talk to the
 * frame's add-on modules through private window messages. ConnectToMainWindow installs a
 * WH_CALLWNDPROCRET hook on the frame's thread, finds the tab band, its DirectUIHWND child and the
 * command toolbar, and sends setup messages whose lParam points to an 8-byte cookie block.
 * MainWndHookProc runs on that thread, checks the AppDomain cookie, and swaps in TabBandWndProc,
 * ParentWndProc, CommandsWindowProc and CommandsWindowProcParent, or installs a keyboard hook.
 * These procedures post tab, click, key and menu events to the first ADXIEModule of the same frame
 * whose tab is active. They also merge the registered command buttons, images, states and texts
 * kept in CommandsInfo into the toolbar, and drive the Quick Tabs view through accessibility
 * objects. The lock on CurrentInstance guards the shared command and tracking state, and
 * DisconnectContext undoes the setup in reverse before disposing.
 */
namespace ObroVik.IE
{
/// <summary>
///  Main thread windows class
/// </summary>  

using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.Expando;
using System.Security.Permissions;
using System.Text;
using System.Threading;
using Microsoft.Win32;
using Accessibility;
using System.Timers;
using System.Windows.Forms;

/// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/class[@name="MainThreadWindows"]/*' />
internal class MainThreadWindows : IDisposable
{
  /// <summary>
  /// Becomes true only inside Dispose(true), so a second explicit Dispose skips the unmanaged
  /// frees; the finalizer path never sets it.
  /// </summary>
  private bool disposed = false;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/class[@name="MainThreadWindows.MyTimer"]/*' />
  public class MyTimer : System.Timers.Timer
  {
    /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/class[@name="MainThreadWindows.MyTimer.MyTimer"]/*' />
    public MyTimer() : base(){}
  }

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FCurrentInstance"]/*' />
  public static readonly SortedList CurrentInstance = new SortedList();

  // Public variables
  public bool connected = false;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FHwndParent"]/*' />
  public IntPtr hwndParent = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FHwndTabBand"]/*' />
  public IntPtr hwndTabBand = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FHwndIEFrame"]/*' />
  public IntPtr hwndIEFrame = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FHwndQuickTabs"]/*' />
  public IntPtr hwndQuickTabs = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FOldParentWndProc"]/*' />
  public IntPtr oldParentWndProc = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FOldTabBandWndProc"]/*' />
  public IntPtr oldTabBandWndProc = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FNewParentWndProc"]/*' />
  public Win32.WndProc newParentWndProc;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FNewTabBandWndProc"]/*' />
  public Win32.WndProc newTabBandWndProc;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FAccQTabs"]/*' />
  public IAccessible accQTabs = null;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FTimer"]/*' />
  public MainThreadWindows.MyTimer timer = null;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FQtIterations"]/*' />
  public int qtIterations = 0;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FQtMaxIterations"]/*' />
  public int qtMaxIterations = 100;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FLpSubClassID"]/*' />
  public IntPtr lpSubClassID = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FOldMainWndProc"]/*' />
  public IntPtr oldMainWndProc = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FHwndCommands"]/*' />
  public IntPtr hwndCommands = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FHwndParentCommands"]/*' />
  public IntPtr hwndParentCommands = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FOldCommandsWndProc"]/*' />
  public IntPtr oldCommandsWndProc = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FOldCommandsParentWndProc"]/*' />
  public IntPtr oldCommandsParentWndProc = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FActivePopup"]/*' />
  public IntPtr activePopup = IntPtr.Zero;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FCommandsWndProc"]/*' />
  public Win32.WndProc commandsWndProc = null;

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/field[@name="FCommandsParentWndProc"]/*' />
  public Win32.WndProc commandsParentWndProc = null;


  // Private variables
  private MainThreadMouse mouseHook = null;
  /// <summary>
  /// Delegate behind the WH_KEYBOARD hook; it stays in a field and is rooted by keyboardProcHandle
  /// so the collector cannot reclaim it while Windows still holds its function pointer.
  /// </summary>
  private Win32.KeyboardHookProc keyboardProc = null;
  /// <summary>
  /// Hook handle from SetWindowsHookEx, or 0 when no keyboard hook was installed; DisconnectContext
  /// unhooks only when it is non-zero, and GetKeyboardProc passes it to CallNextHookEx.
  /// </summary>
  private int keyboardHook = 0;

  /// <summary>
  /// Each GCHandle roots one delegate whose pointer was handed to Windows as a window or hook
  /// procedure. DisconnectContext frees them only after the hooks are removed and the old
  /// procedures restored, so no native call can reach a delegate that is no longer rooted.
  /// </summary>
  private GCHandle newParentWndProcHandle;
  private GCHandle newTabBandWndProcHandle;
  private GCHandle newMainWndProcHandle;
  private GCHandle wndProcHookHandle;
  private GCHandle commandsWndProcHandle;
  private GCHandle commandsParentWndProcHandle;

  private GCHandle keyboardProcHandle;

  /// <summary>
  /// Delegate for the WH_CALLWNDPROCRET hook that receives the setup messages; wndProcHookHandle
  /// roots it for as long as the hook exists.
  /// </summary>
  private Win32.CallWndRetHookProc wndProc;
  private int currentWndHook = 0;
  /// <summary>
  /// Thread that owns the IE frame; both hooks are installed for this thread only, so their
  /// callbacks and the SetWindowLong calls they make run on the thread that owns the windows.
  /// </summary>
  private int mainThreadId = 0;
  /// <summary>
  /// AppDomain ID, also written into bytes 0-3 of the lpSubClassID block. Every private message
  /// carries such a block, and each handler acts only when its cookie equals this value, so a
  /// handler ignores messages that were sent for another domain.
  /// </summary>
  private int domainID = 0;

  /// <summary>
  /// Set by TBN_INITCUSTOMIZE and cleared when a TBN_GETBUTTONINFO round past the toolbar's last
  /// button returns 0; while set, those out-of-range requests may be answered with registered
  /// commands that are not on the toolbar.
  /// </summary>
  private bool initCustomize = false;
  /// <summary>
  /// Status bar text saved just before a dropdown menu is tracked and written back in the finally
  /// block once the menu closes, so menu item descriptions only replace it temporarily.
  /// </summary>
  private string currentStatusText = string.Empty;
  /// <summary>
  /// Status bar of the active module, set only while a dropdown menu is tracked and zeroed
  /// afterwards; SetStatusText and GetStatusText send their messages to it.
  /// </summary>
  private IntPtr hwndStatusBar = IntPtr.Zero;
  /// <summary>
  /// While true, a new hot dropdown button opens its menu by itself and the key-replace message is
  /// honoured. It is taken from the message filter after a menu closes, and cleared by WM_COMMAND,
  /// TBN_DROPDOWN, and any left or right click seen through WM_PARENTNOTIFY.
  /// </summary>
  private bool enableTracking = false;

  /// <summary>
  /// Registered toolbar commands keyed by command ID. Each entry holds the TBBUTTON used when the
  /// button is inserted or offered for customization, the normal and large image offsets, the
  /// tooltip, and defaultImageIndex. The window procedures read and update it under the lock on
  /// CurrentInstance.
  /// </summary>
  internal SortedList CommandsInfo = new SortedList();
	/// <summary>
	/// GDI bitmap handles for 16-pixel images. They are appended to a 16-pixel toolbar image list
	/// right after the default face, so entry k lands at the default index + 1 + k; Dispose deletes
	/// them.
	/// </summary>
	internal ArrayList ImageList16 = new ArrayList();
  /// <summary>
  /// Same as ImageList16 for toolbars whose image list is not 16 pixels high; these are added after
  /// the large face.
  /// </summary>
  internal ArrayList ImageList24 = new ArrayList();
	
	/// <summary>
	/// -1 until the working image list first arrives, then the value built by Win32.MakeLong from
	/// the default face's image index and the list index. Code later reads its low 16 bits as the
	/// image index and adds image offsets to the whole value.
	/// </summary>
	private int defaultImage = -1;
  /// <summary>
  /// First non-zero image list index seen in TB_SETIMAGELIST; image lists sent for any other index
  /// are passed on without adding faces.
  /// </summary>
  private int workingImageList = -1;

  /// <summary>
  /// Fill mode starts when the original procedure has no more buttons to offer during
  /// TBN_GETBUTTONINFO; currentIndex is then the next CommandsInfo position to check for a command
  /// missing from the toolbar.
  /// </summary>
  private bool fillModeEnabled = false;
  private int currentIndex = -1;

  /// <summary>
  /// True between TBN_INITCUSTOMIZE and TBN_ENDADJUST. originalPosition maps a button index to a
  /// command ID: first the toolbar's order when customization starts, then the indexes at which
  /// fill mode offered registered commands.
  /// </summary>
  private bool customizeActive = false;
  private SortedList originalPosition = new SortedList();
	  
  /// <summary>
  /// Toolbar index of the button last made hot during tracking or last opened by TBN_DROPDOWN; a
  /// hot-item change to the same index is ignored, so one button does not open its menu twice.
  /// </summary>
  private int activeCommand = -1;
  /// <summary>
  /// lParam of the last key-replace message; non-zero marks keyboard navigation, and then a hot
  /// dropdown button is opened with VK_DOWN without first fetching its rectangle.
  /// </summary>
  private int keyDirection = 0;

  /// <summary>
  /// True only while TrackPopupMenuEx runs for a registered command; WM_MENUSELECT descriptions are
  /// shown only then, and tooltips are not supplied.
  /// </summary>
  private bool menuActive = false;

  // Win32 and private message constants
  private const uint WM_PARENTNOTIFY = 0x0210;
  /// <summary>
  /// Standard Win32 values: the right-button message compared against WM_PARENTNOTIFY payloads, the
  /// by-position menu flag, and the TrackPopupMenuEx alignment and no-notify flags used for
  /// dropdown menus.
  /// </summary>
  private const uint WM_RBUTTONDOWN = 0x0204;
  private const uint MF_BYPOSITION = 0x0400;
  private const uint TPM_RIGHTALIGN = 0x0008;
  private const uint TPM_NONOTIFY = 0x0080;
  /// <summary>
  /// Private message numbers recognized by ParentWndProc and CommandsWindowProc; any sender must
  /// use the same values, or the message falls through to the original procedure.
  /// </summary>
  private const uint WM_ADWATQUICKTABLAST = 11788;
  private const uint WM_ADWATQUICKTABREFRESH = 11792;
  private const uint WM_ADWAT_SETICOMMANDSHOWTEXT = 11809;

  /// <summary>
  /// Allocates the 8-byte block whose address goes out as lParam with the setup and Quick Tabs
  /// messages: bytes 0-3 hold the domain cookie and bytes 4-7 a native handle written by a later
  /// ConnectToMainWindow call. The timer starts disabled and is enabled only by a failed Quick Tabs
  /// search.
  /// </summary>
  public MainThreadWindows()
  {
    lpSubClassID = Marshal.AllocHGlobal(8);
    timer = new MainThreadWindows.MyTimer();
    timer.Interval = 50; // wait 50 ms before sending the readiness to find the Quick Tabs Button to the tab instance
    timer.Enabled = false; // determines whether the System.Timers.Timer should raise the Elapsed event
    // Elapsed runs on a thread-pool thread, so OnTimedEvent only posts a message and the search
    // itself runs again on the window's thread.
    timer.Elapsed += new ElapsedEventHandler(this.OnTimedEvent);
  }

  /// <summary>
  /// Calls Dispose(false), whose body only does work when disposing is true, so finalization itself
  /// frees none of the unmanaged memory or bitmaps.
  /// </summary>
  ~MainThreadWindows()
  {
    Dispose(false);
  }

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/method[@name="IDisposable.Dispose"]/*' />
  public void Dispose()
  {
    Dispose(true);
    // Everything was released above, so finalization is skipped for this object.
    GC.SuppressFinalize(this);
  }

	/// <summary>
	/// Frees the cookie block, the HGlobal text each registered TBBUTTON holds in iString, and the
	/// GDI bitmaps of both image lists. The bitmap loops sit inside the CommandsInfo.Count &gt; 0
	/// branch, so they run only when at least one command is registered.
	/// </summary>
	private void Dispose(bool disposing)
  {
    // Check to see if Dispose has already been called.
    if(!this.disposed)
    {
      if(disposing)
      {
        this.disposed = true;
        if(timer != null)
          timer.Enabled = false;
        // From here lpSubClassID must not be written or sent; DisconnectContext detaches the hooks
        // and procedures that read the block before it calls Dispose.
        Marshal.FreeHGlobal(lpSubClassID);

        if (CommandsInfo.Count > 0)
				{
					for (int i = 0; i < CommandsInfo.Count; i++)
					{
						ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo.GetValueList()[i];
						// iString is either 0, meaning no text, or a string pointer from
						// Marshal.StringToHGlobalAuto, which matches the FreeHGlobal used here.
						if (commandInfo.btn.iString != 0)
							Marshal.FreeHGlobal((IntPtr)commandInfo.btn.iString);
					}

					CommandsInfo.Clear();
          IntPtr IconObj;
          for(int i = 0; i < ImageList16.Count; i++)
					{
            IconObj = (IntPtr)ImageList16[i];
            if (IconObj != IntPtr.Zero)
              Win32.DeleteObject(IconObj);
					}

          ImageList16.Clear();
          for(int i = 0; i < ImageList24.Count; i++)
          {
            IconObj = (IntPtr)ImageList24[i];
            if(IconObj != IntPtr.Zero)
            Win32.DeleteObject(IconObj);
          }
          ImageList24.Clear();
				}
			}
		}
  }

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/method[@name="MainThreadWindows.DisconnectContext"]/*' />
  public void DisconnectContext()
  {
    // The GCHandles are released, so the delegates can be collected. The hooks are removed and the
    // original window procedures restored first, so nothing calls the delegates after this.
    if(currentWndHook != 0)
      Win32.UnhookWindowsHookEx(currentWndHook);

    if(keyboardHook != 0)
      Win32.UnhookWindowsHookEx(keyboardHook);

    // Disconnect restores the DirectUIHWND procedure and clears connected; it is skipped when
    // ParentWndProc was never installed, which is the case when Quick Tabs were not requested.
    if(oldParentWndProc != IntPtr.Zero)
      Disconnect();

    if(oldTabBandWndProc != IntPtr.Zero)
      Win32.SetWindowLong(this.hwndTabBand, Win32.GWL_WNDPROC, oldTabBandWndProc);

    if(oldCommandsWndProc != IntPtr.Zero)
      Win32.SetWindowLong(this.hwndCommands, Win32.GWL_WNDPROC, oldCommandsWndProc);

    if(oldCommandsParentWndProc != IntPtr.Zero)
      Win32.SetWindowLong(this.hwndParentCommands, Win32.GWL_WNDPROC, oldCommandsParentWndProc);

    if(newParentWndProcHandle.IsAllocated)
      newParentWndProcHandle.Free();

    if(newTabBandWndProcHandle.IsAllocated)
      newTabBandWndProcHandle.Free();

    if(newMainWndProcHandle.IsAllocated)
      newMainWndProcHandle.Free();

    if(wndProcHookHandle.IsAllocated)
      wndProcHookHandle.Free();

    if(keyboardProcHandle.IsAllocated)
      keyboardProcHandle.Free();

    if(commandsWndProcHandle.IsAllocated)
      commandsWndProcHandle.Free();

    if(commandsParentWndProcHandle.IsAllocated)
      commandsParentWndProcHandle.Free();

    // The key is the frame handle as a 32-bit integer; SortedList.Remove does nothing when that
    // key is missing.
    MainThreadWindows.CurrentInstance.Remove(hwndIEFrame.ToInt32());
    // Dispose frees lpSubClassID, so it runs last, after every procedure that reads the block has
    // been detached.
    Dispose();
  }

  /// <summary>
  /// Disabling first stops the repeating timer from firing again. The posted WM_ADXTHREADQUICKTAB
  /// carries the cookie block, so ParentWndProc makes one more Quick Tabs search on the window's
  /// thread.
  /// </summary>
  private void OnTimedEvent(Object source, ElapsedEventArgs e)
  {
    timer.Enabled = false;
    Win32.PostMessage(hwndParent, Win32.WM_ADXTHREADQUICKTAB, IntPtr.Zero, lpSubClassID);
  }

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/method[@name="MainThreadWindows.ConnectToMainWindow"]/*' />
  public IntPtr ConnectToMainWindow(IntPtr hwnd, int nativeHandle, bool tabbedBrowsing, bool quickTabs, bool handleShortcuts, bool commands, int ieVersion)
  {
    // The first call does all setup; later calls only retry the Quick Tabs lookup. The result is
    // hwndParent, which stays zero when no DirectUIHWND was found inside the tab band.
    if(!connected)
    {
      connected = true;
      this.hwndIEFrame = hwnd;
      this.domainID = AppDomain.CurrentDomain.Id;
      // The hook compares these first 4 bytes of the block with domainID, so setup messages from
      // this call are only handled by this instance.
      Marshal.WriteInt32(lpSubClassID, this.domainID);

      // create the delegate
      wndProc = new Win32.CallWndRetHookProc(this.MainWndHookProc);
      // create the GCHandle object
      wndProcHookHandle = GCHandle.Alloc(wndProc);

      // The hook is limited to the frame's thread, so the SendMessage calls below are handled on
      // that thread and MainWndHookProc sees each of them after the frame's procedure returns.
      mainThreadId = Win32.GetWindowThreadProcessId(this.hwndIEFrame, IntPtr.Zero);
      currentWndHook = Win32.SetWindowsHookEx(Win32.WH_CALLWNDPROCRET, wndProc, IntPtr.Zero, mainThreadId);

      if(tabbedBrowsing)
      {
        // EnumChildWindows walks all descendants, not only direct children; returning false stops
        // at the first window whose class matches TabBandClass.
        Win32.EnumChildWindows(this.hwndIEFrame, delegate(IntPtr hWndEnum, IntPtr param)
        {
          StringBuilder lpClassName = new StringBuilder(256);
          Win32.GetClassName(hWndEnum, lpClassName, lpClassName.Capacity);
          if(Globals.CompareOBDELIXStrings(lpClassName.ToString(), "TabBandClass"))
          {
            this.hwndTabBand = hWndEnum;
            return false;
          }
          return true;
        }, (IntPtr)0);

        if(this.hwndTabBand != IntPtr.Zero)
        {
          if(quickTabs)
          {
            Win32.EnumChildWindows(this.hwndTabBand, delegate(IntPtr hWndEnum, IntPtr param)
            {
              StringBuilder lpClassName = new StringBuilder(256);
              Win32.GetClassName(hWndEnum, lpClassName, lpClassName.Capacity);
              if(Globals.CompareOBDELIXStrings(lpClassName.ToString(), "DirectUIHWND"))
              {
                this.hwndParent = hWndEnum;
                return false;
              }
              return true;
            }, (IntPtr)0);

            // Sent synchronously, so by the time this returns the hook has subclassed both the tab
            // band and its DirectUIHWND child; lParam is the block's address and the hook reads
            // the cookie from it.
            if(this.hwndTabBand != IntPtr.Zero && this.hwndParent != IntPtr.Zero)
              Win32.SendMessage(this.hwndIEFrame, Win32.WM_ADWATABCTRLFIND, 0, this.lpSubClassID.ToInt32());
          }
          else
            Win32.SendMessage(this.hwndIEFrame, Win32.WM_ADWATABBASECHANGESUBCL, 0, this.lpSubClassID.ToInt32());
        }
      }
      if(commands)
      {
        // The command toolbar is found in three steps: the CommandBarClass window, its
        // ReBarWindow32 descendant, and that rebar's child with dialog ID 0xA000. The toolbar's
        // parent is subclassed as well because toolbars report WM_COMMAND and WM_NOTIFY to their
        // parent.
        IntPtr hcmbClass = IntPtr.Zero;
        Win32.EnumChildWindows(hwndIEFrame, delegate(IntPtr hWndEnum, IntPtr param)
        {
          StringBuilder lpClassName = new StringBuilder(256);
          Win32.GetClassName(hWndEnum, lpClassName, lpClassName.Capacity);
          if(Globals.CompareOBDELIXStrings(lpClassName.ToString(), "CommandBarClass"))
          {
            hcmbClass = hWndEnum;
            return false;
          }
          return true;
        }, (IntPtr)0);

        if(hcmbClass != IntPtr.Zero)
        {
          Win32.EnumChildWindows(hcmbClass, delegate(IntPtr hWndEnum, IntPtr param)
          {
            StringBuilder lpClassName = new StringBuilder(256);
            Win32.GetClassName(hWndEnum, lpClassName, lpClassName.Capacity);
            if(Globals.CompareOBDELIXStrings(lpClassName.ToString(), "ReBarWindow32"))
            {
              hwndCommands = Win32.GetDlgItem(hWndEnum, 0xA000);
              if(hwndCommands != IntPtr.Zero)
                hwndParentCommands = Win32.GetParent(hwndCommands);
              return false;
            }
            return true;
          }, (IntPtr)0);

          // Both handles are required because the hook replaces the procedures of the toolbar and
          // its parent in one step.
          if(hwndCommands != IntPtr.Zero && hwndParentCommands != IntPtr.Zero)
            Win32.SendMessage(this.hwndIEFrame, Win32.WM_ADWATBLSETUPHOOKY, 0, this.lpSubClassID.ToInt32());
        }
      }
      if(handleShortcuts)
      {
        // The keyboard hook is installed from inside MainWndHookProc, on the frame's thread, once
        // this message reaches the frame.
        Win32.SendMessage(this.hwndIEFrame, Win32.WM_ADWAKEYSETUPHOOK, 0, this.lpSubClassID.ToInt32());
      }
    }
    else
    {
			// Later calls retry only while neither the Quick Tabs view nor its button is known.
			// The caller's native handle goes into bytes 4-7 of the block, and the search request
			// is posted, so it runs afterwards on the frame's thread inside ParentWndProc.
			if(quickTabs && hwndQuickTabs == IntPtr.Zero && accQTabs == null)
			{
				Marshal.WriteInt32((IntPtr)(lpSubClassID.ToInt32() + 4), nativeHandle);
				Win32.PostMessage(this.hwndParent, Win32.WM_ADXTHREADGETQUICKTAB, IntPtr.Zero, this.lpSubClassID);
			}
    }
    return hwndParent;
  }

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/method[@name="MainThreadWindows.Disconnect"]/*' />
  public void Disconnect()
  {
    // Restores the original DirectUIHWND procedure only once; connected guards against a second
    // restore.
    if(connected)
    {
      connected = false;
      Win32.SetWindowLong(this.hwndParent, Win32.GWL_WNDPROC, oldParentWndProc); // avoid  System.ExecutionEngineException was unhandled
    }
  }

	/// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/method[@name="MainThreadWindows.MainWndHookProc"]/*' />
	public int MainWndHookProc(int nCode, IntPtr wParam, IntPtr lParam)
  {
    // Negative codes must be passed straight on to CallNextHookEx without reading lParam.
    if(nCode < 0)
      return Win32.CallNextHookEx(currentWndHook, nCode, wParam, lParam);

    // lParam points to the CWPRETSTRUCT of the message just processed. With 4-byte fields in the
    // order lResult, lParam, wParam, message, offset 12 holds the message and offsets 8 and 4 hold
    // its wParam and lParam.
    uint msg = (uint)Marshal.ReadInt32((IntPtr)(lParam.ToInt32() + 12));

    if(msg == WM_PARENTNOTIFY)
    {
      // For WM_PARENTNOTIFY the wParam carries the child event; a left or right click in any child
      // window ends menu hot tracking.
      int message = Marshal.ReadInt32((IntPtr)(lParam.ToInt32() + 8));

      if(message == Win32.WM_LBUTTONDOWN || message == WM_RBUTTONDOWN)
        enableTracking = false;
    }
    else
        if(msg == Win32.WM_ADWATABCTRLFIND)
        {
          // The message's lParam is the address of the cookie block; its first 4 bytes must equal
          // this domain's ID, so every domain's hook sees the message but only the sender's own
          // instance installs procedures.
          int lpCookiePtr = Marshal.ReadInt32((IntPtr)(lParam.ToInt32() + 4));
          int cookie = Marshal.ReadInt32((IntPtr)lpCookiePtr);
          if(this.domainID == cookie)
          {
            newTabBandWndProc = new Win32.WndProc(this.TabBandWndProc);
            newTabBandWndProcHandle = GCHandle.Alloc(this.newTabBandWndProc);
            // The delegate is rooted before its pointer is handed over. SetWindowLong returns the
            // previous procedure, which TabBandWndProc and ParentWndProc chain to and
            // DisconnectContext restores.
            this.oldTabBandWndProc = Win32.SetWindowLong(this.hwndTabBand, Win32.GWL_WNDPROC, Marshal.GetFunctionPointerForDelegate(this.newTabBandWndProc));
            newParentWndProc = new Win32.WndProc(this.ParentWndProc);
            newParentWndProcHandle = GCHandle.Alloc(this.newParentWndProc);
            this.oldParentWndProc = Win32.SetWindowLong(this.hwndParent, Win32.GWL_WNDPROC, Marshal.GetFunctionPointerForDelegate(this.newParentWndProc));
            // Returning 1 ends handling here without calling CallNextHookEx for this message.
            return 1;
          }
        }
        else
          if(msg == Win32.WM_ADWATABBASECHANGESUBCL)
          {
            int lpCookiePtr = Marshal.ReadInt32((IntPtr)(lParam.ToInt32() + 4));
            int cookie = Marshal.ReadInt32((IntPtr)lpCookiePtr);
            if(this.domainID == cookie)
            {
              newTabBandWndProc = new Win32.WndProc(this.TabBandWndProc);
              newTabBandWndProcHandle = GCHandle.Alloc(this.newTabBandWndProc);
              this.oldTabBandWndProc = Win32.SetWindowLong(this.hwndTabBand, Win32.GWL_WNDPROC, Marshal.GetFunctionPointerForDelegate(this.newTabBandWndProc));
              return 1;
            }
          }
          else
            if(msg == Win32.WM_ADWATBLSETUPHOOKY)
            {
              int lpCookiePtr = Marshal.ReadInt32((IntPtr)(lParam.ToInt32() + 4));
              int cookie = Marshal.ReadInt32((IntPtr)lpCookiePtr);
              if(this.domainID == cookie)
              {
                this.commandsWndProc = new Win32.WndProc(this.CommandsWindowProc);
                this.commandsWndProcHandle = GCHandle.Alloc(this.commandsWndProc);
                // The toolbar and its parent are switched together: CommandsWindowProc handles
                // toolbar messages and CommandsWindowProcParent the WM_COMMAND and WM_NOTIFY
                // traffic the toolbar sends upward.
                this.oldCommandsWndProc = Win32.SetWindowLong(this.hwndCommands, Win32.GWL_WNDPROC, Marshal.GetFunctionPointerForDelegate(this.commandsWndProc));

                this.commandsParentWndProc = new Win32.WndProc(this.CommandsWindowProcParent);
                this.commandsParentWndProcHandle = GCHandle.Alloc(this.commandsParentWndProc);
                this.oldCommandsParentWndProc = Win32.SetWindowLong(this.hwndParentCommands, Win32.GWL_WNDPROC, Marshal.GetFunctionPointerForDelegate(this.commandsParentWndProc));
                return 1;
              }
            }
            else
              if(msg == Win32.WM_ADWATMOUSESETUPHOOKY)
              {
                int lpCookiePtr = Marshal.ReadInt32((IntPtr)(lParam.ToInt32() + 4));
                int cookie = Marshal.ReadInt32((IntPtr)lpCookiePtr);
                if(this.domainID == cookie)
                {
                  // When no mouse helper exists, the cookie still matches and the message is
                  // consumed without effect.
                  if (mouseHook != null)
                    mouseHook.ConnectToMouse(this.hwndIEFrame, this.hwndCommands);
                  return 1;
                }
              }
              else
                if(msg == Win32.WM_ADWAKEYSETUPHOOK)
                {
                  int lpCookiePtr = Marshal.ReadInt32((IntPtr)(lParam.ToInt32() + 4));
                  int cookie = Marshal.ReadInt32((IntPtr)lpCookiePtr);
                  if(this.domainID == cookie)
                  {
                    keyboardProc = new Win32.KeyboardHookProc(this.GetKeyboardProc);
                    keyboardProcHandle = GCHandle.Alloc(this.keyboardProc);
                    // The keyboard hook is limited to the frame thread and is installed from that
                    // same thread.
                    keyboardHook = Win32.SetWindowsHookEx(Win32.WH_KEYBOARD, this.keyboardProc, IntPtr.Zero, this.mainThreadId);
                    return 1;
                  }
                }

    return Win32.CallNextHookEx(currentWndHook, nCode, wParam, lParam);
  }

	private int GetKeyboardProc(int nCode, IntPtr wParam, IntPtr lParam)
	{
		// this.keyboardHook is not in the right place according to http://msdn.microsoft.com/en-US/library/ms644984.aspx
		// but Win32.CallNextHookEx(this.keyboardHook, nCode, wParam, lParam) is important and works well
		if(nCode < 0)
			return Win32.CallNextHookEx(this.keyboardHook, nCode, wParam, lParam);

		// Finds the first module for this frame whose tab is active and hands it the key. If it
		// processes the key, returning 1 keeps the key from the window; if not, the loop breaks
		// and the hook chain continues.
		lock (ADXIEModule.CurrentInstance) 
		{
			int i;
			ADXIEModule mainFormRef;
      for(i = 0; i < ADXIEModule.CurrentInstance.Count; i++)
			{
				mainFormRef = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
				lock (mainFormRef)
        {
          if(mainFormRef.MainWindowHandle.Equals(this.hwndIEFrame) && mainFormRef.IsTabActive())
          {
            if((mainFormRef.ProcessKeys(nCode, wParam, lParam)))
              return 1;
            else
              break;
          }
        }
			}
		}
		return Win32.CallNextHookEx(this.keyboardHook, nCode, wParam, lParam);
	}
#region Commands
  /// <summary>
  /// Returns 1 when the toolbar's image list holds 24-pixel-high icons and 0 otherwise, including
  /// when there is no list or the size query fails: cy 24 gives 1, cy 16 gives 0.
  /// </summary>
  private uint GetImageSize(IntPtr handle)
  {
    uint imageList = 0;
    int imList = Win32.SendMessage(handle, Win32.TB_GETIMAGELIST, 0, 0);
    if (imList != 0)
    {
      int cx = -1;
      int cy = -1;
      if (Win32.ImageList_GetIconSize((IntPtr)imList, ref cx, ref cy))
      {
        if (cy == 24)
          imageList = 1;
      }
    }
    return imageList;
  }

  /// <summary>
  /// Replacement procedure for the command toolbar. It merges the default face and registered
  /// images into new image lists, prepends registered buttons in TB_ADDBUTTONS, applies state,
  /// style, text, tooltip and icon changes sent with a cookie block, shows menu item descriptions,
  /// and moves the hot item for keyboard navigation; every other message reaches the original
  /// procedure.
  /// </summary>
  private int CommandsWindowProc(IntPtr hwnd, uint msg, int wParam, int lParam)
  {
    if (msg == (uint)Win32.TB_SETIMAGELIST)
    {
      // wParam is the image list index and lParam the list handle; index 0 is passed on without
      // changes.
      if (0 < wParam)
      {
        lock(CurrentInstance)
        {
          int cx = -1;
          int cy = -1;
          // The first non-zero index becomes the working list, and only lists sent for that index
          // receive the default face and custom images.
          if (workingImageList == -1)
            workingImageList = wParam;
          if (workingImageList == wParam)
          {
            if (Win32.ImageList_GetIconSize((IntPtr)lParam, ref cx, ref cy))
            {
              // On the first working list the default face is added and its index becomes
              // defaultImage; the custom images follow it and each command's iBitmap is recomputed
              // from the new position.
              if (defaultImage == -1)
              {
                int imageIndex = -1;
                // A height of 16 chooses the small face and ImageList16; any other height uses the
                // large face and ImageList24.
                if (cy == 16)
                {
                  Bitmap bmp = null;
                  IntPtr ptrBitmap = IntPtr.Zero;
                  try
                  {
                    bmp = ieresx.smallface.ToBitmap();
                    // GetHbitmap creates a GDI bitmap that is deleted in finally once
                    // ImageList_Add has been called, together with the temporary Bitmap.
                    ptrBitmap = bmp.GetHbitmap();
                    imageIndex = Win32.ImageList_Add((IntPtr)lParam, ptrBitmap, IntPtr.Zero);
                    this.defaultImage = Win32.MakeLong(imageIndex, wParam);
                  }
                  finally
                  {
                    if (bmp != null)
                      bmp.Dispose();
                    if (ptrBitmap != IntPtr.Zero)
                      Win32.DeleteObject(ptrBitmap);
                  }

                  for (int i = 0; i < ImageList16.Count; i++)
                    Win32.ImageList_Add((IntPtr)lParam, (IntPtr)ImageList16[i], IntPtr.Zero);

                  if (CommandsInfo.Count > 0)
                  {
                    for (int i = 0; i < CommandsInfo.Count; i++)
                    {
                      int key = (int)CommandsInfo.GetKeyList()[i];
                      ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[key];
                      commandInfo.defaultImageIndex = defaultImage;
                      if (commandInfo.normalImage >= 0 && commandInfo.normalImage < ImageList16.Count)
                        commandInfo.btn.iBitmap = defaultImage + commandInfo.normalImage + 1;
                      else
                        commandInfo.btn.iBitmap = defaultImage;
                      CommandsInfo[key] = commandInfo;
                    }
                  }
                }
                else
                {
                  Bitmap bmp = null;
                  IntPtr ptrBitmap = IntPtr.Zero;
                  try
                  {
                    bmp = ieresx.largeface.ToBitmap();
                    ptrBitmap = bmp.GetHbitmap();
                    imageIndex = Win32.ImageList_Add((IntPtr)lParam, ptrBitmap, IntPtr.Zero);
                    this.defaultImage = Win32.MakeLong(imageIndex, wParam);
                  }
                  finally
                  {
                    if (bmp != null)
                      bmp.Dispose();
                    if (ptrBitmap != IntPtr.Zero)
                      Win32.DeleteObject(ptrBitmap);
                  }

                  for (int i = 0; i < ImageList24.Count; i++)
                    Win32.ImageList_Add((IntPtr)lParam, (IntPtr)ImageList24[i], IntPtr.Zero);

                  if (CommandsInfo.Count > 0)
                  {
                    for (int i = 0; i < CommandsInfo.Count; i++)
                    {
                      int key = (int)CommandsInfo.GetKeyList()[i];
                      ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[key];
                      commandInfo.defaultImageIndex = defaultImage;
                      // Same mapping as for small images, using largeImage and ImageList24.
                      if (commandInfo.largeImage >= 0 && commandInfo.largeImage < ImageList24.Count)
                        commandInfo.btn.iBitmap = defaultImage + commandInfo.largeImage + 1;
                      else
                        commandInfo.btn.iBitmap = defaultImage;
                      CommandsInfo[key] = commandInfo;
                    }
                  }
                }
              }
              else
              {
                // A later list for the same index holds fewer images than the default index + 1,
                // so it cannot contain the face: with default index 40 and a 30-image list, 30 <
                // 41. Then the face and the custom images are appended again in the same order.
                int count = Win32.ImageList_GetImageCount((IntPtr)lParam);
                if (count < (this.defaultImage & 0xffff) + 1)
                {
                  if (cy == 16)
                  {
                    Bitmap bmp = null;
                    IntPtr ptrBitmap = IntPtr.Zero;
                    try
                    {
                      bmp = ieresx.smallface.ToBitmap();
                      ptrBitmap = bmp.GetHbitmap();
                      Win32.ImageList_Add((IntPtr)lParam, ptrBitmap, IntPtr.Zero);
                    }
                    finally
                    {
                      if (bmp != null)
                        bmp.Dispose();
                      if (ptrBitmap != IntPtr.Zero)
                        Win32.DeleteObject(ptrBitmap);
                    }
                    for (int i = 0; i < ImageList16.Count; i++)
                      Win32.ImageList_Add((IntPtr)lParam, (IntPtr)ImageList16[i], IntPtr.Zero);
                  }
                  else
                  {
                    Bitmap bmp = null;
                    IntPtr ptrBitmap = IntPtr.Zero;
                    try
                    {
                      bmp = ieresx.largeface.ToBitmap();
                      ptrBitmap = bmp.GetHbitmap();
                      Win32.ImageList_Add((IntPtr)lParam, ptrBitmap, IntPtr.Zero);
                    }
                    finally
                    {
                      if (bmp != null)
                        bmp.Dispose();
                      if (ptrBitmap != IntPtr.Zero)
                        Win32.DeleteObject(ptrBitmap);
                    }
                    for (int i = 0; i < ImageList24.Count; i++)
                      Win32.ImageList_Add((IntPtr)lParam, (IntPtr)ImageList24[i], IntPtr.Zero);
                  }
                }
              }
            }
          }
        }
      }
    }
    else
      if (msg == (uint)Win32.TB_ADDBUTTONS)
      {
        lock(CurrentInstance)
        {
          Win32.TBBUTTON btn = new Win32.TBBUTTON();
          ADXIECommandInfo commandInfo = new ADXIECommandInfo();

          // When commands are registered, the toolbar gets a new array with every registered
          // button first and the caller's buttons after, and wParam and lParam are replaced before
          // the original procedure runs. Example: 3 commands and wParam 5 give 8 buttons, the
          // registered ones at positions 0 to 2.
          int standardCount = CommandsInfo.GetValueList().Count;
          if (standardCount > 0)
          {
            GetImageSize(hwnd);
            object[] buttons = (object[])MarshalEx.PtrToStructureArray((IntPtr)lParam, typeof(Win32.TBBUTTON), wParam);
            object[] newButtons = new object[wParam + standardCount];

            for (int i = 0; i < standardCount; i++)
            {
              commandInfo = (ADXIECommandInfo)CommandsInfo.GetValueList()[i];
              btn = commandInfo.btn;
              if (btn.iString > 0)
              {
                string command = Marshal.PtrToStringAuto((IntPtr)btn.iString);
                // Each inserted button gets a fresh HGlobal copy of its text, so the toolbar's
                // string and the cached iString are separate buffers.
                btn.iString = Marshal.StringToHGlobalAuto(command).ToInt32();
              }
              newButtons[i] = btn;
            }
            for (int i = 0; i < wParam; i++)
            {
              newButtons[i + standardCount] = buttons[i];
            }
            wParam = wParam + standardCount;
            // The combined array is sized as wParam TBBUTTON structures in task memory and passed
            // to the original procedure through the replaced lParam.
            lParam = (int)Marshal.AllocCoTaskMem(wParam * Marshal.SizeOf(typeof(Win32.TBBUTTON)));
            MarshalEx.StructureArrayToPtr((IntPtr)lParam, newButtons);
          }
        }
      }
      else
        if(msg == Win32.WM_ADWAT_SETIOBJECTENABLED)
        {
          lock(CurrentInstance)
          {
            // lParam is an HGlobal block with the cookie at offset 0 and the command ID at offset
            // 4. Once the cookie matches, finally frees it whether or not the command is
            // registered; with another cookie the message goes on unchanged.
            int cookie = Marshal.ReadInt32((IntPtr)lParam);
            if(this.domainID == cookie)
            {
              try
              {
                int command = Marshal.ReadInt32((IntPtr)(lParam + 4));
                if(CommandsInfo.Contains(command))
                {
                  ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[command];
                  bool setEnabled = wParam == 1 ? true : false;
                  // TB_GETSTATE returns -1 for an unknown command. Only the enabled bit changes,
                  // and the cached fsState is updated only when TB_SETSTATE reports success, so
                  // the cache follows the toolbar.
                  int state = Win32.SendMessage(hwnd, Win32.TB_GETSTATE, command, 0);
                  if(state != -1)
                  {
                    if(setEnabled)
                      state |= (int)Win32.TBSTATE.TBSTATE_ENABLED;
                    else
                      state &= ~(int)Win32.TBSTATE.TBSTATE_ENABLED;

                    if (Win32.SendMessage(hwnd, Win32.TB_SETSTATE, command, Win32.MakeLong(state, 0)) == 1)
                    {
                      commandInfo.btn.fsState = (byte)state;
                      CommandsInfo[command] = commandInfo;
                    }
                  }
                  return 1;
                }
              }
              finally
              {
                Marshal.FreeHGlobal((IntPtr)lParam);
              }
            }
          }
        }
        else
          if (msg == Win32.WM_ADWAT_SETICOMMANDCHECKED)
            {
              lock(CurrentInstance)
              {
                int cookie = Marshal.ReadInt32((IntPtr)lParam);
                if(this.domainID == cookie)
                {
                  try
                  {
                    int command = Marshal.ReadInt32((IntPtr)(lParam + 4));
                    if(CommandsInfo.Contains(command))
                    {
                      ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[command];
                      bool setChecked = wParam == 1 ? true : false;
                      // Same flow as enabling, but wParam 1 sets and any other value clears the
                      // pressed bit.
                      int state = Win32.SendMessage(hwnd, Win32.TB_GETSTATE, command, 0);
                      if(state != -1)
                      {
                        if(setChecked)
                          state |= (int)Win32.TBSTATE.TBSTATE_PRESSED;
                        else
                          state &= ~(int)Win32.TBSTATE.TBSTATE_PRESSED;

                        if (Win32.SendMessage(hwnd, Win32.TB_SETSTATE, command, Win32.MakeLong(state, 0)) == 1)
                        {
                          commandInfo.btn.fsState = (byte)state;
                          CommandsInfo[command] = commandInfo;
                        }
                      }
                      return 1;
                    }
                  }
                  finally
                  {
                    Marshal.FreeHGlobal((IntPtr)lParam);
                  }
                }
              }
            }
            else
              if (msg == Win32.WM_ADWAT_SETIOBJECTHIDDEN)
              {
                lock(CurrentInstance)
                {
                  int cookie = Marshal.ReadInt32((IntPtr)lParam);
                  if(this.domainID == cookie)
                  {
                    try
                    {
                      int command = Marshal.ReadInt32((IntPtr)(lParam + 4));
                      if(CommandsInfo.Contains(command))
                      {
                        ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[command];
                        // wParam 1 means visible, so the bit logic is inverted: 1 clears
                        // TBSTATE_HIDDEN and any other value sets it.
                        bool setVisible = wParam == 1 ? true : false;
                        int state = Win32.SendMessage(hwnd, Win32.TB_GETSTATE, command, 0);
                        if(state != -1)
                        {
                          if(setVisible)
                            state &= ~(int)Win32.TBSTATE.TBSTATE_HIDDEN;
                          else
                            state |= (int)Win32.TBSTATE.TBSTATE_HIDDEN;

                          if (Win32.SendMessage(hwnd, Win32.TB_SETSTATE, command, Win32.MakeLong(state, 0)) == 1)
                          {
                            commandInfo.btn.fsState = (byte)state;
                            CommandsInfo[command] = commandInfo;
                          }
                        }
                        return 1;
                      }
                    }
                    finally
                    {
                      Marshal.FreeHGlobal((IntPtr)lParam);
                    }
                  }
                }
              }
              else
                if (msg == Win32.WM_ADWAT_SETICOMMANDTOOLTIP)
                {
                  lock(CurrentInstance)
                  {
                    int cookie = Marshal.ReadInt32((IntPtr)lParam);
                    if(this.domainID == cookie)
                    {
                      try
                      {
                        int command = Marshal.ReadInt32((IntPtr)(lParam + 4));
                        if(CommandsInfo.Contains(command))
                        {
                          ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[command];
 
                          // wParam is an optional HGlobal string that this handler owns and frees
                          // in finally; 0 clears the tooltip, after which TTN_GETDISPINFO leaves
                          // the tip to the toolbar.
                          commandInfo.tooltip = wParam == 0? string.Empty:Marshal.PtrToStringAuto((IntPtr)wParam);
                          CommandsInfo[command] = commandInfo;
                          return 1;
                        }
                      }
                      finally
                      {
                        Marshal.FreeHGlobal((IntPtr)lParam);
                        if (wParam != 0)
                          Marshal.FreeHGlobal((IntPtr)wParam);
                      }
                    }
                  }
                }
                else
                  if (msg == WM_ADWAT_SETICOMMANDSHOWTEXT)
                  {
                    lock(CurrentInstance)
                    {
                      int cookie = Marshal.ReadInt32((IntPtr)lParam);
                      if(this.domainID == cookie)
                      {
                        try
                        {
                          int command = Marshal.ReadInt32((IntPtr)(lParam + 4));
                          if(CommandsInfo.Contains(command))
                          {
                            ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[command];
                            bool showText = wParam == 1 ? true : false;

                            Win32.TBBUTTONINFO buttonInfo = new Win32.TBBUTTONINFO();
                            buttonInfo.cbSize = Marshal.SizeOf(typeof(Win32.TBBUTTONINFO));
                            // Only the style is fetched and set, so the mask limits
                            // TB_GETBUTTONINFO and TB_SETBUTTONINFO to fsStyle.
                            buttonInfo.dwMask = (uint)Win32.TBIF.TBIF_STYLE;

                            if (Win32.SendMessage(hwnd, Win32.TB_GETBUTTONINFO, (uint)command, ref buttonInfo) != -1)
                            {
                              byte tbStyle = buttonInfo.fsStyle;
                              if (showText)
                                tbStyle |= (byte)Win32.TBSTYLE.BTNS_SHOWTEXT;
                              else
                                tbStyle = (byte)(tbStyle & ~(int)Win32.TBSTYLE.BTNS_SHOWTEXT);
                              buttonInfo.fsStyle = tbStyle;
                              if (Win32.SendMessage(hwnd, Win32.TB_SETBUTTONINFO, (uint)command, ref buttonInfo) != 0)
                              {
                                int buttonState = Win32.SendMessage(hwnd, Win32.TB_GETSTATE, command, 0);
                                if (buttonState != -1)
                                {
                                  // Already hidden buttons are left alone. For a visible one the
                                  // state is set hidden and, if that succeeds, XOR clears the bit
                                  // again, so the final state equals the starting one after
                                  // passing through the hidden state.
                                  if ((buttonState & (int)Win32.TBSTATE.TBSTATE_HIDDEN) != (int)Win32.TBSTATE.TBSTATE_HIDDEN)
                                  {
                                    buttonState |= (int)Win32.TBSTATE.TBSTATE_HIDDEN;
                                    if (Win32.SendMessage(hwnd, Win32.TB_SETSTATE, command, Win32.MakeLong(buttonState, 0)) == 1)
                                    {
                                      buttonState ^= (int)Win32.TBSTATE.TBSTATE_HIDDEN;
                                      Win32.SendMessage(hwnd, Win32.TB_SETSTATE, command, Win32.MakeLong(buttonState, 0));
                                    }
                                  }
                                }
                                commandInfo.btn.fsStyle = tbStyle;
                                CommandsInfo[command] = commandInfo;
                              }
                            }
                            return 1;
                          }
                        }
                        finally
                        {
                          Marshal.FreeHGlobal((IntPtr)lParam);
                        }
                      }
                    }
                  }
                  else
                  if (msg == Win32.WM_ADWAT_SETICOMMANDSTYLE)
                  {
                    lock(CurrentInstance)
                    {
                      int cookie = Marshal.ReadInt32((IntPtr)lParam);
                      if(this.domainID == cookie)
                      {
                        try
                        {
                          int command = Marshal.ReadInt32((IntPtr)(lParam + 4));
                          if(CommandsInfo.Contains(command))
                          {
                            ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[command];
                            ADXIECommandStyle style = (ADXIECommandStyle)wParam;

                            Win32.TBBUTTONINFO buttonInfo = new Win32.TBBUTTONINFO();
                            buttonInfo.cbSize = Marshal.SizeOf(typeof(Win32.TBBUTTONINFO));
                            buttonInfo.dwMask = (uint)Win32.TBIF.TBIF_STYLE;

                            if (Win32.SendMessage(hwnd, Win32.TB_GETBUTTONINFO, (uint)command, ref buttonInfo) != -1)
                            {
                              byte tbStyle = buttonInfo.fsStyle;

                              // At most one of the check, whole-dropdown and dropdown bits is
                              // cleared, tested in that order, and then the bit for the requested
                              // style is set; any other style ends with none of them. Example: a
                              // dropdown button switched to csToggleButton loses BTNS_DROPDOWN and
                              // gains BTNS_CHECK.
                              if ((tbStyle & (int)Win32.TBSTYLE.BTNS_CHECK) == (int)Win32.TBSTYLE.BTNS_CHECK)
                                tbStyle ^= (int)Win32.TBSTYLE.BTNS_CHECK;
                              else if ((tbStyle & (int)Win32.TBSTYLE.BTNS_WHOLEDROPDOWN) == (int)Win32.TBSTYLE.BTNS_WHOLEDROPDOWN)
                                tbStyle ^= (int)Win32.TBSTYLE.BTNS_WHOLEDROPDOWN;
                              else if ((tbStyle & (int)Win32.TBSTYLE.BTNS_DROPDOWN) == (int)Win32.TBSTYLE.BTNS_DROPDOWN)
                                tbStyle ^= (int)Win32.TBSTYLE.BTNS_DROPDOWN;

                              if (style == ADXIECommandStyle.csToggleButton)
                                tbStyle |= (byte)Win32.TBSTYLE.BTNS_CHECK;
                              else if (style == ADXIECommandStyle.csWholeDropDown)
                                tbStyle |= (byte)Win32.TBSTYLE.BTNS_WHOLEDROPDOWN;
                              else if (style == ADXIECommandStyle.csDropDown)
                                tbStyle |= (byte)Win32.TBSTYLE.BTNS_DROPDOWN;
                              buttonInfo.fsStyle = tbStyle;
                              if (Win32.SendMessage(hwnd, Win32.TB_SETBUTTONINFO, (uint)command, ref buttonInfo) != 0)
                              {
                                int buttonState = Win32.SendMessage(hwnd, Win32.TB_GETSTATE, command, 0);
                                if (buttonState != -1)
                                {
                                  // Same hide-and-restore round trip as for the show-text change,
                                  // leaving the button's state as it was.
                                  if ((buttonState & (uint)Win32.TBSTATE.TBSTATE_HIDDEN) != (uint)Win32.TBSTATE.TBSTATE_HIDDEN)
                                  {
                                    buttonState |= (int)Win32.TBSTATE.TBSTATE_HIDDEN;
                                    if (Win32.SendMessage(hwnd, Win32.TB_SETSTATE, command, Win32.MakeLong(buttonState, 0)) == 1)
                                    {
                                      buttonState ^= (int)Win32.TBSTATE.TBSTATE_HIDDEN;
                                      Win32.SendMessage(hwnd, Win32.TB_SETSTATE, command, Win32.MakeLong(buttonState, 0));
                                    }
                                  }
                                }
                                commandInfo.btn.fsStyle = tbStyle;
                                CommandsInfo[command] = commandInfo;
                              }
                            }
                            return 1;
                          }
                        }
                        finally
                        {
                          Marshal.FreeHGlobal((IntPtr)lParam);
                        }
                      }
                    }
                  }
                  else
                    if (msg == Win32.WM_ADWAT_SETICOMMANDTEXT)
                    {
                      lock(CurrentInstance)
                      {
                        int cookie = Marshal.ReadInt32((IntPtr)lParam);
                        if(this.domainID == cookie)
                        {
                          try
                          {
                            int command = Marshal.ReadInt32((IntPtr)(lParam + 4));
                            if(CommandsInfo.Contains(command))
                            {
                              ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[command];

                              // The text goes to the toolbar first; only when that succeeds is the
                              // cached iString replaced by a fresh copy after the old one is
                              // freed, so later TB_ADDBUTTONS and customization show the new text.
                              // wParam is freed in finally.
                              string text = wParam == 0 ? string.Empty : Marshal.PtrToStringAuto((IntPtr)wParam);

                              Win32.TBBUTTONINFO buttonInfo = new Win32.TBBUTTONINFO();
                              buttonInfo.cbSize = Marshal.SizeOf(typeof(Win32.TBBUTTONINFO));
                              buttonInfo.dwMask = (uint)Win32.TBIF.TBIF_TEXT;
                              buttonInfo.cchText = text.Length;
                              buttonInfo.pszText = Marshal.StringToHGlobalAuto(text);
                              if (Win32.SendMessage(hwnd, Win32.TB_SETBUTTONINFO, (uint)command, ref buttonInfo) != 0)
                              {
                                if (commandInfo.btn.iString != 0)
                                  Marshal.FreeHGlobal((IntPtr)commandInfo.btn.iString);
                                commandInfo.btn.iString = Marshal.StringToHGlobalAuto(text).ToInt32();
                                CommandsInfo[command] = commandInfo;
                              }
                              return 1;
                            }
                          }
                          finally
                          {
                            Marshal.FreeHGlobal((IntPtr)lParam);
                            if (wParam != 0)
                              Marshal.FreeHGlobal((IntPtr)wParam);
                          }
                        }
                      }
                    }
                    else
                      if (msg == Win32.WM_ADWAT_SETICOMMANDICON)
                      {
                        lock(CurrentInstance)
                        {
                          int cookie = Marshal.ReadInt32((IntPtr)lParam);
                          if(this.domainID == cookie)
                          {
                            try
                            {
                              int command = Marshal.ReadInt32((IntPtr)(lParam + 4));
                              if (CommandsInfo.Contains(command))
                              {
                                ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[command];
                                Win32.TBBUTTONINFO buttonInfo = new Win32.TBBUTTONINFO();
                                buttonInfo.cbSize = Marshal.SizeOf(typeof(Win32.TBBUTTONINFO));
                                buttonInfo.dwMask = (uint)Win32.TBIF.TBIF_IMAGE;
                                // wParam is an offset into the custom images: 0 gives
                                // defaultImageIndex + 1, the first custom image, and any negative
                                // value gives the default face. Example: defaultImageIndex 40 and
                                // wParam 2 set iImage 43.
                                commandInfo.normalImage = wParam;
                                if (commandInfo.normalImage > -1)
                                  commandInfo.btn.iBitmap = commandInfo.defaultImageIndex + commandInfo.normalImage + 1;
                                else
                                  commandInfo.btn.iBitmap = commandInfo.defaultImageIndex;
                                buttonInfo.iImage = commandInfo.btn.iBitmap;

                                if (Win32.SendMessage(hwnd, Win32.TB_SETBUTTONINFO, (uint)command, ref buttonInfo) != 0)
                                  CommandsInfo[command] = commandInfo;
                                return 1;
                              }
                            }
                            finally
                            {
                              Marshal.FreeHGlobal((IntPtr)lParam);
                            }
                          }
                        }
                      }
                      else
                        if (msg == Win32.WM_ADWAT_SETICOMMANDICON_LARGEIMAGE)
                        {
                          lock(CurrentInstance)
                          {
                            int cookie = Marshal.ReadInt32((IntPtr)lParam);
                            if(this.domainID == cookie)
                            {
                              try
                              {
                                int command = Marshal.ReadInt32((IntPtr)(lParam + 4));
                                if (CommandsInfo.Contains(command))
                                {
                                  ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[command];
                                  Win32.TBBUTTONINFO buttonInfo = new Win32.TBBUTTONINFO();
                                  buttonInfo.cbSize = Marshal.SizeOf(typeof(Win32.TBBUTTONINFO));
                                  buttonInfo.dwMask = (uint)Win32.TBIF.TBIF_IMAGE;
                                  // Same mapping for the large image offset; the cache is updated
                                  // only when TB_SETBUTTONINFO succeeds.
                                  commandInfo.largeImage = wParam;
                                  if (commandInfo.largeImage > -1)
                                    commandInfo.btn.iBitmap = commandInfo.defaultImageIndex + commandInfo.largeImage + 1;
                                  else
                                    commandInfo.btn.iBitmap = commandInfo.defaultImageIndex;
                                  buttonInfo.iImage = commandInfo.btn.iBitmap;
                                  if (Win32.SendMessage(hwnd, Win32.TB_SETBUTTONINFO, (uint)command, ref buttonInfo) != 0)
                                    CommandsInfo[command] = commandInfo;
                                  return 1;
                                }
                              }
                              finally
                              {
                                Marshal.FreeHGlobal((IntPtr)lParam);
                              }
                            }
                          }
                        }
                        else
                          if (msg == Win32.WM_MENUSELECT)
                          {
                            // Only handled while a dropdown menu for a registered command is
                            // tracked, since the window that sent TBN_DROPDOWN owns the menu. The
                            // high word of wParam holds the flags, where 0xFFFF means the menu
                            // closed, and the low word the item.
                            if (menuActive && hwndStatusBar != IntPtr.Zero)
                            {
                              uint uFlags = (uint)wParam >> 16;
                              if (uFlags != 0xFFFF && (uFlags & Win32.MF_HILITE) == Win32.MF_HILITE)
                              {
                                // For an item that opens a submenu the low word is a position, so
                                // GetMenuItemInfo is called by position; for a plain item it is
                                // the command ID.
                                if ((uFlags & Win32.MF_POPUP) == Win32.MF_POPUP)
                                {
                                  Win32.MENUITEMINFO mmenuItem = new Win32.MENUITEMINFO();
                                  mmenuItem.cbSize = (uint)Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
                                  mmenuItem.fMask = Win32.MIIM_DATA | Win32.MIIM_ID;
                                  int idx = wParam & 0xFFFF;
                                  if (Win32.GetMenuItemInfo((IntPtr)lParam, (uint)idx, true, ref mmenuItem))
                                  {
                                    if (mmenuItem.dwItemData != IntPtr.Zero)
                                    {
                                      // The item data points to a block whose 4-byte field at
                                      // offset 4 holds a pointer to the description string; a null
                                      // item data or null pointer leaves the status bar as it is.
                                      IntPtr ptrDescription = (IntPtr)Marshal.ReadInt32((IntPtr)((int)mmenuItem.dwItemData + 4));
                                      if (ptrDescription != IntPtr.Zero)
                                      {
                                        string description = Marshal.PtrToStringAuto(ptrDescription);
                                        SetStatusText(description);
                                      }
                                    }
                                  }
                                }
                                else
                                {
                                  int idx = wParam & 0xFFFF;
                                  Win32.MENUITEMINFO mmenuItem = new Win32.MENUITEMINFO();
                                  mmenuItem.cbSize = (uint)Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
                                  mmenuItem.fMask = Win32.MIIM_DATA;
                                  if (Win32.GetMenuItemInfo((IntPtr)lParam, (uint)idx, false, ref mmenuItem))
                                  {
                                    if (mmenuItem.dwItemData != IntPtr.Zero)
                                    {
                                      IntPtr ptrDescription = (IntPtr)Marshal.ReadInt32((IntPtr)((int)mmenuItem.dwItemData + 4));
                                      if (ptrDescription != IntPtr.Zero)
                                      {
                                        string description = Marshal.PtrToStringAuto(ptrDescription);
                                        SetStatusText(description);
                                      }
                                    }
                                  }
                                }
                              }
                            }
                          }
                          else
                                if(msg == Win32.WM_ADWAT_CBNBUTTONREPLACEKEYDOWN)
                                {
                                  // Only honoured while tracking. The hot item is reset to -1
                                  // before wParam is made hot, so the change notification fires; a
                                  // positive lParam is replayed to the toolbar as a key press with
                                  // that virtual-key code.
                                  if(enableTracking)
                                  {
                                    Win32.SetFocus(hwnd);
                                    keyDirection = lParam;
                                    Win32.SendMessage(hwnd, Win32.TB_SETHOTITEM, -1, 0);
                                    Win32.SendMessage(hwnd, Win32.TB_SETHOTITEM, wParam, 0);

                                    if(keyDirection > 0)
                                    {
                                      Win32.PostMessage(hwnd, Win32.WM_KEYDOWN, lParam, 0);
                                      Win32.PostMessage(hwnd, Win32.WM_KEYUP, lParam, 0);
                                    }
                                    return 1;
                                  }
                                }
                                else
                                  if (msg == Win32.WM_ADWAT_CBNBUTTONSHIFTMENU)
                                  {
                                    lock(CurrentInstance)
                                    {
                                      // wParam is a command ID; for a registered command its
                                      // button becomes hot and a posted VK_DOWN press asks the
                                      // toolbar to drop its menu.
                                      if(CommandsInfo.Contains(wParam))
                                      {
                                        int index = Win32.SendMessage(hwnd, Win32.TB_COMMANDTOINDEX, wParam, 0);
                                        Win32.SetFocus(hwnd);
                                        Win32.SendMessage(hwnd, Win32.TB_SETHOTITEM, -1, 0);
                                        Win32.SendMessage(hwnd, Win32.TB_SETHOTITEM, index, 0);
                                        Win32.PostMessage(hwnd, Win32.WM_KEYDOWN, (int)Win32.VIRTUALKEYS.VK_DOWN, 0);
                                        Win32.PostMessage(hwnd, Win32.WM_KEYUP, (int)Win32.VIRTUALKEYS.VK_DOWN, 0);
                                        return 1;
                                      }
                                    }
                                  }
					
    return Win32.CallWindowProc(oldCommandsWndProc, hwnd, (int)msg, wParam, lParam);
  }

  private int CommandsWindowProcParent(IntPtr hwnd, uint msg, int wParam, int lParam)
  {
    if (msg == Win32.WM_COMMAND)
    {
      IntPtr hwndND = IntPtr.Zero;
      int idCommand;
      lock (CurrentInstance)
      {
        enableTracking = false;
        // The low word of wParam is the command ID. For a registered command the toolbar state is
        // read back, since a click can toggle a check button, and the click is posted to the
        // active module; returning 0 keeps it from the original procedure. Unregistered commands,
        // or none active, fall through.
        idCommand = wParam & 0xFFFF;
        if (CommandsInfo.Contains(idCommand) && this.hwndCommands != IntPtr.Zero)
        {
          ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[idCommand];

          int state = Win32.SendMessage(this.hwndCommands, Win32.TB_GETSTATE, idCommand, 0);
          if (state != -1)
          {
            commandInfo.btn.fsState = (byte)state;
            CommandsInfo[idCommand] = commandInfo;
          }
					
          lock (ADXIEModule.CurrentInstance)
					{
						int i;
						ADXIEModule mainFormRef;
            for(i = 0; i < ADXIEModule.CurrentInstance.Count; i++)
						{
							mainFormRef = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
              if(mainFormRef.MainWindowHandle.Equals(this.hwndIEFrame) && mainFormRef.IsTabActive())
              {
                hwndND = mainFormRef.NativeWindowHandle;
                break;
              }
						}
					}
        }
      }
      if (hwndND != IntPtr.Zero)
      {
        Win32.PostMessage(hwndND, Win32.WM_ADWAT_CBNBUTTONCLICKEVENT, (IntPtr)idCommand, (IntPtr)0);
        return 0;
      }
    }
    else
			if (msg == Win32.WM_NOTIFY)
			{
				Win32.NMHDR nmHdr = new Win32.NMHDR();
				// Only the NMHDR is read at first to pick the notification code; each branch then
				// reads the full structure it needs from the same lParam.
				Marshal.PtrToStructure((IntPtr)lParam, nmHdr);
			  
				if(nmHdr.code == Win32.TBN_HOTITEMCHANGE) // TBN_HOTITEMCHANGE 
				{
          lock(CurrentInstance)
          {
            if(enableTracking)
            {
              // While tracking, a new hot dropdown button opens its menu. activeCommand keeps the
              // same index from triggering twice, and an idNew of 0 is ignored.
              Win32.NMTBHOTITEM nmToolBar = (Win32.NMTBHOTITEM)Marshal.PtrToStructure((IntPtr)lParam, typeof(Win32.NMTBHOTITEM));

              if(nmToolBar.idNew != 0)
              {
                int index = Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_COMMANDTOINDEX, nmToolBar.idNew, 0);
                if(index != this.activeCommand)
                {
                  activeCommand = index;
                  Win32.TBBUTTONINFO buttonInfo = new Win32.TBBUTTONINFO();
                  buttonInfo.cbSize = Marshal.SizeOf(buttonInfo);
                  buttonInfo.dwMask = (uint)Win32.TBIF.TBIF_STYLE;

                  if (Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_GETBUTTONINFO, (uint)nmToolBar.idNew, ref buttonInfo) >= 0)
                  {
                    if ((buttonInfo.fsStyle & (int)Win32.TBSTYLE.BTNS_DROPDOWN) == (int)Win32.TBSTYLE.BTNS_DROPDOWN
                      || (buttonInfo.fsStyle & (int)Win32.TBSTYLE.BTNS_WHOLEDROPDOWN) == (int)Win32.TBSTYLE.BTNS_WHOLEDROPDOWN)
                    {
                      enableTracking = false;

                      // Keyboard navigation drops the menu with VK_DOWN directly; mouse navigation
                      // first needs the button rectangle, and for buttons that are not registered
                      // commands it also posts a click inside the button.
                      if(keyDirection != 0)
                      {
                        Win32.PostMessage(nmHdr.hwndFrom, Win32.WM_KEYDOWN, (int)Win32.VIRTUALKEYS.VK_DOWN, 0);
                        Win32.PostMessage(nmHdr.hwndFrom, Win32.WM_KEYUP, (int)Win32.VIRTUALKEYS.VK_DOWN, 0);
                      }
                      else
                      {
                        Win32.RECT rc = new Win32.RECT();
                        if (Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_GETRECT, nmToolBar.idNew, ref rc) > 0)
                        {
                          Win32.PostMessage(nmHdr.hwndFrom, Win32.WM_KEYDOWN, (int)Win32.VIRTUALKEYS.VK_DOWN, 0);
                          Win32.PostMessage(nmHdr.hwndFrom, Win32.WM_KEYUP, (int)Win32.VIRTUALKEYS.VK_DOWN, 0);

                          if (!this.CommandsInfo.Contains(nmToolBar.idNew)) // unsupported command
                          {
                            // Minus binds tighter than shift, and shift tighter than OR, so this
                            // packs the bottom-right pixel as x in the low word and y in the high
                            // word: right 120 and bottom 30 give (29 << 16) | 119.
                            int lParamCmb = rc.Bottom - 1 << 16 | rc.Right - 1;
                            Win32.PostMessage(nmHdr.hwndFrom, Win32.WM_LBUTTONDOWN, 1, lParamCmb);
                            Win32.PostMessage(nmHdr.hwndFrom, Win32.WM_LBUTTONUP, 0, lParamCmb);
                          }
                        }
                      }
                    }
                  }
                }
              }
            }
          }
				}
				else
          if(nmHdr.code == Win32.TBN_DROPDOWN)
          {
            lock(CurrentInstance)
            {
              enableTracking = false;
              // Any dropdown ends hot tracking first; only registered commands are handled here,
              // others go to the original procedure.
              Win32.NMTOOLBAR nmToolBar = (Win32.NMTOOLBAR)Marshal.PtrToStructure((IntPtr)lParam, typeof(Win32.NMTOOLBAR));
              int cmdId = nmToolBar.iItem;
              if (this.CommandsInfo.Contains(cmdId))
              {
                lock (ADXIEModule.CurrentInstance)
                {
                  int i;
                  ADXIEModule mainFormRef;
                  for(i = 0; i < ADXIEModule.CurrentInstance.Count; i++)
                  {
                    mainFormRef = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
                    if (mainFormRef.MainWindowHandle.Equals(this.hwndIEFrame) && mainFormRef.IsTabActive())
                    {
                      IntPtr hActiveMenu = IntPtr.Zero;
                      IntPtr hpint = IntPtr.Zero;
                      CommandsMessageFilterHook messageFilter = null;
                      try
                      {
                        hpint = Marshal.AllocHGlobal(4);
                        Marshal.WriteInt32(hpint, 0);
                        // The module writes the menu handle into the 4-byte buffer during this
                        // synchronous SendMessage; 0 means it has no menu, and then nothing is
                        // shown.
                        Win32.SendMessage(mainFormRef.NativeWindowHandle, 
									          Win32.WM_ADWAT_CBNBUTTONGETPOPUP, cmdId, hpint.ToInt32());
				  
                        hActiveMenu = (IntPtr)Marshal.ReadInt32(hpint);
                        if(hActiveMenu != IntPtr.Zero) 
                        {
                          Win32.RECT rcButton = new Win32.RECT();
                          Win32.TPMPARAMS tpm = new Win32.TPMPARAMS();
                          Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_GETRECT, cmdId, ref rcButton);
                          // MapWindowPoints with 2 points converts the RECT to screen coordinates.
                          // With TPM_VERTICAL and rcExclude the menu opens above or below the
                          // button instead of over it, its right edge at the button's right edge.
                          Win32.MapWindowPoints(nmHdr.hwndFrom, IntPtr.Zero, ref rcButton, 2);

                          tpm.cbSize = (uint)Marshal.SizeOf(typeof(Win32.TPMPARAMS));
                          tpm.rcExclude = rcButton;

                          Win32.SetFocus(nmHdr.hwndFrom);
                          if (SystemInformation.IsHotTrackingEnabled) 
                          {
                            IntPtr lpMsg = IntPtr.Zero;
                            try
                            {
                              lpMsg = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(Win32.Msg)));
                              // PeekMessage with remove flag 1 empties the toolbar's message queue
                              // before the hot-tracking filter is attached to the menu.
                              while(Win32.PeekMessage(lpMsg, nmHdr.hwndFrom, 0, 0, 1)){;}
                            }
                            finally 
                            {
                              if(lpMsg != IntPtr.Zero)
                                Marshal.FreeHGlobal(lpMsg);
                            }
                            messageFilter = new CommandsMessageFilterHook(mainFormRef);
                            messageFilter.ActiveCommand = Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_COMMANDTOINDEX, cmdId, 0);
                            activeCommand = messageFilter.ActiveCommand;
                            Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_SETHOTITEM, activeCommand, 0);

                            messageFilter.ConnectTo(hActiveMenu, nmHdr.hwndFrom);
                            Win32.HiliteMenuItem(nmHdr.hwndFrom, hActiveMenu, 0, MF_BYPOSITION | Win32.MF_HILITE);
                            Win32.PostMessage(nmHdr.hwndFrom, Win32.WM_ADWAT_FILTERHOOK, IntPtr.Zero, IntPtr.Zero);
                          }

						  menuActive = true;

						  hwndStatusBar = mainFormRef.StatusBarHandle;
						  currentStatusText = GetStatusText();

                          // TPM_RETURNCMD makes TrackPopupMenuEx block until the menu closes and
                          // return the chosen ID, 0 for none; with TPM_NONOTIFY no WM_COMMAND is
                          // sent for the choice, so the result is passed on only by the posted
                          // message with cmdId and the item ID.
                          int result = Win32.TrackPopupMenuEx(hActiveMenu, TPM_RIGHTALIGN | Win32.TPM_VERTICAL | TPM_NONOTIFY | Win32.TPM_RETURNCMD, 
                            rcButton.Right, rcButton.Bottom, nmHdr.hwndFrom, ref tpm);
							  
                          if(result > 0)
                            Win32.PostMessage(mainFormRef.NativeWindowHandle,
                              Win32.WM_ADWAT_CBNBUTTONCLICKEVENTMENU, (IntPtr)cmdId, (IntPtr)result);
                        }
                      }
                      finally
                      {
                        // Runs even when the module had no menu: it restores the saved status
                        // text, clears the status bar handle, takes the hot-tracking state the
                        // filter ended with, and frees the buffer.
                        menuActive = false;
						SetStatusText(currentStatusText);
						hwndStatusBar = IntPtr.Zero;

                        if (messageFilter != null)
                        {
                          enableTracking = messageFilter.HotTrackEnabled;
                          messageFilter.Dispose();
                        }
                        Marshal.FreeHGlobal(hpint);
                      }
                      break;
                    }
                  }
                }
                // A registered command's dropdown is consumed here even when no active module was
                // found.
                return 0;
              }
            }
          }
          else
            if (nmHdr.code == Win32.TBN_INITCUSTOMIZE)
            {
              lock (CurrentInstance)
              {
                // Records the toolbar's current order, index to command ID, so TBN_GETBUTTONINFO
                // can still describe registered buttons after the dialog moves them.
                initCustomize = true;
                customizeActive = true;
                int count = Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_BUTTONCOUNT, 0, 0);
                if (count > 0)
                {
                  Win32.TBBUTTON btn = new Win32.TBBUTTON();
                  for (int i = 0; i < count; i++)
                  {
                    Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_GETBUTTON, (uint)i, ref btn);
                    this.originalPosition[i] = btn.idCommand;
                  }
                }
              }
            }
            else
                if (nmHdr.code == Win32.TBN_ENDADJUST)
                {
                  lock (CurrentInstance)
                  {
                    customizeActive = false;
                    this.originalPosition.Clear();
                  }
                }
                else
                      if (nmHdr.code == Win32.TBN_QUERYINSERT)
                      {
                        lock (CurrentInstance)
                        {
                          Win32.TBBUTTON btn = new Win32.TBBUTTON();
                          Win32.NMTOOLBAR nmPosition = (Win32.NMTOOLBAR)Marshal.PtrToStructure((IntPtr)lParam, typeof(Win32.NMTOOLBAR));

                          // Returning 1 allows the insert only when the button at that index is a
                          // registered command; for other buttons the original procedure decides.
                          if (Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_GETBUTTON, (uint)nmPosition.iItem, ref btn) == 1)
                            if (this.CommandsInfo.ContainsKey(btn.idCommand))
                              return 1;
                        }
                      }
                      else
                        if (nmHdr.code == Win32.TBN_QUERYDELETE)
                        {
                          lock (CurrentInstance)
                          {
                            Win32.TBBUTTON btn = new Win32.TBBUTTON();
                            Win32.NMTOOLBAR nmPosition = (Win32.NMTOOLBAR)Marshal.PtrToStructure((IntPtr)lParam, typeof(Win32.NMTOOLBAR));

                            if (Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_GETBUTTON, (uint)nmPosition.iItem, ref btn) == 1)
                              if (this.CommandsInfo.ContainsKey(btn.idCommand))
                                return 1;
                          }
                        }
                        else
                          if (nmHdr.code == Win32.TTN_GETDISPINFO)
                          {
                            lock (CurrentInstance)
                            {
                              // idFrom is the button's command ID; nothing is supplied while a
                              // dropdown is open. A pointer to a new copy of the tooltip is
                              // written right after the NMHDR, where NMTTDISPINFO keeps lpszText,
                              // and the 4-byte field 84 bytes after the header is set to 0.
                              if (this.CommandsInfo.ContainsKey(nmHdr.idFrom) && !this.menuActive)
                              {
                                ADXIECommandInfo commandInfo = (ADXIECommandInfo)this.CommandsInfo[nmHdr.idFrom];
                                if (!string.IsNullOrEmpty(commandInfo.tooltip))
                                {
                                  IntPtr displayIn = (IntPtr)(lParam + Marshal.SizeOf(typeof(Win32.NMHDR)));
                                  Marshal.WriteInt32(displayIn, Marshal.StringToHGlobalAuto(commandInfo.tooltip).ToInt32());
                                  IntPtr displayOut = (IntPtr)(lParam + Marshal.SizeOf(typeof(Win32.NMHDR)) + 84);
                                  Marshal.WriteInt32(displayOut, 0);
                                }
                              }
                            }
                          }
                          else
                                  if (nmHdr.code == Win32.TBN_GETBUTTONINFO)
                                  {
                                    lock (CurrentInstance)
                                    {
                                      int commandId = -1;
                                      Win32.TBBUTTON button = new Win32.TBBUTTON();
                                      int buttonCount = Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_BUTTONCOUNT, 0, 0);
                                      Win32.NMTOOLBAR nmToolBar = (Win32.NMTOOLBAR)Marshal.PtrToStructure((IntPtr)lParam, typeof(Win32.NMTOOLBAR));

                                      // The customize dialog asks for buttons by index, one after
                                      // another, until an answer of 0. Inside the toolbar's range,
                                      // a remembered index is mapped to its command ID and then to
                                      // the button's current index; -1 means the button was
                                      // removed, and a registered one is described from the cache.
                                      int index = nmToolBar.iItem;
                                      if (index >= 0 && index < buttonCount)
                                      {
                                        if (customizeActive && this.originalPosition.ContainsKey(index))
                                        {
                                          commandId = (int)this.originalPosition[index];
                                          index = Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_COMMANDTOINDEX, commandId, 0);
                                        }
                                        if (index == -1)
                                        {
                                          if (commandId != -1)
                                          {
                                            if (CommandsInfo.Contains(commandId))
                                            {
                                              ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[commandId];

                                              nmToolBar.tbButton = commandInfo.btn;
                                              nmToolBar = SetDisplayText(nmToolBar);
                                              Marshal.StructureToPtr(nmToolBar, (IntPtr)lParam, true);
                                              return 1;
                                            }
                                          }
                                        }
                                        else
                                        {
                                          if (Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_GETBUTTON, (uint)index, ref button) == 1)
                                          {
                                            if (this.CommandsInfo.ContainsKey(button.idCommand))
                                            {
                                              ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[button.idCommand];

                                              nmToolBar.tbButton = commandInfo.btn;
                                              nmToolBar = SetDisplayText(nmToolBar);
                                              Marshal.StructureToPtr(nmToolBar, (IntPtr)lParam, true);
                                              return 1;
                                            }
                                          }
                                        }
                                      }
                                      else
                                      if (initCustomize)
                                      {
                                        // Past the last button the original procedure answers
                                        // first; when it returns 0, fill mode offers each
                                        // registered command missing from the toolbar. Example: 10
                                        // buttons, commands 100-102, 101 on the toolbar: iItem 10
                                        // gets 100, iItem 11 gets 102, iItem 12 returns 0 and ends
                                        // the round.
                                        int result = 1;

                                        if (!this.fillModeEnabled)
                                          result = Win32.CallWindowProc(this.oldCommandsParentWndProc, hwnd, (int)msg, wParam, lParam);

                                        if (result == 0)
                                        {
                                          this.currentIndex = 0;
                                          this.fillModeEnabled = true;
                                        }
                                        if (this.fillModeEnabled)
                                        {
                                          result = 0;
                                          if (this.currentIndex < this.CommandsInfo.Count)
                                          {
                                            int firstIndex = this.currentIndex;
                                            for (int j = firstIndex; j < this.CommandsInfo.Count; j++)
                                            {
                                              this.currentIndex++;
                                              commandId = (int)this.CommandsInfo.GetKeyList()[j];
                                              int hiddenIndex = Win32.SendMessage(nmHdr.hwndFrom, Win32.TB_COMMANDTOINDEX, commandId, 0);
                                              if (hiddenIndex == -1)
                                              {
                                                ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[commandId];

                                                nmToolBar.tbButton = commandInfo.btn;
                                                nmToolBar = SetDisplayText(nmToolBar);
                                                Marshal.StructureToPtr(nmToolBar, (IntPtr)lParam, true);
                                                // Remembering the index lets a later request for the
                                                // same index, outside this round, be answered from
                                                // originalPosition.
                                                this.originalPosition[index] = commandId;
                                                result = 1;
                                                break;
                                              }
                                            }
                                            if (result == 0)
                                            {
                                              this.fillModeEnabled = false;
                                              this.currentIndex = 0;
                                            }
                                          }
                                          else
                                          {
                                            this.fillModeEnabled = false;
                                            result = 0;
                                            this.currentIndex = 0;
                                          }
                                        }
                                        // A 0 answer ends the round, so later out-of-range
                                        // requests take the customizeActive branch below.
                                        this.initCustomize = result == 0 ? false : true;
                                        return result;
                                      }
                                      else
                                      {
                                        if (customizeActive)
                                        {
                                          // After the first round, indexes that fill mode filled
                                          // earlier are answered from originalPosition whenever
                                          // the original procedure has nothing for them.
                                          int result = Win32.CallWindowProc(this.oldCommandsParentWndProc, hwnd, (int)msg, wParam, lParam);
                                          if (result == 0 && this.originalPosition.ContainsKey(index))
                                          {
                                            commandId = (int)this.originalPosition[index];
                                            ADXIECommandInfo commandInfo = (ADXIECommandInfo)CommandsInfo[commandId];

                                            nmToolBar.tbButton = commandInfo.btn;
                                            nmToolBar = SetDisplayText(nmToolBar);
                                            Marshal.StructureToPtr(nmToolBar, (IntPtr)lParam, true);
                                            result = 1;
                                          }
                                          return result;
                                        }
                                      }
                                    }
                                  }
			}

    return Win32.CallWindowProc(oldCommandsParentWndProc, hwnd, (int)msg, wParam, lParam);
  }

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/method[@name="MainThreadWindows.SetDisplayText"]/*' />
  private Win32.NMTOOLBAR SetDisplayText(Win32.NMTOOLBAR toolbar)
  {
    // iString 0 means no text and the structure is returned unchanged. Otherwise the button gets
    // its own HGlobal copy of the text, and the text is also written into the caller's pszText
    // buffer.
    if (toolbar.tbButton.iString > 0)
    {
      int textLength;
      string text = Marshal.PtrToStringAuto((IntPtr)toolbar.tbButton.iString);
      toolbar.tbButton.iString = Marshal.StringToHGlobalAuto(text).ToInt32();
      // The length is in bytes of UTF-16, capped at cchText - 1 characters so the terminator
      // stays inside the buffer. For example, "Print" with cchText 80 copies 10 bytes and writes
      // the terminator at byte 10; with cchText 5 it copies "Prin".
      if (text.Length < toolbar.cchText)
        textLength = text.Length * 2;
      else
        textLength = (toolbar.cchText - 1) * 2;

      byte[] bText = Encoding.Unicode.GetBytes(text);

      Marshal.Copy(bText, 0, toolbar.pszText, textLength);
      Marshal.WriteInt16((IntPtr)((int)toolbar.pszText + textLength), 0x0000);
    }
    return toolbar;
  }
#endregion
  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/method[@name="MainThreadWindows.ParentWndProc"]/*' />
  public int ParentWndProc(IntPtr hwnd, uint msg, int wParam, int lParam)
  {
    // Replacement procedure for the DirectUIHWND inside the tab band. It answers Quick Tabs
    // requests that carry a cookie block, selecting tabs through accessibility objects, and runs
    // the search for the Quick Tabs view, retried by the timer; other messages reach the original
    // procedure.
    if(msg == Win32.WM_ADWATCHECKQUICKTAB)
    {
      int res = 1;
      lock(CurrentInstance)
      {
        int cookie = Marshal.ReadInt32((IntPtr)lParam);
        if(this.domainID == cookie)
        {
          // wParam points to a UTF-16 tab name. The answer is 0 only when the view's accessible
          // object was obtained and no page tab had that name; a missing view, a zero wParam or an
          // exception leave it at 1.
          if(this.hwndQuickTabs != IntPtr.Zero && wParam != 0)
          {
            IAccessible quickTabs = null;
            try
            {
              string tabName = Marshal.PtrToStringUni((IntPtr)wParam);
              Win32.AccessibleObjectFromWindow(this.hwndQuickTabs, Win32.OBJID_CLIENT, ref ExplorerGUIDs.IID_IAccessible, ref quickTabs);
              if(quickTabs != null)
              {
                res = 0;
                int childrenCount = quickTabs.accChildCount;
                Object[] varChildren = new Object[childrenCount];
                Win32.AccessibleChildren(quickTabs, 0 , childrenCount, varChildren, out childrenCount);
								foreach (Accessibility.IAccessible varChild in varChildren)
								{
									if (varChild != null)
									{
										object role = varChild.get_accRole(Win32.VariantSelf);
										if (role.Equals((int)Win32.AccStateEnum.ROLE_SYSTEM_PAGETAB))
										{
											string name = varChild.get_accName(Win32.VariantSelf);
											if (Globals.CompareOBDELIXStrings(name, tabName)) 
											{
												res = 1;
												varChild.accDoDefaultAction(Win32.VariantSelf);
												break;
											}
										}
									}
								}
              }
            }
            catch{}
          }

          int nativeHandle = Marshal.ReadInt32((IntPtr)(lParam + 4));
          // The answer goes back to the native handle stored at offset 4 of the same block, with
          // the original wParam; the return value is PostMessage's result.
          return Win32.PostMessage((IntPtr)nativeHandle, Win32.WM_ADWATCHECKQUICKTAB, (IntPtr)wParam, (IntPtr)res);
        }
      }
    }
    else
			if(msg == Win32.WM_ADWATCHECKQUICKTABFOCUS)
			{
				int res = 1;

				lock(CurrentInstance)
				{
					int cookie = Marshal.ReadInt32((IntPtr)lParam);

					if(this.domainID == cookie)
					{
						if(this.hwndQuickTabs != IntPtr.Zero && wParam != 0)
						{
							IAccessible quickTabs = null;

							try
							{
								string tabName = Marshal.PtrToStringUni((IntPtr)wParam);
								Win32.AccessibleObjectFromWindow(this.hwndQuickTabs, Win32.OBJID_CLIENT, ref ExplorerGUIDs.IID_IAccessible, ref quickTabs);
								if(quickTabs != null)
								{
									// Walks the page tabs in order remembering the previous one,
									// and activates the tab just before the matching name; when
									// the match is the first tab nothing is activated, but the
									// answer is still 1.
									IAccessible prevButton = null;
									res = 0;
									int childrenCount = quickTabs.accChildCount;
									Object[] varChildren = new Object[childrenCount];

									Win32.AccessibleChildren(quickTabs, 0 , childrenCount, varChildren, out childrenCount);

									foreach (Accessibility.IAccessible varChild in varChildren)
									{
										if (varChild != null)
										{
											object role = varChild.get_accRole(Win32.VariantSelf);
											if (role.Equals((int)Win32.AccStateEnum.ROLE_SYSTEM_PAGETAB))
											{
												string name = varChild.get_accName(Win32.VariantSelf);
												if (Globals.CompareOBDELIXStrings(name, tabName)) 
												{
													res = 1;

													if (prevButton == null)
														break;
													else
													{
														prevButton.accDoDefaultAction(Win32.VariantSelf);
														break;
													}
												}
												else
													prevButton = varChild;
											}
										}
									}
								}
							}
							catch{}
						}

						int nativeHandle = Marshal.ReadInt32((IntPtr)(lParam + 4));
						return Win32.PostMessage((IntPtr)nativeHandle, Win32.WM_ADWATCHECKQUICKTABFOCUS, (IntPtr)wParam, (IntPtr)res);
					}
				}
			}
			else
        if(msg == Win32.WM_ADWATQUICKTABFOCUS)
        {
          int res = 1;

          lock(CurrentInstance)
          {
            int cookie = Marshal.ReadInt32((IntPtr)lParam);
            if(this.domainID == cookie)
            {
              if(this.hwndQuickTabs != IntPtr.Zero && wParam != 0)
              {
                IAccessible quickTabs = null;
                try
                {
                  string tabName = Marshal.PtrToStringUni((IntPtr)wParam);
                  Win32.AccessibleObjectFromWindow(this.hwndQuickTabs, Win32.OBJID_CLIENT, ref ExplorerGUIDs.IID_IAccessible, ref quickTabs);
                  if(quickTabs != null)
                  {
                    IAccessible prevButton = null;
                    res = 0;
                    int childrenCount = quickTabs.accChildCount;
                    Object[] varChildren = new Object[childrenCount];
                    Win32.AccessibleChildren(quickTabs, 0 , childrenCount, varChildren, out childrenCount);

                    // Walks the children from the end, so the remembered tab is the one after the
                    // match. Example: tabs A, B, C and name B activate C here, while the forward
                    // walk above activates A.
                    for(int i = varChildren.Length - 1; i >= 0; i--)
                    {
                      IAccessible varChild = varChildren[i] as IAccessible;
                      if(varChild != null)
                      {
                        object role = varChild.get_accRole(Win32.VariantSelf);
                        if(role.Equals((int)Win32.AccStateEnum.ROLE_SYSTEM_PAGETAB))
                        {
                          string name = varChild.get_accName(Win32.VariantSelf);
                          if(Globals.CompareOBDELIXStrings(name, tabName))
                          {
                            res = 1;
                            if(prevButton == null)
                              break;
                            else
                            {
                              prevButton.accDoDefaultAction(Win32.VariantSelf);
                              break;
                            }
                          }
                          else
                            prevButton = varChild;
                        }
                      }
                    }
                  }
                }
                catch{}
              }

              int nativeHandle = Marshal.ReadInt32((IntPtr)(lParam + 4));
              return Win32.PostMessage((IntPtr)nativeHandle, Win32.WM_ADWATQUICKTABFOCUS, (IntPtr)wParam, (IntPtr)res);
            }
          }
        }
        else
          if(msg == Win32.WM_ADWATQUICKTABCLOSE)
          {
            lock(CurrentInstance)
            {
              int cookie = Marshal.ReadInt32((IntPtr)lParam);
              if(this.domainID == cookie)
              {
                if(this.hwndQuickTabs != IntPtr.Zero)
                {
                  IAccessible quickTabs = null;

                  if(this.hwndQuickTabs != IntPtr.Zero)
                  {
                    try
                    {
                      Win32.AccessibleObjectFromWindow(this.hwndQuickTabs, Win32.OBJID_CLIENT, ref ExplorerGUIDs.IID_IAccessible, ref quickTabs);
                      if(quickTabs != null)
                      {
                        int childrenCount = quickTabs.accChildCount;
                        Object[] varChildren = new Object[childrenCount];
                        Win32.AccessibleChildren(quickTabs, 0 , childrenCount, varChildren, out childrenCount);
                        // Activates the first page tab in the view, then stops; returns 0 once the
                        // cookie matches, whether or not a tab was found.
                        foreach (Accessibility.IAccessible varChild in varChildren)
                        {
                          if (varChild != null)
                          {
                            object role = varChild.get_accRole(Win32.VariantSelf);
                            if (role.Equals((int)Win32.AccStateEnum.ROLE_SYSTEM_PAGETAB))
                            {
                              varChild.accDoDefaultAction(Win32.VariantSelf);
                              break;
                            }
                          }
                        }
                      }
                    }
                    catch{}
                  }
                }
                return 0;
              }
            }
          }
          else
            if(msg == WM_ADWATQUICKTABLAST)
            {
              lock(CurrentInstance)
              {
                int cookie = Marshal.ReadInt32((IntPtr)lParam);
                if(this.domainID == cookie)
                {
                  if(this.hwndQuickTabs != IntPtr.Zero)
                  {
                    IAccessible quickTabs = null;
                    try
                    {
                      Win32.AccessibleObjectFromWindow(this.hwndQuickTabs, Win32.OBJID_CLIENT, ref ExplorerGUIDs.IID_IAccessible, ref quickTabs);
                      if(quickTabs != null)
                      {
                        IAccessible lastTab = null;
                        int childrenCount = quickTabs.accChildCount;
                        Object[] varChildren = new Object[childrenCount];
                        Win32.AccessibleChildren(quickTabs, 0 , childrenCount, varChildren, out childrenCount);
                        // Keeps the last page tab seen and activates it after the walk.
                        foreach (Accessibility.IAccessible varChild in varChildren)
                        {
                          if (varChild != null)
                          {
                            object role = varChild.get_accRole(Win32.VariantSelf);
                            if (role.Equals((int)Win32.AccStateEnum.ROLE_SYSTEM_PAGETAB))
                              lastTab = varChild;
                          }
                        }
                        if (lastTab != null)
                          lastTab.accDoDefaultAction(Win32.VariantSelf);
                      }
                    }
                    catch{}
                  }
                  return 0;
                }
              }
            }
            else
            if(msg == WM_ADWATQUICKTABREFRESH)
            {
              lock(CurrentInstance)
              {
                int cookie = Marshal.ReadInt32((IntPtr)lParam);
                if(this.domainID == cookie)
                {
                  if(this.hwndQuickTabs != IntPtr.Zero)
                    this.ExecuteQuickTabsButton(hwnd, true);
                  return 0;
                }
              }
            }
            else
            if(msg == Win32.WM_ADXTHREADGETQUICKTAB)
            {
              lock(CurrentInstance)
              {
                int cookie = Marshal.ReadInt32((IntPtr)lParam);
                if(this.domainID == cookie)
                {
                  IntPtr hwndQuickTabsClient = IntPtr.Zero;

                  // Looks for the Quick Tabs window and then its DirectUIHWND descendant. If none
                  // exists yet, the button is pressed twice and polling starts through
                  // WM_ADXTHREADQUICKTAB; if it exists, only the button's accessible object is
                  // cached.
                  Win32.EnumChildWindows(hwndIEFrame, delegate(IntPtr hWndEnum, IntPtr param)
                  {
                    StringBuilder lpClassName = new StringBuilder(256);
                    Win32.GetClassName(hWndEnum, lpClassName, lpClassName.Capacity);
                    if(Globals.CompareOBDELIXStrings(lpClassName.ToString(), "Quick Tabs"))
                    {
                      hwndQuickTabsClient = hWndEnum;
                      return false;
                    }
                    return true;
                  }, (IntPtr)0);

                  if (hwndQuickTabsClient != IntPtr.Zero)
                    Win32.EnumChildWindows(hwndQuickTabsClient, delegate(IntPtr hWndEnum, IntPtr param)
                    {
                      StringBuilder lpClassName = new StringBuilder(256);
                      Win32.GetClassName(hWndEnum, lpClassName, lpClassName.Capacity);
                      if(Globals.CompareOBDELIXStrings(lpClassName.ToString(), "DirectUIHWND"))
                      {
                        hwndQuickTabs = hWndEnum;
                        return false;
                      }
                      return true;
                    }, (IntPtr)0);


                  if(hwndQuickTabs == IntPtr.Zero)
                  {
                    qtIterations = 0;
                    this.ExecuteQuickTabsButton(hwnd, true);
                    return Win32.PostMessage(hwnd, Win32.WM_ADXTHREADQUICKTAB, (IntPtr)wParam, (IntPtr)lParam);
                  }
                  else
                  {
                    qtIterations = 0;
                    this.FindQuickTabsButton(hwnd);
                    return 0;
                  }
                }
              }
            }
            else
              if(msg == Win32.WM_ADXTHREADQUICKTAB)
              {
                lock (CurrentInstance)
                {
                  int cookie = Marshal.ReadInt32((IntPtr)lParam);
                  if (this.domainID == cookie)
                  {
                    IntPtr hwndQuickTabsClient = IntPtr.Zero;
                    if (hwndQuickTabs == IntPtr.Zero)
                    {
                      // Each attempt counts toward qtMaxIterations; attempts 1 to 100 search, and
                      // each failure enables the 50 ms timer, so polling lasts about 100 × 50 ms,
                      // roughly 5 seconds. The 101st request returns 0 without searching, until a
                      // new WM_ADXTHREADGETQUICKTAB resets the count.
                      qtIterations++;
                      if (qtIterations <= qtMaxIterations)
                      {
                        Win32.EnumChildWindows(this.hwndIEFrame, delegate(IntPtr hWndEnum, IntPtr param)
                        {
                          StringBuilder lpClassName = new StringBuilder(256);
                          Win32.GetClassName(hWndEnum, lpClassName, lpClassName.Capacity);
                          if (Globals.CompareOBDELIXStrings(lpClassName.ToString(), "Quick Tabs"))
                          {
                            hwndQuickTabsClient = hWndEnum;
                            return false;
                          }
                          return true;
                        }, (IntPtr)0);

                        if (hwndQuickTabsClient != IntPtr.Zero)
                        {
                          Win32.EnumChildWindows(hwndQuickTabsClient, delegate(IntPtr hWndEnum, IntPtr param)
                          {
                            StringBuilder lpClassName = new StringBuilder(256);
                            Win32.GetClassName(hWndEnum, lpClassName, lpClassName.Capacity);
                            if (Globals.CompareOBDELIXStrings(lpClassName.ToString(), "DirectUIHWND"))
                            {
                              hwndQuickTabs = hWndEnum;
                              return false;
                            }
                            return true;
                          }, (IntPtr)0);

                          if (hwndQuickTabs != IntPtr.Zero)
                          {
                            // Once found, a visible view gets one press of the cached button, and
                            // the counter is reset.
                            if (Win32.IsWindowVisible(this.hwndQuickTabs) == 1 && this.accQTabs != null)
                              this.accQTabs.accDoDefaultAction(Win32.VariantSelf);
                            this.qtIterations = 0;
                            return 0;
                          }
                        }

                        timer.Enabled = true;
                      }
                    }
                    return 0;
                  }
                }
              }
				
      return Win32.CallWindowProc(this.oldParentWndProc, hwnd, (int)msg, wParam, lParam);
  }

  /// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/method[@name="MainThreadWindows.TabBandWndProc"]/*' />
  public int TabBandWndProc(IntPtr hwnd, uint msg, int wParam, int lParam)
  {
    // Forwards tab selection, close, before-navigate and navigate-complete messages to the first
    // module of this frame whose tab is active, posting them with zero parameters. The tab band's
    // original procedure still receives each of them afterwards.
    if (msg == Win32.WM_ADXSELTAB)
    {
			 lock(ADXIEModule.CurrentInstance) 
			 {
				 int i;
				 ADXIEModule mainFormRef;
         for(i = 0; i < ADXIEModule.CurrentInstance.Count; i++)
				 {
					 mainFormRef = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
				   if(mainFormRef.MainWindowHandle.Equals(this.hwndIEFrame) && mainFormRef.IsTabActive())
				 {
						 Win32.PostMessage(mainFormRef.NativeWindowHandle, (uint)Win32.WM_ADXSELTAB, (IntPtr)0, (IntPtr)0);
						 break;
					 }
				 }
			 }
    }
    else
      if (msg == Win32.WM_ADXCLOSETAB)
      {
		   lock(ADXIEModule.CurrentInstance) 
			 {
				 int i;
				 ADXIEModule mainFormRef;
          for(i = 0; i < ADXIEModule.CurrentInstance.Count; i++)
					{
					  mainFormRef = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
				     if(mainFormRef.MainWindowHandle.Equals(this.hwndIEFrame) && mainFormRef.IsTabActive())
				   {
					   Win32.PostMessage(mainFormRef.NativeWindowHandle, Win32.WM_ADXCLOSETAB, (IntPtr)0, (IntPtr)0);
					   break;
				   }
				}
       }
      }
      else
          if (msg == Win32.WM_ADXBEFORENAVIGATETAB)
          {
            lock(ADXIEModule.CurrentInstance) 
            {
              int i;
              ADXIEModule mainFormRef;
              for(i = 0; i < ADXIEModule.CurrentInstance.Count; i++)
              {
                mainFormRef = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
                if(mainFormRef.MainWindowHandle.Equals(this.hwndIEFrame) && mainFormRef.IsTabActive())
                {
                  Win32.PostMessage(mainFormRef.NativeWindowHandle, Win32.WM_ADXBEFORENAVIGATETAB, (IntPtr)0, (IntPtr)0);
                  break;
                }
              }
            }
          }
          else
            if (msg == Win32.WM_ADXNAVIGATECOMPLETETAB)
            {
              lock(ADXIEModule.CurrentInstance) 
              {
                int i;
                ADXIEModule mainFormRef;
                for(i = 0; i < ADXIEModule.CurrentInstance.Count; i++)
                {
                  mainFormRef = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
                  if(mainFormRef.MainWindowHandle.Equals(this.hwndIEFrame) && mainFormRef.IsTabActive())
                  {
                    Win32.PostMessage(mainFormRef.NativeWindowHandle, Win32.WM_ADXNAVIGATECOMPLETETAB, (IntPtr)0, (IntPtr)0);
                    break;
                  }
                }
              }
            }

    return Win32.CallWindowProc(this.oldTabBandWndProc, hwnd, (int)msg, wParam, lParam);
  }

	/// <include file='CodeDoc/ObroVik.IE.MainThreadWindows.xml' path='CodeDoc/method[@name="MainThreadWindows.MainWndProc"]/*' />
	public int MainWndProc(IntPtr hwnd, uint msg, int wParam, int lParam)
	{
		// A left or right click in a child window is forwarded to the active module with the
		// coordinates from lParam: x from the low 16 bits and y from the upper bits, so lParam
		// 0x001E0078 gives x 120 and y 30.
		if (msg == WM_PARENTNOTIFY)
		{
			if(wParam == Win32.WM_LBUTTONDOWN || wParam == WM_RBUTTONDOWN) // a mouse button was pressed in a child window
			{
				int x = lParam & 0xFFFF;
				int y = lParam >> 16;

				lock (CurrentInstance) 
				{
					int i;
					ADXIEModule mainFormRef;
          for(i = 0; i < ADXIEModule.CurrentInstance.Count; i++)
					{
						mainFormRef = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
            if(mainFormRef.MainWindowHandle.Equals(this.hwndIEFrame) && mainFormRef.IsTabActive())
						{
							Win32.PostMessage(mainFormRef.NativeWindowHandle, Win32.WM_ADWATCUSTOMLBTNDOWN, (IntPtr)x, (IntPtr)y);
							break;
						}
					}
				}
			}
		}
	  return Win32.CallWindowProc(this.oldMainWndProc, hwnd, (int)msg, wParam, lParam);
	}

  #region Quick Tabs

  /// <summary>
  /// Finds the first push button under the window whose accessible name contains Quick Tabs, caches
  /// it in accQTabs and presses it once, or twice when refresh is true. Any exception, including
  /// one from a child without a name, ends the search silently.
  /// </summary>
  private void ExecuteQuickTabsButton(IntPtr hwnd, bool refresh)
  {
    IAccessible window = null;
    try
    {
      Win32.AccessibleObjectFromWindow(hwnd, Win32.OBJID_CLIENT, ref ExplorerGUIDs.IID_IAccessible, ref window);
      if(window != null)
      {
        int childrenCount = window.accChildCount;
        Object[] varChildren = new Object[childrenCount];
        Win32.AccessibleChildren(window, 0 , childrenCount, varChildren, out childrenCount);

	      foreach (Accessibility.IAccessible varChild in varChildren)
	      {
		      if (varChild != null)
		      {
			      object role = varChild.get_accRole(Win32.VariantSelf);
			      if (role.Equals((int)Win32.AccStateEnum.ROLE_SYSTEM_PUSHBUTTON))
			      {
				      string name = varChild.get_accName(Win32.VariantSelf);
				      if (name.IndexOf("Quick Tabs") >= 0) 
				      {
					      this.accQTabs = varChild;
					      this.accQTabs.accDoDefaultAction(Win32.VariantSelf);
					      if(refresh)
						      this.accQTabs.accDoDefaultAction(Win32.VariantSelf);
					      break;
				      }
			      }
		      }
	      }
      }
    }
    catch{}
  }

  /// <summary>
  /// Same search as ExecuteQuickTabsButton, but only caches the button in accQTabs without pressing
  /// it.
  /// </summary>
  private void FindQuickTabsButton(IntPtr hwnd)
  {
    IAccessible window = null;
    try
    {
			Win32.AccessibleObjectFromWindow(hwnd, Win32.OBJID_CLIENT, ref ExplorerGUIDs.IID_IAccessible, ref window);
      if(window != null)
      {
        int childrenCount = window.accChildCount;
        Object[] varChildren = new Object[childrenCount];
        Win32.AccessibleChildren(window, 0 , childrenCount, varChildren, out childrenCount);

	      foreach (Accessibility.IAccessible varChild in varChildren)
	      {
		      if (varChild != null)
			    {
				    object role = varChild.get_accRole(Win32.VariantSelf);
				    if (role.Equals((int)Win32.AccStateEnum.ROLE_SYSTEM_PUSHBUTTON))
				    {
					    string name = varChild.get_accName(Win32.VariantSelf);
					    if (name.IndexOf("Quick Tabs") >= 0) 
					    {
						    this.accQTabs = varChild;
						    break;
					    }
				    }
			    }
	      }
      }
    }
    catch{}
  }
  #endregion

  #region Statusbar
  private void SetStatusText(string text)
  {
    // Text is capped at 127 characters, so a 200-character description shows only its first 127.
    if (text.Length > 127)
      text = text.Substring(0, 127);
	  
    // A normal status bar takes the text in part 0; in simple mode part 0xff, SB_SIMPLEID, is
    // used.
    if (Win32.SendMessage(hwndStatusBar, Win32.SB_ISSIMPLE, 0, 0) == 0)
      Win32.SendMessage(hwndStatusBar, Win32.SB_SETTEXT, 0, Marshal.StringToHGlobalUni(text).ToInt32());
    else
      Win32.SendMessage(hwndStatusBar, Win32.SB_SETTEXT, 0xff, Marshal.StringToHGlobalUni(text).ToInt32());
  }

  private string GetStatusText()
  {
    int i = -1;

    if (Win32.SendMessage(hwndStatusBar, Win32.SB_ISSIMPLE, 0, 0) == 0)
      i = 0;
    else
      i = 0xff;

    // The low word of the SB_GETTEXTLENGTHW result is the length in characters; (len + 1) * 2
    // bytes then holds the UTF-16 text and its terminator, so 30 characters need 62 bytes. An
    // empty or unreadable part gives string.Empty.
    int len = Win32.SendMessage(hwndStatusBar, Win32.SB_GETTEXTLENGTHW, i, 0) & 0xffff;
    if (len > 0)
    {
      IntPtr lpText = IntPtr.Zero;
      try
      {
        lpText = Marshal.AllocHGlobal((len + 1) * 2);
        if ((Win32.SendMessage(hwndStatusBar, Win32.SB_GETTEXTW, i, lpText.ToInt32()) & 0xffff) > 0)
        {
          return Marshal.PtrToStringAuto(lpText);
        }
      }
      finally
      {
        if (lpText != IntPtr.Zero)
          Marshal.FreeHGlobal(lpText);
      }
    }
    return string.Empty;
  }
  #endregion
}
}
