/*
 * Adds tab switching, status bar access, cross-window messaging and the browser site lifecycle to
 * the module. SetSite with a site connects the module: it gets the browser and tab window,
 * registers this module per thread in CurrentInstance, finds the parent frame, native message
 * window and status bar, creates three retry timers and installs subclassing and hooks; SetSite
 * with null tears all of that down. DoTabChange tags the document title with the thread id and
 * asks hwndDirectUI to perform a tab message, and DoResetTabChangeRequest takes the reply, strips
 * the tag and raises onTabChanged, or arms a timer that reposts the request. Before each message
 * to hwndDirectUI, the code writes this module's native window handle at offset 4 of the
 * lpSubClassID block, because that block comes from a MainThreadWindows instance that other
 * modules on the same frame also use.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Text;
using System.Reflection;
using System.Collections.Generic;
using Win32 = ObroVik.MSO.Win32;

namespace ObroVik.IE
{
	/// <summary>
	/// Enables you to create functionality within an IE BandObject (also referred to a an IE Toolbar 
	/// or Explorer Bar extension) that integrates it closely with IE so that it behaves much like native code extensions.
	/// </summary>
	public partial class ADXIEModule: Component, IObjectWithSite, ADXIEWebBrowserEvents_Event
	{
		/// <summary>
		/// Message numbers used below: the Tab* values go to hwndDirectUI, except TabSetAtom, which
		/// is sent to hwndParent, and TabConnect and TabDisconnect, which travel as the dwData of
		/// WM_COPYDATA. QuickTab* and CheckTabChanged are posted to this module's own native
		/// window.
		/// </summary>
		private const uint TabChangeRequestMessage = 11792;
		private const uint TabPrevMessage = 11790;
		private const uint TabNextMessage = 11789;
		private const uint TabActivateMessage = 11783;
		private const uint TabFirstMessage = 11787;
		private const uint TabLastMessage = 11788;
		private const int QuickTabFirstMessage = 11794;
		private const int QuickTabLastMessage = 11795;
		private const uint CheckTabChangedMessage = 11782;
		private const uint TabSetAtomMessage = 11821;
		private const uint TabConnectMessage = 11822;
		private const uint TabDisconnectMessage = 11823;
		/// <summary>
		/// Status bar message numbers for reading a part's text length and text; GetStatusText is
		/// the only user.
		/// </summary>
		private const uint StatusBarGetTextLengthW = 1036;
		private const uint StatusBarGetTextW = 1037;

		/// <summary>
		/// Reads a fresh document, makes its title identifiable by appending the thread id, raises
		/// onTabChanging, then sends the given message to hwndDirectUI with a UTF-16 copy of the
		/// title as wParam. The unmanaged title buffer is not freed here; DoResetTabChangeRequest
		/// frees the lpszStr it receives with FreeHGlobal. Exceptions other than those caught
		/// inline propagate, but the finally block still releases the document.
		/// </summary>
		internal void DoTabChange(uint message)
		{
			try
			{
				// Drops any document reference left by an earlier call, so only one wrapper is
				// held at a time.
				if (htmlDocObj != null)
				{
					Marshal.ReleaseComObject(htmlDocObj);
					htmlDocObj = null;
				}
				if (ieObj != null)
				{
					// Late-bound read of the browser's Document property through reflection on the
					// COM object.
					htmlDocObj = this.ieObj.GetType().InvokeMember(
						"Document", BindingFlags.GetProperty, null, this.ieObj, null); 
				}
				// Without both a document and a native window nothing is sent; the finally block
				// still releases the document.
				if(htmlDocObj != null && nativeWindow != null)
				{
					IntPtr titleRes = IntPtr.Zero;
					string curTitle = string.Empty; 
					string tabTitle = string.Empty; 
					string threadNum = string.Empty;

					// A failed title read is ignored; curTitle stays empty and the empty-title
					// branch runs.
					try{curTitle = Convert.ToString(htmlDocObj.GetType().InvokeMember(
						"title", BindingFlags.GetProperty, null, htmlDocObj, null)); 
					}catch{}

					// The window text is read into a buffer of up to 32768 characters.
					StringBuilder wndname =  new StringBuilder(32768);
					Win32.GetWindowText(hwndTabWindow, wndname , 32768);
					tabTitle = wndname.ToString();

                    // Strips the frame suffix, e.g. "News - Windows Internet Explorer" becomes
                    // "News"; index must be above 0, so text that starts with the suffix is kept
                    // whole.
                    int index = Globals.IndexOfOBDELIXString(tabTitle, " - Windows Internet Explorer");

                    if(index > 0)
						tabTitle = tabTitle.Substring(0, index); 

                    // For currentThread 4321 this gives " [4321]", the tag that
                    // DoResetTabChangeRequest searches for and strips.
                    threadNum = " [" + currentThread.ToString() + "]";

					// With no document title, the window text becomes the base: "News" is tried as
					// "News [4321]".
					if(curTitle == string.Empty ||
						(curTitle == null))
					{
						curTitle = tabTitle;
						tabTitle = curTitle + threadNum;
                        
                        // The title is written and read back; if the document did not keep exactly
                        // the tagged value, or either call throws, the untagged title is sent
                        // instead.
                        try
                        {
                            htmlDocObj.GetType().InvokeMember(
                                "title", BindingFlags.SetProperty, null, htmlDocObj, new object[] { tabTitle });
                            string nextTitle = Convert.ToString(htmlDocObj.GetType().InvokeMember(
                                "title", BindingFlags.GetProperty, null, htmlDocObj, null));
                            if (!Globals.CompareOBDELIXStrings(nextTitle, tabTitle))
                                tabTitle = curTitle;
                        }
                        catch
                        {
                            tabTitle = curTitle;
                        }

						// Unmanaged UTF-16 copy passed as wParam of the tab message.
						titleRes = Marshal.StringToHGlobalUni(tabTitle);

						// Handler exceptions are routed to DoError, so a faulty handler cannot
						// stop the request.
						if(onTabChanging != null)
						{
							try
							{
								onTabChanging(this);
							}
							catch(Exception ex)
							{
								this.DoError(this, ADXIEExternalException.Wrap(ex));
							}
						}

						// set tabTitle
						Marshal.WriteInt32(new IntPtr(lpSubClassID.ToInt32() + 4), nativeWindow.Handle.ToInt32());
						// The write above stamps this module's native handle into the block. The
						// change request then goes out, followed by the tab message carrying the
						// title; both are synchronous sends, so they are handled in this order.
						Win32.SendMessage(hwndDirectUI, TabChangeRequestMessage, 0,
							lpSubClassID.ToInt32());

						Win32.SendMessage(hwndDirectUI, message, titleRes.ToInt32(), lpSubClassID.ToInt32());
					}
					else
					{
                        // The tag is applied only when the window text already equals the document
                        // title; otherwise the window text goes out unchanged, e.g. text "Loading"
                        // with title "News" sends "Loading".
                        if (Globals.CompareOBDELIXStrings(tabTitle, curTitle))
						{
							tabTitle = curTitle + threadNum;

							try
							{
								htmlDocObj.GetType().InvokeMember(
									"title", BindingFlags.SetProperty, null, htmlDocObj, new object[] { tabTitle });
								string nextTitle = Convert.ToString(htmlDocObj.GetType().InvokeMember(
									"title", BindingFlags.GetProperty, null, htmlDocObj, null)); 
								if(!Globals.CompareOBDELIXStrings(nextTitle, tabTitle))
									tabTitle = curTitle;
							}
							catch
							{
								tabTitle = curTitle;
							}
						}

						titleRes = Marshal.StringToHGlobalUni(tabTitle);

						if(onTabChanging != null)
						{
							try
							{
								onTabChanging(this);
							}
							catch(Exception ex)
							{
								this.DoError(this, ADXIEExternalException.Wrap(ex));
							}
						}

						// set tabTitle
						Marshal.WriteInt32(new IntPtr(lpSubClassID.ToInt32() + 4), nativeWindow.Handle.ToInt32());
						Win32.SendMessage(hwndDirectUI, TabChangeRequestMessage, 0,
							lpSubClassID.ToInt32());

						Win32.SendMessage(hwndDirectUI, message, titleRes.ToInt32(), lpSubClassID.ToInt32());
					}
				}
			}
			finally
			{
				// Runs on every exit path, so no document wrapper outlives the call.
				if (htmlDocObj != null)
				{
					Marshal.ReleaseComObject(htmlDocObj);
					htmlDocObj = null;
				}
			}
		}

		/// <summary>
		/// Handles the reply to a tab request. retVal 1 or -1 means it finished: the returned title
		/// is cleaned of the thread tag and written back to the document, then onTabChanged gets
		/// true for 1 and false for -1. Any other retVal re-arms the timer for the given message,
		/// and that timer reposts the same string pointer after its interval.
		/// </summary>
		internal void DoResetTabChangeRequest(uint message, IntPtr lpszStr, int retVal)
		{
			string title = string.Empty;
			if( (retVal == 1) || (retVal == -1) )
			{
				if(lpszStr != IntPtr.Zero)
				{
					try
					{
						title = Marshal.PtrToStringUni(lpszStr);
						string threadNum = " [" + currentThread.ToString() + "]";
						// Index 0 means the string is only the tag, e.g. " [4321]", which becomes
						// empty; "News [4321]" becomes "News"; -1 leaves the title unchanged.
						int index = Globals.IndexOfOBDELIXString(title, threadNum);
						if(index == 0)
							title = string.Empty;
						else if(index > 0)
							title = title.Substring(0, index);

						// Failures writing the title back are swallowed; the document is released
						// in the finally block.
						try
						{
							if (htmlDocObj != null)
							{
								Marshal.ReleaseComObject(htmlDocObj);
								htmlDocObj = null;
							}
							if (ieObj != null)
							{
								htmlDocObj = this.ieObj.GetType().InvokeMember(
									"Document", BindingFlags.GetProperty, null, this.ieObj, null); 
							}
							if(htmlDocObj != null)
							{
								htmlDocObj.GetType().InvokeMember(
									"title", BindingFlags.SetProperty, null, htmlDocObj, new object[] { title });
							}
						}
						catch{}
						finally
						{
							if (htmlDocObj != null)
							{
								Marshal.ReleaseComObject(htmlDocObj);
								htmlDocObj = null;
							}
						}

						if(onTabChanged != null)
						{
							try
							{
								onTabChanged(this, retVal == 1);
							}
							catch(Exception ex)
							{
								this.DoError(this, ADXIEExternalException.Wrap(ex));
							}
						}
					}
					finally
					{
						// In the finished path the string is freed here even if the steps above
						// throw.
						Marshal.FreeHGlobal(lpszStr);
					}
				}
			}
			else
			{
				// Retry path: the pointer is handed to the matching timer instead of being freed.
				// Only these three messages are retried; e.g. TabNextMessage with retVal 0 arms
				// tmNext.
				switch(message)
				{
					case TabPrevMessage:
					{
						tmPrev.lpData1 = lpszStr;
						tmPrev.Enabled = true;
						break;
					}
					case TabNextMessage:
					{
						tmNext.lpData1 = lpszStr;
						tmNext.Enabled = true;
						break;
					}
					case TabActivateMessage:
					{
						tmActivate.lpData1 = lpszStr;
						tmActivate.Enabled = true;
						break;
					}
				}
			}
		}
		
		/// <summary>
		/// Disables itself first so it fires once per arming, restamps the handle at offset 4 and
		/// posts the saved pointer back to hwndDirectUI. The post is asynchronous, unlike the sends
		/// in DoTabChange.
		/// </summary>
		private void OnTimedEventPrev(Object source, System.Timers.ElapsedEventArgs e)
		{
			tmPrev.Enabled = false;
			if(nativeWindow != null)
			{
				Marshal.WriteInt32(new IntPtr(lpSubClassID.ToInt32() + 4), nativeWindow.Handle.ToInt32());
				Win32.PostMessage(hwndDirectUI, TabPrevMessage,
					(source as MyTimer).lpData1, lpSubClassID);
			}
		}

		/// <summary>
		/// Same steps as OnTimedEventPrev, using TabNextMessage and tmNext.
		/// </summary>
		private void OnTimedEventNext(Object source, System.Timers.ElapsedEventArgs e)
		{
			tmNext.Enabled = false;
			if(nativeWindow != null)
			{
				Marshal.WriteInt32(new IntPtr(lpSubClassID.ToInt32() + 4), nativeWindow.Handle.ToInt32());
				Win32.PostMessage(hwndDirectUI, TabNextMessage,
					(source as MyTimer).lpData1, lpSubClassID);
			}
		}

		/// <summary>
		/// Same steps as OnTimedEventPrev, using TabActivateMessage and tmActivate.
		/// </summary>
		private void OnTimedEventActivate(Object source, System.Timers.ElapsedEventArgs e)
		{
			tmActivate.Enabled = false;
			if(nativeWindow != null)
			{
				Marshal.WriteInt32(new IntPtr(lpSubClassID.ToInt32() + 4), nativeWindow.Handle.ToInt32());
				Win32.PostMessage(hwndDirectUI, TabActivateMessage,
					(source as MyTimer).lpData1, lpSubClassID);
			}
		}
		
		/// <summary>
		/// Does not switch tabs itself: it posts QuickTabFirstMessage to this module's native
		/// window. This happens only when tabbed browsing and quick tabs are both enabled, and
		/// SendMessage skips the post while nativeWindow is null.
		/// </summary>
		public void TabFirst()
		{
			lock(this)
			{
				if(this.IsTabbedBrowsingEnabled() && this.IsQuickTabsEnabled())
				{
					this.SendMessage(QuickTabFirstMessage, IntPtr.Zero, IntPtr.Zero);
				}
			}
		}

		/// <summary>
		/// Raises onTabChanging, stamps the handle, sends TabFirstMessage synchronously to
		/// hwndDirectUI, then reports onTabChanged with true whatever the send returned.
		/// </summary>
		internal void DoTabFirst()
		{
			if(nativeWindow != null)
			{
				if(onTabChanging != null)
				{
					try
					{
						onTabChanging(this);
					}
					catch(Exception ex)
					{
						this.DoError(this, ADXIEExternalException.Wrap(ex));
					}
				}
					
				Marshal.WriteInt32(new IntPtr(lpSubClassID.ToInt32() + 4), nativeWindow.Handle.ToInt32());
				Win32.SendMessage(hwndDirectUI, TabFirstMessage, 0,
					lpSubClassID.ToInt32());
				if(onTabChanged != null)
				{
					try
					{
						onTabChanged(this, true);
					}
					catch(Exception ex)
					{
						this.DoError(this, ADXIEExternalException.Wrap(ex));
					}
				}
			}
		}

		/// <summary>
		/// Same gating as TabFirst, posting QuickTabLastMessage.
		/// </summary>
		public void TabLast()
		{
			lock(this)
			{
				if(this.IsTabbedBrowsingEnabled() && this.IsQuickTabsEnabled())
				{
					this.SendMessage(QuickTabLastMessage, IntPtr.Zero, IntPtr.Zero);
				}
			}
		}

		/// <summary>
		/// Same event sequence as DoTabFirst with TabLastMessage. Unlike DoTabFirst, it neither
		/// checks nativeWindow nor writes the handle at offset 4 of lpSubClassID before sending.
		/// </summary>
		internal void DoTabLast()
		{
			if(onTabChanging != null)
			{
				try
				{
					onTabChanging(this);
				}
				catch(Exception ex)
				{
					this.DoError(this, ADXIEExternalException.Wrap(ex));
				}
			}
			Win32.SendMessage(hwndDirectUI, TabLastMessage, 0,
				lpSubClassID.ToInt32());
			if(onTabChanged != null)
			{
				try
				{
					onTabChanged(this, true);
				}
				catch(Exception ex)
				{
					this.DoError(this, ADXIEExternalException.Wrap(ex));
				}
			}
		}

		/// <summary>
		/// Despite its name, this posts asynchronously to this module's own native window and
		/// returns before the message is handled; it does nothing while nativeWindow is null.
		/// </summary>
		public void SendMessage(int message, IntPtr wParam, IntPtr lParam)
		{
			lock(this)
			{
				if(nativeWindow != null)
				{
					Win32.PostMessage(nativeWindow.Handle, (uint)message, wParam, lParam);
				}
			}
		}

		/// <summary>
		/// Sends a message to a particular Native window within the current MSIE process (if it exists) and 
		/// returns immediately.
		/// </summary>
		/// <param name="nativeHandle">The native window to which the message is to be sent.
		///  Passing it HWND_BROADCAST as the hWnd parameter causes the message to be sent to all top-level windows in the system, including disabled or invisible unowned windows, overlapped windows, and pop-up windows; but the message is not sent to child windows.
		/// </param>
		/// <param name="message"></param>
		/// <param name="wParam"></param>
		/// <param name="lParam"></param>
		public void SendMessageToInstance(IntPtr nativeHandle, int message, IntPtr wParam, IntPtr lParam)
		{
			// Posted, not sent, so this returns at once; the handle is passed through without any
			// check.
			lock(this)
			{
				Win32.PostMessage(nativeHandle, (uint)message, wParam, lParam);
			}
		}

		/// <summary>
		/// Sends a message to all Native windows within all MSIE processes.
		/// </summary>
		/// <param name="message"></param>
		/// <param name="wParam"></param>
		/// <param name="lParam"></param>
		public void SendMessageToAll(int message, IntPtr wParam, IntPtr lParam)
		{
			// Collects handles through FindWindow keyed by this type's full name, the same string
			// given to InternalMessaging when each native window is created, and posts the message
			// to every handle found.
			FindWindow fw;
			lock(this)
			{
				fw = new FindWindow(IntPtr.Zero, 0, null, this.GetType().FullName);
				if(fw.Handles.Count > 0)
				{
					foreach(IntPtr ptr in fw.Handles)
					{
						Win32.PostMessage(ptr, (uint)message, wParam, lParam);
					}
				}
			}
		}

		/// <summary>
		/// Returns array of IE windows handles filtered by Native Windows Filter.
		/// </summary>
		/// <param name="filter"></param>
		/// <returns></returns>
		public IntPtr[] FindNativeWindows(ADXIENativeWindowsFilter filter)
		{
			lock(this)
			{
				// Every filter returns an empty array when nothing matches, and an unknown filter
				// does too.
				switch(filter)
				{
					case ADXIENativeWindowsFilter.nwfAll:
						// Same lookup as SendMessageToAll, copied into an array.
						FindWindow fw = new FindWindow(IntPtr.Zero, 0, null, this.GetType().FullName);
						if(fw.Handles.Count > 0)
						{
							IntPtr[] res = new IntPtr[fw.Handles.Count];
							fw.Handles.CopyTo(res);
							return res;
						}
						break;
					case ADXIENativeWindowsFilter.nwfProcess:
						// One entry per registered module, in CurrentInstance's value order; a
						// module without a native window contributes IntPtr.Zero, so the array
						// length always equals Count.
						lock(ADXIEModule.CurrentInstance)
						{
							IntPtr[] res1 = new IntPtr[CurrentInstance.Count];
							for(int i = 0; i < CurrentInstance.Count; i++)
							{
								ADXIEModule m = CurrentInstance.GetValueList()[i] as ADXIEModule;
								res1[i] = m.nativeWindow != null ? m.nativeWindow.Handle : IntPtr.Zero;
							}
							return res1;
						}
					case ADXIENativeWindowsFilter.nwfMainWindow:
						// Keeps only modules that share this module's hwndParent, i.e. tabs in the
						// same frame window; a match without a native window still adds
						// IntPtr.Zero.
						lock(ADXIEModule.CurrentInstance)
						{
							ArrayList list = new ArrayList();
							for(int i = 0; i < CurrentInstance.Count; i++)
							{
								ADXIEModule m = CurrentInstance.GetValueList()[i] as ADXIEModule;
								if(m.hwndParent.Equals(this.hwndParent))
									list.Add(m.nativeWindow != null ? m.nativeWindow.Handle : IntPtr.Zero);
							}
							if(list.Count > 0)
							{
								IntPtr[] res2 = new IntPtr[list.Count];
								list.CopyTo(res2);
								return res2;
							}
						}
						break;
				}
			}
			return new IntPtr[]{};
		}

		/// <summary>
		/// Text longer than 127 characters is cut, e.g. 200 characters keep the first 127. The part
		/// index is 0 when SB_GETUNICODEFORMAT returns 0 and 255 otherwise. The unmanaged copy is
		/// freed after the synchronous send.
		/// </summary>
		public void ChangeStatusText(string text)
		{
			lock(this)
			{
				if(hwndStatusBar != IntPtr.Zero)
				{
					if(text.Length > 127)
						text = text.Substring(0, 127);
					IntPtr pText = Marshal.StringToHGlobalUni(text);
					try
					{
						int ret = Win32.SendMessage(hwndStatusBar, (uint)MSO.OBDELIXConst.SB_GETUNICODEFORMAT, 0, 0);
						if(ret == 0)
							Win32.SendMessage(hwndStatusBar, (uint)MSO.OBDELIXConst.SB_SETTEXTW, 0, pText.ToInt32());
						else
							Win32.SendMessage(hwndStatusBar, (uint)MSO.OBDELIXConst.SB_SETTEXTW, 255, pText.ToInt32());
					}
					finally
					{
						Marshal.FreeHGlobal(pText);
					}
				}
			}
		}

		/// <summary>
		/// Picks the part index the same way as ChangeStatusText and takes the low word of the
		/// length reply. It then allocates (length + 1) * 2 bytes, e.g. 10 characters give 22
		/// bytes, room for the terminator. It returns an empty string when there is no status bar,
		/// the length is 0 or the text read returns 0.
		/// </summary>
		public string GetStatusText()
		{
			lock(this)
			{
				if(hwndStatusBar != IntPtr.Zero)
				{
					int uFlag;
					int ret = Win32.SendMessage(hwndStatusBar, (uint)MSO.OBDELIXConst.SB_GETUNICODEFORMAT, 0, 0);
					if(ret == 0)
						uFlag = 0;
					else
						uFlag = 255;
					ret = Win32.SendMessage(hwndStatusBar, StatusBarGetTextLengthW, uFlag, 0);
					ret = ret & 0xffff;
					if(ret > 0)
					{
						IntPtr ptr = IntPtr.Zero;
						try
						{
							ptr = Marshal.AllocHGlobal((ret + 1) * 2);
							ret = Win32.SendMessage(hwndStatusBar, StatusBarGetTextW, uFlag, ptr.ToInt32());
							ret = ret & 0xffff;
							if(ret > 0)
							{
								return Marshal.PtrToStringAuto(ptr);
							}
						}
						finally
						{
							if(ptr != IntPtr.Zero)
								Marshal.FreeHGlobal(ptr);
						}
					}
				}
				return string.Empty;
			}
		}

		/// <summary>
		/// SetSite uses this to find components to take over from a replaced module; returning null
		/// means nothing is taken over.
		/// </summary>
		public virtual IContainer GetContainer()
		{
			return null; 
		}

		/// <summary>
		/// Initializes the some of the fields required for Multi-Process support.
		/// </summary>
		/// <param name="atomId"></param>
		public void InitializeModule(int atomId)
		{
			// A nonzero atomId is one of the two conditions for multi-process mode and is sent to
			// the frame. SetSite reads it, so it must be set before the site arrives to change the
			// connect path.
			this.atomId = atomId;
		}

		/// <summary>
		/// A null site tears the module down and any other site connects it; the whole body holds
		/// the CurrentInstance lock.
		/// </summary>
		void IObjectWithSite.SetSite(object site)
		{
			lock(ADXIEModule.CurrentInstance)
			{
				// Teardown order: unhook document events, raise onDisconnect, notify the frame or
				// the shared main-window context, release the COM references, then force a
				// collection.
				if (site == null)
				{
					if(htmlEvents != null)
						htmlEvents.Disconnect();

					if(onDisconnect != null)
					{
						try
						{
							onDisconnect(this, EventArgs.Empty);
						}
						catch(Exception ex)
						{
							this.DoError(this, ADXIEExternalException.Wrap(ex));
						}
					}

					// In multi-process mode the frame learns of the disconnect through WM_COPYDATA
					// carrying the native and tab handles.
					if(this.IsMultiProcessMode())
					{
						Win32.MESSAGEDATAREC data = new Win32.MESSAGEDATAREC();
						data.nativeHWnd = (uint)this.nativeWindow.Handle.ToInt32();
						data.tabHWnd = (uint)hwndTabWindow.ToInt32();
						this.SendMessageToIEFrame(TabDisconnectMessage, data);
					}
					else
					{
						// In-process, only the last registered module (Count == 1) disconnects the
						// MainThreadWindows context for this parent; re-entering the same lock is
						// allowed.
						lock(ADXIEModule.CurrentInstance)
						{
							if(ADXIEModule.CurrentInstance.Count == 1)
							{
								lock(MainThreadWindows.CurrentInstance)
								{
									MainThreadWindows instance = 
										MainThreadWindows.CurrentInstance[hwndParent.ToInt32()] as MainThreadWindows;
									if(instance != null)
										lock(instance)
										{
											instance.DisconnectContext();
										}
								}
							}
						}
					}
					
					if (BandObjectSite != null)
					{
						Marshal.ReleaseComObject(BandObjectSite);
						BandObjectSite = null;
					}
					if (htmlDocObj != null)
					{
						Marshal.ReleaseComObject(htmlDocObj);
						htmlDocObj = null;
					}
					if (ieObj != null)
					{
						Marshal.ReleaseComObject(ieObj);
						ieObj = null;
					}
					// Forces finalization of wrappers no longer referenced, so COM objects are let
					// go before SetSite returns.
					GC.Collect();
					GC.WaitForPendingFinalizers();
				}
				else
				{
					// A site that is not an IServiceProviderCOM leaves the module unconnected.
					BandObjectSite = site as IServiceProviderCOM;
					if(BandObjectSite != null)
					{
						Guid gSID = ExplorerGUIDs.IID_IWebBrowserApp;
						Guid gIID = ExplorerGUIDs.IID_IUnknown;

						//service of type IWebBrowserApp
						object ppvObject = null;
						// Asks the site for the browser service, then for the shell browser's
						// IOleWindow to get the tab window handle. Any COMException in this block
						// is swallowed, abandoning the remaining steps and keeping whatever state
						// was already set.
						try
						{
							BandObjectSite.QueryService(ref gSID, ref gIID, out ppvObject);
							if(ppvObject != null)
							{
								ieObj = ppvObject;
								ppvObject = null;
								gSID = ExplorerGUIDs.IID_IShellBrowser;
								gIID = ExplorerGUIDs.IID_IOleWindow;
								BandObjectSite.QueryService(ref gSID, ref gIID, out ppvObject);
								if(ppvObject != null)
								{
									IOleWindow wnd = ppvObject as IOleWindow;
                                    wnd.GetWindow(out hwndTabWindow);
									Marshal.ReleaseComObject(ppvObject);
								}

                                StringBuilder cname = new StringBuilder(256);
                                Win32.GetClassName(hwndTabWindow, cname, cname.Capacity);

                                // For a tab window of class "Shell Embedding", both references are
                                // released and the module returns, unconnected and not registered.
                                if (Globals.CompareOBDELIXStrings(cname.ToString(), "Shell Embedding"))
                                {
                                    if (BandObjectSite != null)
                                    {
                                        Marshal.ReleaseComObject(BandObjectSite);
                                        BandObjectSite = null;
                                    }
                                    if (ieObj != null)
                                    {
                                        Marshal.ReleaseComObject(ieObj);
                                        ieObj = null;
                                    }
                   
                                    return;
                                }

                                this.connected = true;

								// One module per thread is kept. If another module is already
								// registered for this thread, its bars, toolbars and command bars
								// are handed to this module's components, then it is disposed and
								// replaced; the finally block does the replacement even if the
								// handover throws.
								if (!ADXIEModule.CurrentInstance.Contains(this.currentThread))
								{
									ADXIEModule.CurrentInstance[this.currentThread] = this;
								}
								else
								{
									ADXIEModule m = ADXIEModule.CurrentInstance[this.currentThread] as ADXIEModule;
									if(this.Equals(m))
                                    {
                                        // OK
                                    }
                                    else
									{
										try
										{
											IContainer container = this.GetContainer();
											if(container != null &&
												container.Components.Count > 0)
											{
												foreach(IComponent comp in container.Components)
												{
													if(comp is ADXIEBarItem)
													{
														ADXIEBarItem item = comp as ADXIEBarItem;
														// Bars and toolbars are matched by type; one with no
														// match is left as is.
														int index = m.Bars.IndexOf(item.BarType);
														if(index >= 0)
														{
															item.SetBarObj(m.Bars[index].BarObj);
														}
                                                    }
													else if(comp is ADXIEToolBarItem)
													{
														ADXIEToolBarItem item = comp as ADXIEToolBarItem;
														int index = m.ToolBars.IndexOf(item.ToolBarType);
														if(index >= 0)
														{
															item.SetToolBarObj(m.ToolBars[index].ToolBarObj);
														}
                                                    }
													else if(comp is ADXIECommandBar)
													{
														ADXIECommandBar cmd = comp as ADXIECommandBar;
														// The old command bar's window and dispatch object
														// are reused. Controls are matched by position, so
														// oldBar.Controls needs at least as many entries as
														// cmd.Controls.
														this.cmbByTag[cmd.CommandBarTag] = cmd;
														ADXIECommandBar oldBar = m.FindCommandBarByTag(cmd.CommandBarTag);
														if(oldBar != null)
														{
															cmd.IEModule = this;
															cmd.SetHandle(oldBar.Handle.ToInt32(), oldBar.PDisp);
															for(int i = 0; i < cmd.Controls.Count; i++)
															{
																ADXIECommandBarControl ct = cmd.Controls[i];
																ct.IEModule = this;
																ct.SetId(oldBar.PDisp, oldBar.Controls[i].Id, cmd);
																if(ct is ADXIECommandBarAdvancedControl)
																{
																	ADXIECommandBarAdvancedControl ctrl = ct as ADXIECommandBarAdvancedControl;
																	if(ctrl.Control != null)
																	{
																		// Left comes from the bar's GetButtonLeft for the
																		// control's id, and Top centres the control
																		// vertically, e.g. bar height 26 and control height
																		// 20 give (26 - 20 + 1) / 2 = 3; the control is then
																		// made a child of the bar and shown without
																		// activation.
																		ctrl.Control.Left = Convert.ToInt32(cmd.PDisp.GetType().InvokeMember(
																			"GetButtonLeft", BindingFlags.InvokeMethod, null, cmd.PDisp, 
																			new object[] {ctrl.Id} ));
																		ctrl.Control.Top = (cmd.Height - ctrl.Control.Height + 1) / 2;
																		Win32.SetWindowLong(ctrl.Control.Handle, Win32.GWL_STYLE,
																			Win32.GetWindowLong(ctrl.Control.Handle, Win32.GWL_STYLE) | Win32.WS_CHILD);
																		Win32.SetParent(ctrl.Control.Handle, cmd.Handle);
																		Win32.ShowWindow(ctrl.Control.Handle, Win32.SW_SHOWNOACTIVATE);
																	}
																}
                                                            }
														}
													}
                                                }
											}
										}
										finally
										{
											m.Dispose();
											ADXIEModule.CurrentInstance[this.currentThread] = this;
										}
									}
								}

								this.InitEvents(this.ieObj);
								
                                // Version 7 and up take the tab window's parent as the frame,
                                // version 8 goes one more level up, and anything else, including
                                // an unreadable 0, uses the tab window itself.
                                ieVersion = CheckIEVersion();
								if (ieVersion >= 7)
                                    hwndParent = Win32.GetParent(hwndTabWindow);
                                else
                                    hwndParent = hwndTabWindow;

                                if (ieVersion == 8)
                                    hwndParent = Win32.GetParent(hwndParent);

								// Native window
								this.nativeWindow = new InternalMessaging(this.GetType().FullName, this);

								// Status bar
								Win32.EnumChildWindows(hwndTabWindow, new Win32.EnumWindowsCallback(delegate(IntPtr hWndEnum, IntPtr param)
								{
									// Stores the first child of class msctls_statusbar32 and
									// returns false to stop the enumeration; if none is found,
									// hwndStatusBar is not assigned here.
									cname = new StringBuilder(256);
									Win32.GetClassName(hWndEnum, cname, cname.Capacity);
									if (Globals.CompareOBDELIXStrings(cname.ToString(), "msctls_statusbar32"))
									{
										hwndStatusBar = hWndEnum;
										return false;
									}
									return true;
								}), IntPtr.Zero);

								if(this.onConnect != null)
								{
									try
									{
										this.onConnect(this, this.currentThread);
									}
									catch(Exception ex)
									{
										this.DoError(this, ADXIEExternalException.Wrap(ex));
									}
								}

								// Three disabled timers, 100 ms each, that DoResetTabChangeRequest
								// arms to retry a tab request.
								tmPrev = new MyTimer();
								tmPrev.Interval = 100;
								tmPrev.Enabled = false;
								tmPrev.Elapsed += new System.Timers.ElapsedEventHandler(OnTimedEventPrev);

								tmNext = new MyTimer();
								tmNext.Interval = 100;
								tmNext.Enabled = false;
								tmNext.Elapsed += new System.Timers.ElapsedEventHandler(OnTimedEventNext);

								tmActivate = new MyTimer();
								tmActivate.Interval = 100;
								tmActivate.Enabled = false;
								tmActivate.Elapsed += new System.Timers.ElapsedEventHandler(OnTimedEventActivate);

								// Both ids are reset, then filled from the frame and tab windows;
								// differing ids plus a nonzero atomId mean multi-process mode.
								this.mainProcessId = 0;
								this.tabProcessId = 0;
								Win32.GetWindowThreadProcessId(this.hwndParent, ref this.mainProcessId);
								Win32.GetWindowThreadProcessId(this.hwndTabWindow, ref this.tabProcessId);

								// In-process on version 7 and up, one MainThreadWindows per frame
								// handle is created on first use. Its connection supplies
								// hwndDirectUI, and its lpSubClassID block is shared by every
								// module on that frame.
								if(ieVersion >= 7 && !this.IsMultiProcessMode())
								{
									lock(MainThreadWindows.CurrentInstance)
									{
										MainThreadWindows instance = 
											MainThreadWindows.CurrentInstance[hwndParent.ToInt32()] as MainThreadWindows;
										if(instance == null)
										{
											MainThreadWindows.CurrentInstance[hwndParent.ToInt32()] = new MainThreadWindows();
										}

										instance = 
											MainThreadWindows.CurrentInstance[hwndParent.ToInt32()] as MainThreadWindows;
										if(instance != null)
											lock(instance)
											{
												ADXIECommands cmd = this.FindCommands();
												this.hwndDirectUI = instance.ConnectToMainWindow(hwndParent, 
													this.nativeWindow.Handle.ToInt32(),
													this.IsTabbedBrowsingEnabled(), this.IsQuickTabsEnabled(),
													this.handleShortcuts, cmd != null, ieVersion);
												this.lpSubClassID = instance.lpSubClassID;
												if(cmd != null)
													cmd.InitializeCommands(this, instance.hwndCommands);
											}
									}
								}

								this.mainMenuSubClass = new MainMenuSubClass(this);
								this.mainMenuSubClass.ConnectTo(this.hwndParent, this.hwndTabWindow, 
									this.FindMainMenu(), ieVersion);

                                // On version 8 and up a WH_CALLWNDPROC hook is set on this thread.
                                // The delegate is kept in a field and pinned by a GCHandle, so it
                                // is not collected while native code holds its pointer.
                                if (ieVersion >= 8)
                                {
                                    // Hook to IE server
                                    ieServerHookProc = new Win32.CallWndHookProc(this.IEServerHookProc);
                                    ieServerProcHandle = GCHandle.Alloc(ieServerHookProc);
                                    ieServerHook = Win32.SetWindowsHookEx(Win32.WH_CALLWNDPROC, ieServerHookProc,
                                        IntPtr.Zero, this.currentThread);
                                }

								// The keyboard hook and async callback are installed only when
								// handleShortcuts is set, kept alive the same way.
								if(this.handleShortcuts)
								{
									// WH_KEYBOARD hook proc
									this.keyboardProc1 = new Win32.KeyboardHookProc(this.GetMsgProc1);
									this.keyboardProcHandle1 = GCHandle.Alloc(this.keyboardProc1);
									this.sendAsyncProc = new Win32.SendAsyncProc(this.SendAsyncProcHandler);
									this.sendAsyncProcHandle = GCHandle.Alloc(this.sendAsyncProc);
									this.currentWndHook = Win32.SetWindowsHookEx(Win32.WH_KEYBOARD, keyboardProc1,
										IntPtr.Zero, this.currentThread);
								}
								// In multi-process mode the frame first gets the atom and shortcut
								// flag, then a TabConnect record through WM_COPYDATA.
								if(this.IsMultiProcessMode())
								{
									Win32.SendMessage(this.hwndParent, TabSetAtomMessage,
										this.atomId, (this.handleShortcuts)? 1: 0);
									
									Win32.MESSAGEDATAREC data = new Win32.MESSAGEDATAREC();
									data.nativeHWnd = (uint)this.nativeWindow.Handle.ToInt32();
									data.tabHWnd = (uint)hwndTabWindow.ToInt32();
									this.SendMessageToIEFrame(TabConnectMessage, data);
								}
								// Posted last, so the native window handles it only after SetSite
								// has returned.
								Win32.PostMessage(this.nativeWindow.Handle, 
									CheckTabChangedMessage, IntPtr.Zero, IntPtr.Zero);
							}
                        }				
						catch(COMException){}
					}
				}
			}
		}

		private bool IsMultiProcessMode()
		{
			// Both conditions must hold: e.g. main process 1200, tab process 3400 and atomId 0
			// give false.
			return (this.mainProcessId != this.tabProcessId) && (this.atomId != 0);
		}

		/// <summary>
		/// Wraps the atom and data in a REMOTEDATAREC inside a COPYDATASTRUCT whose dwData is the
		/// message, then sends WM_COPYDATA to the frame with the tab window as wParam. The send is
		/// synchronous, so both buffers can be freed right after.
		/// </summary>
		private void SendMessageToIEFrame(uint msg, Win32.MESSAGEDATAREC data)
		{
			IntPtr pDat = IntPtr.Zero;
			IntPtr pDatEx = IntPtr.Zero;
			Win32.COPYDATASTRUCT cd = new Win32.COPYDATASTRUCT();
			Win32.REMOTEDATAREC rd = new Win32.REMOTEDATAREC();
			try
			{
				rd.atom = (uint)this.atomId;
				rd.data = data;

				cd.dwData = (IntPtr)msg;
				cd.cbData = (uint)Marshal.SizeOf(rd);
				pDat = Marshal.AllocHGlobal((int)cd.cbData);
				Marshal.StructureToPtr(rd, pDat, false);
				cd.lpData = pDat;
				pDatEx = Marshal.AllocHGlobal(Marshal.SizeOf(cd));
				Marshal.StructureToPtr(cd, pDatEx, false);
				Win32.SendMessage(hwndParent, Win32.WM_COPYDATA, hwndTabWindow.ToInt32(), pDatEx.ToInt32() );
			}
			finally
			{
				if(pDat != IntPtr.Zero)
					Marshal.FreeHGlobal(pDat);
				if(pDatEx != IntPtr.Zero)
					Marshal.FreeHGlobal(pDatEx);
			}
		}

		/// <summary>
		/// Takes the first dot-separated field of the registry Version value, e.g. "8.0.6001.18702"
		/// gives 8. It returns 0 when the key or value is missing or the field is not numeric.
		/// </summary>
		private int CheckIEVersion()
		{
			using(OBDELIXRegistry key = OBDELIXRegistry.LocalMachine.OpenKey("Software\\Microsoft\\Internet Explorer", false))
			{
				if (key.CurrentKey != null)
				{
					string ver = (string)key.CurrentKey.GetValue("Version", string.Empty);
					if(!string.IsNullOrEmpty(ver))
					{
						string[] vers = ver.Split(new char[]{'.'});
						if(vers.Length > 0)
						{
							// Example: 7.00.5730.11
							try
							{
								return Convert.ToInt32(vers[0]);
							}
							catch{}
						}
					}
				}
			}
			return 0;
		}
        /// <summary>
        /// The status bar handle found during SetSite's child-window scan; ChangeStatusText and
        /// GetStatusText do nothing while it is IntPtr.Zero.
        /// </summary>
        internal IntPtr StatusBarHandle
        {
            get { return hwndStatusBar; }
        }
	}
}
