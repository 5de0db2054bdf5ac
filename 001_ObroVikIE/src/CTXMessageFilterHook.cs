/*
 * Installs a message-filter hook on the calling thread and, while a menu's modal loop runs,
 * records whether one watched menu item was chosen. Callers set ItemId and HMenu, call ConnectTo
 * with a window handle, then read ActivatedItemId, which is reset to 0 on each key-down or
 * button-up and set only if the choice lands on the enabled, highlighted watched item. Dispose
 * removes the hook.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObroVik.IE
{
    internal class CTXMessageFilterHook : IDisposable
    {
        private bool disposed;

        public bool connected;

        public Win32.CallMsgFilter msgProc;
        /// <summary>
        /// Pins the delegate passed to SetWindowsHookEx so the garbage collector keeps it while
        /// native code still holds a pointer to it.
        /// </summary>
        private GCHandle msgProcHandle;
        /// <summary>
        /// Hook handle; 0 means not hooked, which guards both ConnectTo and Disconnect.
        /// </summary>
        private int currentMsgHook;

        /// <summary>
        /// -1 means no item is watched, so both message branches skip the item check.
        /// </summary>
        private int itemId = -1;
        private int hmenu;
        private uint activatedItemId;
        private IntPtr hwnd = IntPtr.Zero;

        public CTXMessageFilterHook()
        {}

        ~CTXMessageFilterHook()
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
            if (disposing)
            {
                if (!disposed)
                {
                    disposed = true;
                    Disconnect();
                }
            }
        }

        public int ItemId
        {
            get { return itemId; }
            set { itemId = value; }
        }

        public int HMenu
        {
            get { return hmenu; }
            set { hmenu = value; }
        }

        public uint ActivatedItemId
        {
            get { return activatedItemId; }
        }

        /// <summary>
        /// A second call while a hook is active is ignored, leaving the first hwnd in place.
        /// </summary>
        public void ConnectTo(IntPtr hwnd)
        {
            if (currentMsgHook == 0)
            {
                this.hwnd = hwnd;    
                connected = true;
                msgProc = new Win32.CallMsgFilter(this.MsgHook);
                msgProcHandle = GCHandle.Alloc(msgProc);            

                // Passing the current thread id and no module limits the hook to menu loops on
                // this thread.
                currentMsgHook = Win32.SetWindowsHookEx(Win32.WH_MSGFILTER, msgProc, IntPtr.Zero, Win32.GetCurrentThreadId());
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

        public int MsgHook(int nCode, IntPtr wParam, IntPtr lParam)
        {
            // A negative code must be passed on unprocessed under the hook contract.
            if (nCode < 0)
                return Win32.CallNextHookEx(this.currentMsgHook, nCode, wParam, lParam);

            if (nCode == Win32.MSGF_MENU)
            {
                Win32.Msg msg = new Win32.Msg();
                msg.pt = new POINT();
                // lParam points to the MSG being filtered, which is copied into msg.
                Marshal.PtrToStructure(lParam, msg);

                if (msg.message == Win32.WM_KEYDOWN)
                {
                    activatedItemId = 0;
                    // Only Enter can activate; any other key leaves activatedItemId at 0.
                    if (msg.wParam == Win32.VK_RETURN)
                    {
                        if (itemId != -1)
                        {
                            Win32.MENUITEMINFO mii = new Win32.MENUITEMINFO();
                            mii.cbSize = (uint)Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
                            mii.fMask = Win32.MIIM_STATE;

                            bool ok = Win32.GetMenuItemInfo((IntPtr)this.hmenu, (uint)itemId, false, ref mii);
                            // The watched item counts only if the lookup succeeds, it is not
                            // disabled and it is highlighted, so Enter must be applied to the
                            // highlighted item.
                            if (ok && ((mii.fState & Win32.MFS_DISABLED) != Win32.MFS_DISABLED) &&
                                ((mii.fState & Win32.MFS_HILITE) == Win32.MFS_HILITE))
                            {
                                activatedItemId = (uint)itemId;
                            }
                        }
                    }
                }
                else if (msg.message == Win32.WM_LBUTTONUP || msg.message == Win32.WM_RBUTTONUP)
                {
                    activatedItemId = 0;
                    if (itemId != -1)
                    {
                        POINT pt = new POINT();
                        // Coordinates come from the low and high words of lParam; for 0x00C80064,
                        // x is 100 and y is 200.
                        pt.x = (short)(msg.lParam & 0xffff);
                        pt.y = msg.lParam >> 16;

                        // Returns -1 when the point is over no item of the menu.
                        int position = Win32.MenuItemFromPoint(this.hwnd, (IntPtr)this.hmenu, pt);

                        if (position != -1)
                        {
                            uint uItemId = Win32.GetMenuItemID((IntPtr)hmenu, position);
                            // Compares by item ID, so a click on any other item leaves
                            // activatedItemId at 0.
                            if ((int)uItemId == this.itemId)
                            {
                                Win32.MENUITEMINFO mii = new Win32.MENUITEMINFO();
                                mii.cbSize = (uint)Marshal.SizeOf(typeof(Win32.MENUITEMINFO));
                                mii.fMask = Win32.MIIM_STATE;
                                bool ok = Win32.GetMenuItemInfo((IntPtr)this.hmenu, uItemId, false, ref mii);
                                if (ok && ((mii.fState & Win32.MFS_DISABLED) != Win32.MFS_DISABLED) &&
                                    ((mii.fState & Win32.MFS_HILITE) == Win32.MFS_HILITE))
                                {
                                    activatedItemId = uItemId;
                                }
                            }
                        }
                    }
                }
            }

            // Every message is passed on, so other hooks and normal menu handling still run.
            return Win32.CallNextHookEx(currentMsgHook, nCode, wParam, lParam);
        }
    }
}
