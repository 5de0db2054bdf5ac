/*
 * Installs a WH_MSGFILTER hook on the current thread to drive a toolbar-based main menu while one
 * of its drop-down menus is open. ConnectTo records the menu handle and the toolbar window and
 * installs the hook. Dispose removes the hook. MsgHook watches menu-loop messages. Left or right
 * arrow keys and mouse moves over other buttons close the open menu with WM_CANCELMODE, and a
 * custom message is then posted to the toolbar naming the button to open. State carried between
 * messages (isSubMenu, firstStart, the check flags and oldLocation) lets later messages react to
 * earlier ones.
 */
using System;
using System.Runtime.InteropServices;
using System.Diagnostics.CodeAnalysis;

namespace ObroVik.IE
{
	internal class MainMenuMessageFilterHook: IDisposable
	{
		private bool disposed = false;
		/// <summary>
		/// The native hook calls this delegate, so msgProcHandle keeps it allocated from ConnectTo
		/// until Disconnect.
		/// </summary>
		public Win32.CallMsgFilter msgProc;
		private GCHandle msgProcHandle;
		/// <summary>
		/// A zero value means no hook is installed. ConnectTo and Disconnect use it as their guard.
		/// </summary>
		private int currentMsgHook = 0;
		public bool connected = false;

		public IntPtr hmenu = IntPtr.Zero;
		private IntPtr hwndMainMenu = IntPtr.Zero;
		
		private bool isSubMenu = false;

		/// <summary>
		/// The index of the toolbar button whose menu is open. The left and right searches start
		/// from it, and it is sent to the toolbar in the replace message.
		/// </summary>
		private int activeCommand = -1;

		private bool firstStart;

		/// <summary>
		/// Set to (-1, -1) on connect, so the first mouse move only records a position and cannot
		/// switch buttons.
		/// </summary>
		POINT oldLocation = new POINT();

		private Win32.Msg msgInfo;

		private bool checkSubMenuLeft = false;
		private bool checkSubMenuRight = false;

		private bool hotTrackEnabled = false;

		public MainMenuMessageFilterHook()
		{
			msgInfo = new Win32.Msg();
			msgInfo.pt = new POINT();
		}

		[SuppressMessage("Microsoft.Reliability", "CA2004:RemoveCallsToGCKeepAlive")]
		~MainMenuMessageFilterHook() 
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
			// Only explicit disposal unhooks. The disposed flag makes repeated Dispose calls do
			// nothing.
			if(disposing && !this.disposed) 
			{
				this.disposed = true;
				Disconnect();
			}
		}

		#region properties
		public int ActiveCommand
		{
			get
			{
				return this.activeCommand;
			}
			set
			{
				this.activeCommand = value;
			}
		}

		public bool HotTrackEnabled 
		{
			get 
			{
				return this.hotTrackEnabled;
			}
			set 
			{
				this.hotTrackEnabled = value;
			}
		}
		#endregion

		public void ConnectTo(IntPtr hmenu, IntPtr hwndMainMenu) 
		{
			// Does nothing while a hook is already installed, so a second call keeps the first
			// menu and window handles.
			if (this.currentMsgHook == 0) 
			{
				this.connected = true;
				this.hmenu = hmenu;
				this.hwndMainMenu = hwndMainMenu;

				oldLocation.x = -1;
				oldLocation.y = -1;
				
				msgProc = new Win32.CallMsgFilter(MsgHook);
				msgProcHandle = GCHandle.Alloc(msgProc);			
				currentMsgHook = Win32.SetWindowsHookEx(Win32.WH_MSGFILTER, msgProc, IntPtr.Zero, Win32.GetCurrentThreadId());
			}
		}

		private void Disconnect() 
		{
			if (this.currentMsgHook != 0) 
			{
				Win32.UnhookWindowsHookEx(currentMsgHook);
				if(msgProcHandle.IsAllocated)
					msgProcHandle.Free();
				currentMsgHook = 0;
			}
		}

		/// <summary>
		/// Walks from startIndex toward the end (forward) or toward zero (backward). It returns the
		/// first button that is not a separator, is enabled and is not hidden, or -1 if there is
		/// none. The backward walk ignores maxCount.
		/// </summary>
		private int FindSelectableButton(int startIndex, int maxCount, bool forward) 
		{
			Win32.TBBUTTON tb = new Win32.TBBUTTON();
			if (forward)
			{
				for(int i = startIndex; i < maxCount; i++)
				{
					Win32.SendMessage(this.hwndMainMenu, Win32.TB_GETBUTTON, (uint)i, ref tb);

					// Exclude separators, disabled items and hidden items.
					if (((tb.fsStyle & (int)Win32.TBStyles.BTNS_SEP) != (int)Win32.TBStyles.BTNS_SEP) &&
						((tb.fsState & (int)Win32.TBStyles.TBSTATE_ENABLED) == (int)Win32.TBStyles.TBSTATE_ENABLED) &&
						((tb.fsState & (int)Win32.TBStyles.TBSTATE_HIDDEN) != (int)Win32.TBStyles.TBSTATE_HIDDEN))
						return i;
				}
			}
			else
			{
				for(int i = startIndex; i >= 0; i--)
				{
					Win32.SendMessage(this.hwndMainMenu, Win32.TB_GETBUTTON, (uint)i, ref tb);

					// Exclude separators, disabled items and hidden items.
					if (((tb.fsStyle & (int)Win32.TBStyles.BTNS_SEP) != (int)Win32.TBStyles.BTNS_SEP) && 
						((tb.fsState & (int)Win32.TBStyles.TBSTATE_ENABLED) == (int)Win32.TBStyles.TBSTATE_ENABLED) && 
						((tb.fsState & (int)Win32.TBStyles.TBSTATE_HIDDEN) != (int)Win32.TBStyles.TBSTATE_HIDDEN))
						return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// Finds the nearest selectable button to the left, wrapping to the end. With 5 buttons and
		/// activeCommand 2, it tries 1 and 0, then 4 down to 0. If the wrap lands back on
		/// activeCommand, it returns -1, so the same menu is not reopened.
		/// </summary>
		private int GetNextButtonLeft() 
		{
			int newIndex = -1;
			// count of items
			int maxCount = Win32.SendMessage(this.hwndMainMenu, Win32.TB_BUTTONCOUNT, 0, 0);
			if (activeCommand == 0) 
			{
				if (maxCount > 1) 
				{
					int tmpIndex = FindSelectableButton(maxCount-1, maxCount, false);
					if (tmpIndex != activeCommand) 
						newIndex = tmpIndex;
				}
			}
			else
			{
				newIndex = FindSelectableButton(activeCommand-1, maxCount, false);
				if (newIndex == -1) 
				{
					int tmpIndex = FindSelectableButton(maxCount-1, maxCount, false);
					if (tmpIndex != activeCommand) 
						newIndex = tmpIndex;
				}
			}
			return newIndex;
		}

		/// <summary>
		/// The mirror image of GetNextButtonLeft. With 5 buttons and activeCommand 4, it searches
		/// from 0 upward. A result equal to activeCommand becomes -1.
		/// </summary>
		private int GetNextButtonRight() 
		{
			int newIndex = -1;
			// count of items
			int maxCount = Win32.SendMessage(this.hwndMainMenu, Win32.TB_BUTTONCOUNT, 0, 0);
			if (activeCommand == maxCount-1) 
			{
				if (maxCount > 1) 
				{
					int tmpIndex = FindSelectableButton(0, maxCount, true);
					if (tmpIndex != activeCommand) 
						newIndex = tmpIndex;
				}
			}
			else 
			{
				newIndex = FindSelectableButton(activeCommand+1, maxCount, true);
				if (newIndex == -1) 
				{
					int tmpIndex = FindSelectableButton(0, maxCount, true);
					if (tmpIndex != activeCommand) 
						newIndex = tmpIndex;
				}
			}
			return newIndex;
		}

		[SuppressMessage("Microsoft.Performance", "CA1806:DoNotIgnoreMethodResults", MessageId = "System.Runtime.InteropServices.Marshal.PtrToStructure(System.IntPtr,System.Type)")]
		[SuppressMessage("Microsoft.Reliability", "CA2001:AvoidCallingProblematicMethods", MessageId = "System.Runtime.InteropServices.Marshal.PtrToStructure(System.IntPtr,System.Object)")]
		public int MsgHook(int nCode, IntPtr wParam, IntPtr lParam) 
		{
			// Negative codes must go straight to the next hook without processing.
			if (nCode < 0) 
				return Win32.CallNextHookEx(currentMsgHook, nCode, wParam, lParam);
			
			switch (nCode) 
			{
				case Win32.MSGF_MENU:
				{
					Win32.Msg wMsg = new Win32.Msg();
					wMsg.pt = new POINT();
					// Copies the native MSG at lParam into wMsg so its fields can be read.
					Marshal.PtrToStructure(lParam, wMsg);
					switch (wMsg.message) 
					{
						case 11817: // start menu
							
							this.firstStart = true;
							Win32.PostMessage(hwndMainMenu, Win32.WM_KEYDOWN, (int)Win32.VIRTUALKEYS.VK_DOWN, 0); //operate with selection
							Win32.PostMessage(hwndMainMenu, Win32.WM_KEYUP, (int)Win32.VIRTUALKEYS.VK_DOWN, 0);
							// Posts a down-arrow press and release to the toolbar. It returns 1 so
							// the message counts as processed and is not passed on.
							return 1;

						case Win32.WM_MENUSELECT:
							// Each menu selection resets the state. The selection counts as a
							// submenu when its menu handle is not the main menu, or when the high
							// word of wParam has both bits 128 and 16 set.
							isSubMenu = false;
							firstStart = false;
							checkSubMenuLeft = false;
							checkSubMenuRight = false;
							if(((int)this.hmenu) != wMsg.lParam) 
								isSubMenu = true;
							if(((wMsg.wParam >> 16) & 128) == 128 && 
								((wMsg.wParam >> 16) & 16) == 16)
								isSubMenu = true;
							break;

						case Win32.WM_KEYUP:
							// The flags are set only by an arrow key pressed inside a submenu and
							// are cleared by any WM_MENUSELECT. If no selection happened before
							// the key was released, the key did not move within the submenu, so
							// the hook moves to the neighbouring top-level button.
							if (checkSubMenuLeft) 
							{
								int tmpIndex = GetNextButtonLeft();
								if (tmpIndex >= 0) 
								{
									this.hotTrackEnabled = true;
									Win32.PostMessage(hwndMainMenu, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
									Win32.PostMessage(hwndMainMenu, Win32.WM_ADWAT_CBNBUTTONREPLACEKEYDOWN, activeCommand, Win32.VK_LEFT);
									return 1;
								}
							}
							else if (checkSubMenuRight) 
							{
								int tmpIndex = GetNextButtonRight();
								if (tmpIndex >= 0) 
								{
									this.hotTrackEnabled = true;
									Win32.PostMessage(hwndMainMenu, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
									Win32.PostMessage(hwndMainMenu, Win32.WM_ADWAT_CBNBUTTONREPLACEKEYDOWN, activeCommand, Win32.VK_RIGHT);
									return 1;
								}
							}
							break;

						case Win32.WM_KEYDOWN:
							if (wMsg.wParam == Win32.VK_LEFT) //left button
							{
								if (!isSubMenu) 
								{
									int tmpIndex = GetNextButtonLeft();
									if (tmpIndex >= 0) 
									{
										this.hotTrackEnabled = true;
										Win32.PostMessage(hwndMainMenu, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
										Win32.PostMessage(hwndMainMenu, Win32.WM_ADWAT_CBNBUTTONREPLACEKEYDOWN, activeCommand, Win32.VK_LEFT);
										return 1;
									}
								}
								else 
								{
									// Inside a submenu, the arrow key first goes through the hook
									// chain. The following WM_KEYUP then decides whether to switch
									// buttons.
									int result = Win32.CallNextHookEx(currentMsgHook, nCode, wParam, lParam);
									checkSubMenuLeft = true;
									return result;
								}
							}
							else if (wMsg.wParam == Win32.VK_RIGHT) // right button
							{ 
								if (!isSubMenu) 
								{
									int tmpIndex = GetNextButtonRight();
									if (tmpIndex >= 0) 
									{
										this.hotTrackEnabled = true;
										Win32.PostMessage(hwndMainMenu, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
										Win32.PostMessage(hwndMainMenu, Win32.WM_ADWAT_CBNBUTTONREPLACEKEYDOWN, activeCommand, Win32.VK_RIGHT);
										return 1;
									}
								}
								else 
								{
									int result = Win32.CallNextHookEx(currentMsgHook, nCode, wParam, lParam);
									checkSubMenuRight = true;
									return result;
								}
							}
							break;

						case Win32.WM_LBUTTONUP:
							// Consumes the firstStart flag set at menu start and repeats the
							// down-arrow press and release once.
							if (firstStart) 
							{
								this.firstStart = false;
								Win32.PostMessage(hwndMainMenu, Win32.WM_KEYDOWN, (int)Win32.VIRTUALKEYS.VK_DOWN, 0); //operate with selection
								Win32.PostMessage(hwndMainMenu, Win32.WM_KEYUP, (int)Win32.VIRTUALKEYS.VK_DOWN, 0);
							}
							break;

						case Win32.WM_MOUSEMOVE:
						case Win32.WM_LBUTTONDOWN:
						{
							POINT pos = new POINT();
							// Screen coordinates come from lParam. The low word is sign-extended,
							// and the high word is taken by a shift without a mask. They are then
							// converted to toolbar client coordinates for TB_HITTEST.
							pos.x = unchecked((short)(wMsg.lParam & 0xFFFF));
							pos.y = wMsg.lParam >> 16;
							Win32.ScreenToClient(this.hwndMainMenu, ref pos);
							int curIndex = Win32.SendMessage(hwndMainMenu, Win32.TB_HITTEST, 0, ref pos);
							if (curIndex >= 0) 
							{
								if (wMsg.message == Win32.WM_MOUSEMOVE) 
								{
									// point changed
									if (oldLocation.x != pos.x || oldLocation.y != pos.y) 
									{
										// Switches only after an earlier position is known, the
										// pointer has moved, and it is over a different button.
										// Hidden state is not checked here, unlike in
										// FindSelectableButton.
										if (this.oldLocation.x != -1 && this.oldLocation.y != -1 && this.activeCommand != curIndex) 
										{
											Win32.TBBUTTON tb = new Win32.TBBUTTON();
											Win32.SendMessage(this.hwndMainMenu, Win32.TB_GETBUTTON, (uint)curIndex, ref tb);
											//skip separators and disabled buttons
											if (((tb.fsStyle & (int)Win32.TBStyles.BTNS_SEP) != (int)Win32.TBStyles.BTNS_SEP) &&
												((tb.fsState & (int)Win32.TBStyles.TBSTATE_ENABLED) == (int)Win32.TBStyles.TBSTATE_ENABLED))
											{
												hotTrackEnabled = true;
												Win32.PostMessage(this.hwndMainMenu, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
												Win32.PostMessage(this.hwndMainMenu, Win32.WM_ADWAT_CBNBUTTONREPLACEKEYDOWN, curIndex, 0);
												return 1;
											}
										}
									}
									oldLocation = pos;
								}
								else if (wMsg.message == Win32.WM_LBUTTONDOWN) 
								{
									// A press on the button whose menu is already open closes the
									// menu and swallows the click.
									if (activeCommand == curIndex) 
									{
										Win32.PostMessage(hwndMainMenu, (uint)Win32.Msgs.WM_CANCELMODE, 0, 0);
										return 1;
									}
								}
							}
							break;
						}
					}
					break;
				}
			}
			// All messages that are not consumed above continue to the next hook.
			return Win32.CallNextHookEx(currentMsgHook, nCode, wParam, lParam);
		}
	}
	
	
}
