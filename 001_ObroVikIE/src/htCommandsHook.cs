/*
 * Two Windows hook wrappers keep an open drop-down menu and a toolbar window (hwndCommands) in
 * step, using the toolbar index of the button whose menu is showing (activeCommand, set by the
 * caller). MainThreadMouse puts a WH_MOUSE hook on the thread that owns the frame window and
 * watches mouse moves over the toolbar. CommandsMessageFilterHook puts a WH_MSGFILTER hook on the
 * calling thread. While a menu's modal loop runs, it turns Left/Right keys, moves onto another
 * button and clicks on the active one into posts to the toolbar. Such a post is WM_CANCELMODE, to
 * end the menu, followed by WM_ADXDISPLAYMENU, to ask for another menu. Each class installs
 * nothing until its connect method is called, and removes its hook only through Dispose().
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObroVik.IE
{
    #region MainThreadMouse
    /// <summary>
    /// Mouse-hook wrapper that, while tracking is on, stops mouse moves over a toolbar button other
    /// than the active one from reaching the rest of the hook chain.
    /// </summary>
    internal class MainThreadMouse : IDisposable
    {
        private bool disposed;
        public bool connected;
        public IntPtr hwndIEFrame = IntPtr.Zero;
        private IntPtr hwndCommands = IntPtr.Zero;
        /// <summary>
        /// Toolbar index of the button whose menu is open; -1 means none has been set.
        /// </summary>
        private int activeCommand = -1;
        private int mainThreadId;
        private bool enableTracking;



        #region Windows API

        /// <summary>
        /// The delegate is kept in a field and pinned by mouseProcHandle so it stays alive for as
        /// long as native code may call it through the hook.
        /// </summary>
        public Win32.MouseHookProc mouseProc;
        private GCHandle mouseProcHandle;
        /// <summary>
        /// Zero means no hook is installed; ConnectToMouse and Disconnect both test it, so
        /// connecting twice or disconnecting twice does nothing.
        /// </summary>
        private int currentMouseHook;

        #endregion

        public MainThreadMouse()
        {
        }

        /// <summary>
        /// Dispose(false) does no work, so the hook is removed only when Dispose() is called.
        /// </summary>
        ~MainThreadMouse()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The disposed flag turns repeat Dispose() calls into no-ops.
        /// </summary>
        private void Dispose(bool disposing)
        {
            if (disposing && !disposed)
            {
                disposed = true;
                Disconnect();
            }
        }

        public bool EnableTracking
        {
            get { return enableTracking; }
            set { enableTracking = value; }
        }




        public int ActiveCommand
        {
            get { return activeCommand; }
            set { activeCommand = value; }
        }



        /// <summary>
        /// Only takes effect while no hook is installed; later calls keep the first windows even if
        /// others are passed.
        /// </summary>
        public void ConnectToMouse(IntPtr hwnd, IntPtr hwndCommands)
        {
            if (currentMouseHook == 0)
            {
                connected = true;
                hwndIEFrame = hwnd;
                this.hwndCommands = hwndCommands;
                // The hook is bound to the thread that owns hwnd, not to the calling thread, with
                // no module handle.
                mainThreadId = Win32.GetWindowThreadProcessId(hwndIEFrame, IntPtr.Zero);
                mouseProc = new Win32.MouseHookProc(MouseProc);
                mouseProcHandle = GCHandle.Alloc(mouseProc);
                // If SetWindowsHookEx returns 0, currentMouseHook stays 0, so a later
                // ConnectToMouse call tries again.
                currentMouseHook = Win32.SetWindowsHookEx((int)HookType.WH_MOUSE, mouseProc, IntPtr.Zero, mainThreadId);
            }
        }

        /// <summary>
        /// Leaves connected as it was; only the hook handle is reset.
        /// </summary>
        private void Disconnect()
        {
            if (currentMouseHook != 0)
            {
                Win32.UnhookWindowsHookEx(currentMouseHook);
                if (mouseProcHandle.IsAllocated)
                    mouseProcHandle.Free();

                currentMouseHook = 0;
            }
        }

        public int MouseProc(int nCode, IntPtr wParam, IntPtr lParam)
        {
            // A negative code must be passed straight on without handling, as the hook contract
            // requires.
            if (nCode < 0)
                return Win32.CallNextHookEx(currentMouseHook, nCode, wParam, lParam);
            // For a WH_MOUSE hook, wParam is the mouse message id and lParam points to a
            // MOUSEHOOKSTRUCT.
            int msg = wParam.ToInt32();
            if (msg == (int)Win32.Msgs.WM_MOUSEMOVE)
            {
                if (hwndCommands != IntPtr.Zero)
                {
                    Win32.MOUSEHOOKSTRUCT mouseStruct = new Win32.MOUSEHOOKSTRUCT();
                    Marshal.PtrToStructure(lParam, mouseStruct);
                    if ((enableTracking) && (mouseStruct.hwnd == hwndCommands))
                    {
                        POINT pt = mouseStruct.pt;
                        // The hook gives screen coordinates, but TB_HITTEST expects client
                        // coordinates of the toolbar, and it returns a negative value when the
                        // point is on no button.
                        Win32.ScreenToClient(hwndCommands, ref pt);
                        int idx = Win32.SendMessage(hwndCommands, (uint)Win32.Msgs.TB_HITTEST, 0, ref pt);
                        // Example: with activeCommand 2 and the pointer over button 4, this
                        // returns 0 without calling the next hook; over button 2 or off every
                        // button, the chain is called.
                        if ((idx >= 0) && (activeCommand != idx))
                            return 0;
                    }
                }
            }
            return Win32.CallNextHookEx(currentMouseHook, nCode, wParam, lParam);
        }
    }
    #endregion

    #region CommandsMessageFilterHook
    /// <summary>
    /// Message-filter hook that, during a menu's modal loop, moves the open menu between toolbar
    /// buttons on arrow keys and mouse moves, and closes it on a click on its own button.
    /// </summary>
    internal class CommandsMessageFilterHook : IDisposable
    {
        private const int WM_CLOSEMENU = 0x2E29;
        /// <summary>
        /// MF_HILITE and MF_POPUP are tested in the high word of WM_MENUSELECT's wParam.
        /// </summary>
        private const int MF_HILITE = 0x80;
        private const int MF_POPUP = 0x10;

        private bool disposed;
        public bool connected;
        public IntPtr hmenu = IntPtr.Zero;
        private IntPtr hwndCommands = IntPtr.Zero;
        private int activeCommand = -1;
        /// <summary>
        /// Set to (-1, -1) by ConnectTo so the first mouse move is only recorded and never switches
        /// menus.
        /// </summary>
        POINT oldLocation = new POINT();

        /// <summary>
        /// True when the selection is inside a submenu, or on a top item that opens one; this
        /// decides whether arrow keys go to the menu or switch toolbar buttons.
        /// </summary>
        private bool isSubMenu;
        /// <summary>
        /// Set when WM_CLOSEMENU arrives; the next WM_LBUTTONUP clears it and repeats the Down key
        /// post once.
        /// </summary>
        private bool firstStart;
        private Win32.Msg msgInfo;
        /// <summary>
        /// checkSubMenuLeft and checkSubMenuRight are set after an arrow key inside a submenu has
        /// been passed to the menu, and are read on the following key-up.
        /// </summary>
        private bool checkSubMenuLeft;
        private bool checkSubMenuRight;
        private bool hotTrackEnabled;
        private ADXIEModule module;

        #region Windows API

        public Win32.CallMsgFilter msgProc;
        private GCHandle msgProcHandle;
        private int currentMsgHook;

        #endregion

        public CommandsMessageFilterHook(ADXIEModule module)
        {
            this.msgInfo = new Win32.Msg();
            this.msgInfo.pt = new POINT();
            this.module = module;
        }

        ~CommandsMessageFilterHook()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            if (disposing && !disposed)
            {
                disposed = true;
                Disconnect();
            }
        }

        public int ActiveCommand
        {
            get { return activeCommand; }
            set { activeCommand = value; }
        }

        public bool HotTrackEnabled
        {
            get { return hotTrackEnabled; }
            set { hotTrackEnabled = true; }
        }

        /// <summary>
        /// hmenu is the top-level menu, compared against the menu handle in WM_MENUSELECT; the hook
        /// is on the calling thread, unlike MainThreadMouse, and is installed only while none
        /// exists.
        /// </summary>
        public void ConnectTo(IntPtr hmenu, IntPtr hwndCommands)
        {
            if (currentMsgHook == 0)
            {
                connected = true;
                this.hmenu = hmenu;
                this.hwndCommands = hwndCommands;
                this.oldLocation.x = -1;
                this.oldLocation.y = -1;
                msgProc = new Win32.CallMsgFilter(MsgHook);
                msgProcHandle = GCHandle.Alloc(msgProc);
                currentMsgHook = Win32.SetWindowsHookEx((int)HookType.WH_MSGFILTER, msgProc,
                    IntPtr.Zero, Win32.GetCurrentThreadId());
            }
        }

        private void Disconnect()
        {
            if (currentMsgHook != 0)
            {
                Win32.UnhookWindowsHookEx(currentMsgHook);
                if (msgProcHandle.IsAllocated)
                    msgProcHandle.Free();

                currentMsgHook = 0;
            }
        }

        /// <summary>
        /// Returns the first button from startIndex that is not a separator, is enabled and is not
        /// hidden, or -1 if there is none. Forward scans stop before maxCount, and backward scans
        /// run down to 0 and ignore maxCount.
        /// </summary>
        private int FindSelectableButton(int startIndex, int maxCount, bool forward)
        {
            Win32.TBBUTTON tbb = new Win32.TBBUTTON();
            if (forward)
            {
                for (int i = startIndex; i < maxCount; i++)
                {
                    Win32.SendMessage(hwndCommands, (uint)Win32.Msgs.TB_GETBUTTON, (uint)i, ref tbb);
                    if ((tbb.fsStyle & (int)Win32.TBStyles.BTNS_SEP) != (int)Win32.TBStyles.BTNS_SEP
                        && (tbb.fsState & (int)Win32.TBStyles.TBSTATE_ENABLED) == (int)Win32.TBStyles.TBSTATE_ENABLED
                        && (tbb.fsState & (int)Win32.TBStyles.TBSTATE_HIDDEN) != (int)Win32.TBStyles.TBSTATE_HIDDEN)
                        return i;
                }
            }
            else
            {
                for (int i = startIndex; i >= 0; i--)
                {
                    Win32.SendMessage(hwndCommands, (uint)Win32.Msgs.TB_GETBUTTON, (uint)i, ref tbb);
                    if ((tbb.fsStyle & (int)Win32.TBStyles.BTNS_SEP) != (int)Win32.TBStyles.BTNS_SEP
                        && (tbb.fsState & (int)Win32.TBStyles.TBSTATE_ENABLED) == (int)Win32.TBStyles.TBSTATE_ENABLED
                        && (tbb.fsState & (int)Win32.TBStyles.TBSTATE_HIDDEN) != (int)Win32.TBStyles.TBSTATE_HIDDEN)
                        return i;
                }
            }
            return -1;
        }

        /// <summary>
        /// Example with 5 buttons: activeCommand 3 searches from 2 down, and if nothing qualifies
        /// wraps to search from 4 down. activeCommand 0 searches from 4 down, and a result equal to
        /// 0 becomes -1. Callers only test for &gt;= 0.
        /// </summary>
        private int GetNextButtonLeft()
        {
            int activeNext = -1;
            int cnt = Win32.SendMessage(hwndCommands, (uint)Win32.Msgs.TB_BUTTONCOUNT, 0, 0);
            if (activeCommand == 0)
            {
                if (cnt > 1)
                {
                    int newActive = FindSelectableButton(cnt - 1, cnt, false);
                    if (newActive != activeCommand)
                        activeNext = newActive;
                }
            }
            else
            {
                activeNext = FindSelectableButton(activeCommand - 1, cnt, false);
                if (activeNext == -1)
                {
                    int newActive = FindSelectableButton(cnt - 1, cnt, false);
                    if (newActive != activeCommand)
                        activeNext = newActive;
                }
            }
            return activeNext;
        }

        /// <summary>
        /// Mirror of GetNextButtonLeft: with 5 buttons, activeCommand 1 searches from 2 up and then
        /// wraps from 0; activeCommand 4 searches from 0, and a result equal to 4 becomes -1.
        /// </summary>
        private int GetNextButtonRight()
        {
            int activeNext = -1;
            int cnt = Win32.SendMessage(hwndCommands, (uint)Win32.Msgs.TB_BUTTONCOUNT, 0, 0);
            if (activeCommand == cnt - 1)
            {
                if (cnt > 1)
                {
                    int newActive = FindSelectableButton(0, cnt, true);
                    if (newActive != activeCommand)
                        activeNext = newActive;
                }
            }
            else
            {
                activeNext = FindSelectableButton(activeCommand + 1, cnt, true);
                if (activeNext == -1)
                {
                    int newActive = FindSelectableButton(0, cnt, true);
                    if (newActive != activeCommand)
                        activeNext = newActive;
                }
            }
            return activeNext;
        }

        public int MsgHook(int nCode, IntPtr wParam, IntPtr lParam)
        {
            if (nCode < 0)
                return Win32.CallNextHookEx(currentMsgHook, nCode, wParam, lParam);

            // MSGF_MENU means the message comes from a menu's modal loop, and lParam then points
            // to a MSG.
            if (nCode == Win32.MSGF_MENU)
            {
                Win32.Msg lpMsg = new Win32.Msg();
                lpMsg.pt = new POINT();
                Marshal.PtrToStructure(lParam, lpMsg);

                // Posts Down key-down and key-up to the toolbar and returns 1, so the menu never
                // processes this message.
                if (lpMsg.message == WM_CLOSEMENU)
                {
                    firstStart = true;
                    Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_KEYDOWN, (int)Keys.Down, 0);
                    Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_KEYUP, (int)Keys.Down, 0);
                    return 1;
                }
                else if (lpMsg.message == Win32.WM_MENUSELECT)
                {
                    // Every WM_MENUSELECT clears the key-up checks. Example: a top-menu selection
                    // whose wParam high word has 0x80 and 0x10 set counts as a submenu.
                    isSubMenu = false;
                    firstStart = false;
                    checkSubMenuLeft = false;
                    checkSubMenuRight = false;
                    if (hmenu.ToInt32() != lpMsg.lParam)
                        isSubMenu = true;
                    else if (((lpMsg.wParam >> 16) & MF_HILITE)
                        == MF_HILITE
                        && ((lpMsg.wParam >> 16) & MF_POPUP)
                        == MF_POPUP)
                        isSubMenu = true;
                }
                else if (lpMsg.message == (int)Win32.Msgs.WM_KEYUP)
                {
                    // A check flag that is still set at key-up means no WM_MENUSELECT came between
                    // key-down and key-up, so the menu did not take the arrow and the toolbar
                    // moves instead.
                    if (checkSubMenuLeft)
                    {
                        int idx = GetNextButtonLeft();
                        if (idx >= 0)
                        {
                            hotTrackEnabled = true;

                            // The posts carry activeCommand and the key, not the found index;
                            // because they are posted, they are handled after the menu loop has
                            // seen WM_CANCELMODE.
                            Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
                            Win32.PostMessage(hwndCommands, (uint)(Win32.Msgs.WM_ADXDISPLAYMENU),
                                activeCommand, (int)Keys.Left);

                            return 1;
                        }
                    }
                    else if (checkSubMenuRight)
                    {
                        int idx = GetNextButtonRight();
                        if (idx >= 0)
                        {
                            hotTrackEnabled = true;

                            Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
                            Win32.PostMessage(hwndCommands, (uint)(Win32.Msgs.WM_ADXDISPLAYMENU),
                                activeCommand, (int)Keys.Right);

                            return 1;
                        }
                    }
                }
                else if (lpMsg.message == (int)Win32.Msgs.WM_KEYDOWN)
                {
                    if (lpMsg.wParam == (int)Keys.Left)
                    {
                        // At top level the arrow switches buttons at once and is consumed; if no
                        // other selectable button exists, it falls through to the chain.
                        if (!isSubMenu)
                        {
                            int idx = GetNextButtonLeft();
                            if (idx >= 0)
                            {
                                hotTrackEnabled = true;

                                Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
                                Win32.PostMessage(hwndCommands, (uint)(Win32.Msgs.WM_ADXDISPLAYMENU),
                                    activeCommand, (int)Keys.Left);

                                return 1;
                            }
                        }
                        else
                        {
                            // Inside a submenu the menu handles the key first, and the flag is set
                            // only after CallNextHookEx returns.
                            int res = Win32.CallNextHookEx(currentMsgHook, nCode, wParam, lParam);
                            checkSubMenuLeft = true;
                            return res;
                        }
                    }
                    else if (lpMsg.wParam == (int)Keys.Right)
                    {
                        if (!isSubMenu)
                        {
                            int idx = GetNextButtonRight();
                            if (idx >= 0)
                            {
                                hotTrackEnabled = true;

                                Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
                                Win32.PostMessage(hwndCommands, (uint)(Win32.Msgs.WM_ADXDISPLAYMENU),
                                    activeCommand, (int)Keys.Right);

                                return 1;
                            }
                        }
                        else
                        {
                            int res = Win32.CallNextHookEx(currentMsgHook, nCode, wParam, lParam);
                            checkSubMenuRight = true;
                            return res;
                        }
                    }
                }
                else if (lpMsg.message == (int)Win32.Msgs.WM_LBUTTONUP)
                {
                    if (firstStart)
                    {
                        firstStart = false;
                        Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_KEYDOWN, (int)Keys.Down, 0);
                        Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_KEYUP, (int)Keys.Down, 0);
                    }
                }
                else if (lpMsg.message == (int)Win32.Msgs.WM_MOUSEMOVE
                    || lpMsg.message == (int)Win32.Msgs.WM_LBUTTONDOWN)
                {
                    POINT pt = new POINT();
                    pt.x = unchecked((short)(lpMsg.lParam & 0xFFFF));
                    // The low and high 16-bit words are read as signed values, so a coordinate on a
                    // monitor left of or above the primary one stays negative here.
                    pt.y = lpMsg.lParam >> 16;
                    Win32.ScreenToClient(hwndCommands, ref pt);
                    int idx = Win32.SendMessage(hwndCommands, (uint)Win32.Msgs.TB_HITTEST, 0, ref pt);
                    if (idx >= 0)
                    {
                        if (lpMsg.message == (int)Win32.Msgs.WM_MOUSEMOVE)
                        {
                            // Repeated moves at the same point are ignored; a move onto a
                            // different enabled, non-separator button opens its menu, with idx
                            // passed and no key.
                            if ((oldLocation.x != pt.x) || (oldLocation.y != pt.y))
                            {
                                if ((oldLocation.x != -1) && (oldLocation.y != -1)
                                    && (activeCommand != idx))
                                {
                                    Win32.TBBUTTON tbb = new Win32.TBBUTTON();
                                    Win32.SendMessage(hwndCommands, (uint)Win32.Msgs.TB_GETBUTTON, (uint)idx, ref tbb);
                                    if ((tbb.fsStyle & (int)Win32.TBStyles.BTNS_SEP) != (int)Win32.TBStyles.BTNS_SEP
                                        && (tbb.fsState & (int)Win32.TBStyles.TBSTATE_ENABLED) == (int)Win32.TBStyles.TBSTATE_ENABLED)
                                    {
                                        hotTrackEnabled = true;

                                        Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
                                        Win32.PostMessage(hwndCommands, (uint)(Win32.Msgs.WM_ADXDISPLAYMENU), idx, 0);

                                        return 1;
                                    }
                                }
                            }
                            // Stored in client coordinates, and only when the move did not switch
                            // menus.
                            oldLocation = pt;
                        }
                        else
                        {// click on the active command -> close the menu
                            // Swallowing the click after posting WM_CANCELMODE stops the menu from
                            // also acting on it.
                            if (activeCommand == idx)
                            {
                                Win32.PostMessage(hwndCommands, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
                                return 1;
                            }
                        }
                    }
                }
            }

            // Every message not consumed above goes on down the hook chain.
            return Win32.CallNextHookEx(currentMsgHook, nCode, wParam, lParam);
        }
    }
    #endregion
}
