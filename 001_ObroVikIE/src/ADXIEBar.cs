/*
 * Hosts a Windows Forms control as an Internet Explorer browser bar through the COM band
 * interfaces IObjectWithSite, IDeskBand and IInputObject. On construction on a browser thread, the
 * bar finds or creates the per-thread module in ADXIEModule.CurrentInstance and copies its title
 * and sizes from the module's bar item. SetSite then connects to the browser, locates its windows,
 * optionally installs keyboard hooks and posts WM_IEBAR_CONNECT to the internal messaging window.
 * Show, hide, focus and close requests from the browser raise the bar's events, and cancelled
 * changes are posted back through that same window. Exceptions from the bar's event handlers are
 * wrapped and passed to DoError. Static COM registration functions point the CLSID at a loader DLL
 * beside the assembly, and Dispose unlinks the bar from its module.
 */
namespace ObroVik.IE 
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Runtime.InteropServices;
	using System.IO;
	using System.Reflection;
	using System.Collections;
	using System.Security.Cryptography;
	using System.ComponentModel;
	using System.ComponentModel.Design;

	/// <summary>
	///   Browser Bar 
	/// </summary>
	[
	Guid("5E1D608C-5873-4de9-9FAA-1C25B4E93996"),
	System.Runtime.InteropServices.ComVisible(true),
	Designer(typeof(IEBarDesigner), typeof(IRootDesigner)), 
	DesignTimeVisible(false), ToolboxItem(false)
	]
	public class ADXIEBar : ADXIEUserControl, IObjectWithSite, IDeskBand, IInputObject 
	{
		/// <summary>
		/// Custom messages posted to the internal messaging window (nativeWindow). For SHOWHIDE
		/// this code posts lParam 1 where the bar should end up shown and lParam 0 where it should
		/// end up hidden.
		/// </summary>
		private const uint WM_IEBAR_ACTIVATE = 0x2E02;
		private const uint WM_IEBAR_DEACTIVATE = 0x2E03;
		private const uint WM_IEBAR_SHOWHIDE = 0x2E04;
		private const uint WM_IEBAR_CONNECT = 0x2E05;
		/// <summary>
		/// Hook type, virtual-key codes and parent notification id used by SetSite,
		/// TranslateAcceleratorIO and WndProc.
		/// </summary>
		private const int WH_KEYBOARD = 2;
		private const int VK_TAB = 0x09;
		private const int VK_F6 = 0x75;
		private const int WM_PARENTNOTIFY = 0x210;

		private bool disposed = false;
		private string title = string.Empty;
		/// <summary>
		/// These stay -1 unless InitializeComponent finds this bar in its module; GetBandInfo
		/// reports each value for both X and Y.
		/// </summary>
		private int minSize = -1;
		private int maxSize = -1;
		private int bandID = -1;
		private int viewMode = 0;
		/// <summary>
		/// Site cast from SetSite's argument; it is null until a site is set and is released and
		/// cleared again when SetSite(null) arrives. GetSite returns it.
		/// </summary>
		private IInputObjectSite BandObjectSite;
		/// <summary>
		/// The visibility ShowDW last accepted. OnVisibleChanged compares it with Visible to detect
		/// changes made outside ShowDW.
		/// </summary>
		private bool isShown = false;
		private bool handleShortcuts = false;
		/// <summary>
		/// Thread id captured in InitializeComponent. It is the key into
		/// ADXIEModule.CurrentInstance and the value passed to OnConnect, and it stays -1 in
		/// registration mode.
		/// </summary>
		private int currentThread = -1;
		/// <summary>
		/// These handles keep the hook and async delegates reachable while native code holds
		/// pointers to them; Dispose frees each one that is allocated.
		/// </summary>
		private GCHandle keyboardProcHandle1;
		private GCHandle keyboardProcHandle2;
		private GCHandle sendAsyncProcHandle;
		/// <summary>
		/// Set once SetSite obtains the browser object and cleared first thing in CloseDW;
		/// OnVisibleChanged does nothing while it is false.
		/// </summary>
		internal bool connected = false;
		/// <summary>
		/// hwndTabWindow comes from the site's IOleWindow; hwndParent is the top-most ancestor
		/// SetSite reaches by walking GetParent.
		/// </summary>
		private IntPtr hwndTabWindow = IntPtr.Zero;
		private IntPtr hwndParent = IntPtr.Zero;
		private string moduleName = string.Empty;
		private IntPtr hwndDirectUI = IntPtr.Zero;
		private IntPtr lpSubClassID = IntPtr.Zero;
		private ADXIEConnect_EventHandler connectHandler;
		private System.EventHandler disconnectHandler;
		private System.EventHandler beforeShowHandler;
		private ADXIEBeforeShow_EventHandler beforeShowExHandler;
		private System.EventHandler beforeHideHandler;
		private ADXIEBeforeHide_EventHandler beforeHideExHandler;
		private System.EventHandler beforeDestroyHandler;
		private System.EventHandler activateHandler;
		private System.EventHandler deactivateHandler;
		private ADXIESendMessage_EventHandler sendMessageHandler;
		private ADXIEError_EventHandler errorHandler;
		/// <summary>
		/// Set only by the ADXIEBar(int) constructor; it skips the thread and module setup in
		/// InitializeComponent and the module cleanup in Dispose.
		/// </summary>
		private bool isRegmode = false;
		/// <summary>
		/// Document returned by the last HTMLDocumentObj read. It is released before the next read
		/// and in SetSite(null).
		/// </summary>
		private object htmlDocObj = null;
		/// <summary>
		/// True only while ShowDW runs, so OnVisibleChanged ignores the Visible changes caused by
		/// Show and Hide and does not post a SHOWHIDE back to itself.
		/// </summary>
		private bool locked = false;
		private IContainer components;

		/// <summary>
		/// Occurs when IE loads the bar.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description(" Occurs when IE loads the bar.")]
		public event ADXIEConnect_EventHandler OnConnect
		{
			// Each accessor is synchronized on the instance, so handlers added or removed from
			// different threads are not lost. Every event below uses the same pattern.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				this.connectHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.connectHandler -= value;
			}
		}

		/// <summary>
		/// Occurs when IE unloads the bar.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description(" Occurs when IE unloads the bar.")]
		public event System.EventHandler OnDisconnect
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				this.disconnectHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.disconnectHandler -= value;
			}
		}

		/// <summary>
		/// Occurs before the bar is shown.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description(" Occurs before the bar is shown.")]
		public event System.EventHandler OnBeforeShow
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				this.beforeShowHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.beforeShowHandler -= value;
			}
		}

		/// <summary>
		/// Occurs before the toolbar is shown.
		/// </summary>
		[Category("Add-in Express IE ToolBar"), Description(" Occurs before the toolbar is shown.")]
		public event ADXIEBeforeShow_EventHandler OnBeforeShowEx
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				// A handler here can set Cancel to veto the show; ShowDW then resets isShown and
				// posts a hide request instead of showing.
				this.beforeShowExHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.beforeShowExHandler -= value;
			}
		}

		/// <summary>
		/// Occurs before the bar is hidden.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description(" Occurs before the bar is hidden.")]
		public event System.EventHandler OnBeforeHide
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				this.beforeHideHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.beforeHideHandler -= value;
			}
		}

		/// <summary>
		/// Occurs before the bar is hidden.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description(" Occurs before the bar is hidden.")]
		public event ADXIEBeforeHide_EventHandler OnBeforeHideEx
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				// While any handler is attached here, ShowDW no longer raises OnBeforeHide at all.
				this.beforeHideExHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.beforeHideExHandler -= value;
			}
		}

		/// <summary>
		/// Occurs before the bar is destroyed.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description(" Occurs before the bar is destroyed.")]
		public event System.EventHandler OnBeforeDestroy
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				this.beforeDestroyHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.beforeDestroyHandler -= value;
			}
		}

		/// <summary>
		/// Occurs when the bar is activated.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description(" Occurs when the bar is activated.")]
		public event System.EventHandler OnActivate
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				this.activateHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.activateHandler -= value;
			}
		}

		/// <summary>
		/// Occurs when the bar is deactivated.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description(" Occurs when the bar is deactivated.")]
		public event System.EventHandler OnDeactivate
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				this.deactivateHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.deactivateHandler -= value;
			}
		}

		/// <summary>
		/// Occurs after the SendMessage method is called.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description("Occurs after the SendMessage method is called."), Browsable(true)]
		public event ADXIESendMessage_EventHandler OnSendMessage
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				this.sendMessageHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.sendMessageHandler -= value;
			}
		}

		/// <summary>
		/// Occurs when an exception fires in the code of ADXIEBar event handlers.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description(" Occurs when an exception fires in the code of ADXIEBar event handlers."), Browsable(true)]
		public event ADXIEError_EventHandler OnError
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				// If no handler sets Handled, DoError falls back to showing an error dialog.
				this.errorHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				this.errorHandler -= value;
			}
		}

		/// <summary>
		/// The mode value is ignored. Any call through this overload turns on registration mode, so
		/// the instance never binds to a thread or module.
		/// </summary>
		public ADXIEBar(int mode)
		{
			this.isRegmode = true;
			InitializeComponent();
		}

		/// <summary>
		/// Runs InitializeComponent on the creating thread, which decides which module in
		/// CurrentInstance owns this bar.
		/// </summary>
		public ADXIEBar()
		{
			InitializeComponent();
		}

		#region Properties

		protected override CreateParams CreateParams
		{
			get
			{
				// The window caption is the title InitializeComponent loaded from the bar item,
				// applied whenever the handle is created after construction.
				CreateParams cp = base.CreateParams;
				cp.Caption = this.title;
				return cp;
			}
		}

		/// <summary>
		///		Returns a valid reference to the WebBrowser2 object.
		/// </summary>
		[Browsable(false)]
		public object IEObj
		{
			get
			{
				// Properties and methods here lock on the instance. Module and FindNativeWindows
				// take this lock before CurrentInstance's lock.
				lock(this)
				{
					return ieObj;
				}
			}
		}

		/// <summary>
		///		Returns a valid reference to the HTMLDocument object.
		/// </summary>
		[Browsable(false)]
		public object HTMLDocumentObj
		{
			get
			{
				lock(this)
				{
					// The document from the previous read is released before a new one is fetched,
					// so callers should not keep a result across reads.
					if(htmlDocObj != null)
					{
						try
						{
							Marshal.ReleaseComObject(htmlDocObj);
						}
						catch
						{
						}
						finally
						{
							htmlDocObj = null;
						}
					}
					if(ieObj != null)
					{
						// Late-bound call, because ieObj is held as a plain object obtained
						// through IUnknown.
						htmlDocObj = this.ieObj.GetType().InvokeMember("Document", BindingFlags.GetProperty, null, this.ieObj, null);
						return htmlDocObj;
					}
					else
					{
						return null;
					}
				}
			}
		}

		/// <summary>
		/// Returns or sets a boolean value specifying if keyboard shortcuts are processed by the bar.
		/// </summary>
		[Category("Add-in Express IE Bar"), Description("Returns or sets a boolean value specifying if keyboard shortcuts are processed by the bar."), DefaultValue(false), Browsable(false)]
		public bool HandleShortcuts
		{
			get
			{
				lock(this)
				{
					// Within this class the flag is read only in SetSite, so changing it after the
					// bar connects does not add or remove hooks.
					return this.handleShortcuts;
				}
			}
			set
			{
				lock(this)
				{
					this.handleShortcuts = value;
				}
			}
		}
		
		/// <summary>
		/// Returns the browser's tab window handle.
		/// </summary>
		[Browsable(false)]
		public IntPtr ParentHandle
		{
			get
			{
				lock(this)
				{
					return hwndTabWindow;
				}
			}
		}

		/// <summary>
		/// Returns the browser's main window handle.
		/// </summary>
		[Browsable(false)]
		public IntPtr MainWindowHandle
		{
			get
			{
				lock(this)
				{
					return hwndParent;
				}
			}
		}

		/// <summary>
		///		Returns the module object.
		/// </summary>
		/// <remarks>
		///		You can use it for accessing any public method or property of the module class.
		/// </remarks>
		[Browsable(false)]
		public ADXIEModule Module
		{
			get
			{
				lock(this)
				{
					lock(ADXIEModule.CurrentInstance)
					{
						// The as-cast yields null when the stored value is not an ADXIEModule.
						return ADXIEModule.CurrentInstance[currentThread] as ADXIEModule;
					}
				}
			}
		}

		#endregion
		#region Methods

		/// <summary>
		/// Sends a message to the main window of the current Internet Explorer instance.
		/// </summary>
		/// <param name="message">The message you want to send</param>
		/// <param name="wParam">The first Message parameter</param>
		/// <param name="lParam">The second Message parameter</param>
		/// <remarks>
		///		You should use this method to send internal messages. 
		/// </remarks>
		public void SendMessage(int message, IntPtr wParam, IntPtr lParam)
		{
			lock(this)
			{
				// The message is posted asynchronously, not sent. It is dropped silently before
				// SetSite creates the messaging window or after SetSite(null) disposes it.
				if(nativeWindow != null)
				{
					Win32.PostMessage(nativeWindow.Handle, (uint)message, wParam, lParam);
				}
			}
		}

		/// <summary>
		/// Sends a message to the main window of the specified Internet Explorer instance, whoes main window has the handle value equal to nativeHandle.
		/// </summary>
		/// <param name="nativeHandle">The handle of the browser's main window</param>
		/// <param name="message">The message you want to send</param>
		/// <param name="wParam">The first Message parameter</param>
		/// <param name="lParam">The second Message parameter</param>
		/// <remarks>
		///		You can get the handle of the browser window by using the <see cref="MainWindowHandle"/> property. 
		/// </remarks>
		public void SendMessageToInstance(IntPtr nativeHandle, int message, IntPtr wParam, IntPtr lParam)
		{
			lock(this)
			{
				Win32.PostMessage(nativeHandle, (uint)message, wParam, lParam);
			}
		}

		/// <summary>
		/// Sends a message to all running Internet Explorers.
		/// </summary>
		/// <param name="message">The message you want to send</param>
		/// <param name="wParam">The first Message parameter</param>
		/// <param name="lParam">The second Message parameter</param>
		public void SendMessageToAll(int message, IntPtr wParam, IntPtr lParam)
		{
			lock(this)
			{
				// The type's full name is also the name SetSite gives InternalMessaging; each
				// handle found receives the posted message.
				FindWindow fw = new FindWindow(IntPtr.Zero, 0, null, this.GetType().FullName);
				if(fw.Handles.Count > 0)
				{
					foreach(IntPtr hWndInternalMessagingWindow in fw.Handles)
					{
						Win32.PostMessage(hWndInternalMessagingWindow, (uint)message, wParam, lParam);
					}
				}
			}
		}

		/// <summary>
		/// Returns an array of window handles of native windows associated with this component
		/// filtered by the supplied parameter.
		/// E.g.: FindNativeWindows(ADXIENativeWindowsFilter.nwfProcess) returns an array that
		/// contains the handles of the main window of all the current Internet Explorer instances.
		/// FindNativeWindows(ADXIENativeWindowsFilter.nwfAll) returns an array that
		/// contains window handles of all windows that use this component.
		/// </summary>
		/// <param name="filter">A value from the ADXIENativeWindowsFilter enumeration
		/// defining the type of window handles to be retrieved.</param>
		/// <returns>An array of window handles</returns>
		public IntPtr[] FindNativeWindows(ADXIENativeWindowsFilter filter)
		{
			lock(this)
			{
				// Example: three browser threads each host this bar type, and two of them share
				// one main window. nwfProcess returns three hwndParent values, one per module.
				// nwfMainWindow, called from one of the pair, returns that shared handle twice.
				switch(filter) 
				{ 
					case ADXIENativeWindowsFilter.nwfAll:
					{
						FindWindow fw = new FindWindow(IntPtr.Zero, 0, null, this.GetType().FullName);
						if(fw.Handles.Count > 0)
						{
							IntPtr[] result = new IntPtr[fw.Handles.Count];
							fw.Handles.CopyTo(result);
							return result; 
						}
						break;
					}
					case ADXIENativeWindowsFilter.nwfProcess:
						lock(ADXIEModule.CurrentInstance)
						{
							ADXIEModule currentModule = null;
							ArrayList a = new ArrayList();
							for(int i = 0; i < ADXIEModule.CurrentInstance.Count; i++)	
							{
								// Modules are visited through the value list of CurrentInstance,
								// which holds one entry per browser thread. The bar is matched by
								// this type's full name.
								currentModule = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
								int j = currentModule.Bars.IndexOf(this.GetType().FullName);
								if(j > -1)
								{
									ADXIEBar bar = currentModule.Bars[j].BarObj;
									if(bar != null)
									{
										a.Add(bar.hwndParent);
									}
								}
							}
							if(a.Count > 0)
							{
								IntPtr[] result = new IntPtr[a.Count];
								a.CopyTo(result);
								return result; 
							}
						}
						break;
					case ADXIENativeWindowsFilter.nwfMainWindow:
						lock(ADXIEModule.CurrentInstance)
						{
							ADXIEModule currentModule = null;
							ArrayList a = new ArrayList();
							for(int i = 0; i < ADXIEModule.CurrentInstance.Count; i++)	
							{
								currentModule = ADXIEModule.CurrentInstance.GetValueList()[i] as ADXIEModule;
								int j = currentModule.Bars.IndexOf(this.GetType().FullName);
								if(j > -1)
								{
									ADXIEBar bar = currentModule.Bars[j].BarObj;
									if(bar != null)
									{
										if(bar.hwndParent.Equals(this.hwndParent))
										{
											a.Add(bar.hwndParent);
										}
									}
								}
							}
							if(a.Count > 0)
							{
								IntPtr[] result = new IntPtr[a.Count];
								a.CopyTo(result);
								return result; 
							}
						}
						break;
				}
				// A filter with no matches returns an empty array, never null.
				return new IntPtr[0];
			}
		}

		/// <summary>
		///		This method passes the focus to the current IE Bar.
		/// </summary>
		public void ActivateBar()
		{
			// InvokeGotFocus runs OnGotFocus, which tells the site the bar has focus and posts
			// WM_IEBAR_ACTIVATE.
			this.Focus();
			this.InvokeGotFocus(this, EventArgs.Empty);
		}

		#endregion
		#region IDeskBand Members

		/// <summary>
		/// Fills only the fields whose DBIM bits are set in dwMask. Example: with minSize 100 and
		/// maxSize -1, ptMinSize becomes (100,100) and ptMaxSize (-1,-1). ptActual is zeroed, the
		/// integral step is 1, the height is marked variable, and clearing the BKCOLOR bit leaves
		/// the background to the browser.
		/// </summary>
		void IDeskBand.GetBandInfo(int bandID, int viewMode, ref DESKBANDINFO info)
		{
			this.bandID = bandID;
			this.viewMode = viewMode;
			if((info.dwMask & DBIM.TITLE) == DBIM.TITLE)
			{
				info.wszTitle = this.title;
			}
			if((info.dwMask & DBIM.ACTUAL) == DBIM.ACTUAL)
			{
				info.ptActual.X = 0;
				info.ptActual.Y = 0;
			}
			if((info.dwMask & DBIM.MAXSIZE) == DBIM.MAXSIZE)
			{
				info.ptMaxSize.X = this.maxSize;
				info.ptMaxSize.Y = this.maxSize;
			}
			if((info.dwMask & DBIM.MINSIZE) == DBIM.MINSIZE)
			{
				info.ptMinSize.X = this.minSize;
				info.ptMinSize.Y = this.minSize;
			}
			if((info.dwMask & DBIM.INTEGRAL) == DBIM.INTEGRAL)
			{
				info.ptIntegral.X = 1;
				info.ptIntegral.Y = 1;
			}
			if((info.dwMask & DBIM.MODEFLAGS) == DBIM.MODEFLAGS)
			{
				info.dwModeFlags = DBIMF.DBIMF_VARIABLEHEIGHT;
			}
			if((info.dwMask & DBIM.BKCOLOR) == DBIM.BKCOLOR)
			{
				info.dwMask &= ~DBIM.BKCOLOR;	// Use the default background color
			}
		}

		/// <summary>
		/// Both branches run with locked set, so the Visible changes from Show and Hide are not
		/// reported back by OnVisibleChanged. The finally block clears the flag even if Show or
		/// Hide throws.
		/// </summary>
		void IDeskBand.ShowDW(bool show)
		{
			locked = true;
			try
			{
				if(show)
				{
					if(!isShown)
					{
						// isShown is set before any event is raised, so a repeated ShowDW(true),
						// including one from inside a handler, does nothing.
						isShown = true;
						if(this.beforeShowHandler != null)
						{
							try
							{
								this.beforeShowHandler(this, EventArgs.Empty);
							}
							catch(Exception ex)
							{
								this.DoError(this, ADXIEExternalException.Wrap(ex));
							}
						}
						// OnBeforeShow is informational and always raised first. Only
						// OnBeforeShowEx can cancel.
						bool cancel = false;
						if(this.beforeShowExHandler != null)
						{
							try
							{
								ADXIEBeforeShowEventArgs e = new ADXIEBeforeShowEventArgs(cancel);
								this.beforeShowExHandler(this, e);
								cancel = e.Cancel;
							}
							catch(Exception ex)
							{
								this.DoError(this, ADXIEExternalException.Wrap(ex));
							}
						}
						if(! cancel)
						{
							this.Show();
						}
						else
						{
							// The cancelled show is undone later through the message loop rather
							// than by re-entering ShowDW here.
							isShown = false;
							// IE 7.0.6000.16441 crashes when you call ShowDW(true) in the OnDeskBandHide event handler  
							if(nativeWindow != null)
							{
								Win32.PostMessage(nativeWindow.Handle, WM_IEBAR_SHOWHIDE, IntPtr.Zero, IntPtr.Zero);
							}
						}
					}
				}
				else
				{
					// Unlike the show path, there is no isShown guard here, so the hide events
					// fire on every ShowDW(false), including the one CloseDW makes.
					isShown = false;
					if(this.beforeHideHandler != null && this.beforeHideExHandler == null)
					{
						try
						{
							this.beforeHideHandler(this, EventArgs.Empty);
						}
						catch(Exception ex)
						{
							this.DoError(this, ADXIEExternalException.Wrap(ex));
						}
					}
					bool cancel = false;

					if(this.beforeHideExHandler != null)
					{
						try
						{
							ADXIEBeforeHideEventArgs e = new ADXIEBeforeHideEventArgs(cancel);
							this.beforeHideExHandler(this, e);
							cancel = e.Cancel;
						}
						catch(Exception ex)
						{
							this.DoError(this, ADXIEExternalException.Wrap(ex));
						}
					}
					if(! cancel)
					{
						this.Hide();
					}
					else
					{
						// IE 7.0.6000.16441 crashes when you call ShowDW(false) in the OnDeskBandShow event handler  
						isShown = true;
						if(nativeWindow != null)
						{
							// A cancelled hide restores isShown and posts a show request (lParam
							// 1) to be handled later.
							Win32.PostMessage(nativeWindow.Handle, WM_IEBAR_SHOWHIDE, IntPtr.Zero, new IntPtr(1));
						}
					}
				}
			}
			finally
			{
				locked = false;
			}
		}

		void IDeskBand.CloseDW(int reserved)
		{
			// connected is cleared before hiding, so OnVisibleChanged posts nothing while the bar
			// is closing. The hide events then fire, followed by OnBeforeDestroy.
			this.connected = false;
			((IDeskBand)this).ShowDW(false);
			if(this.beforeDestroyHandler != null)
			{
				try
				{
					this.beforeDestroyHandler(this, EventArgs.Empty);
				}
				catch(Exception ex)
				{
					this.DoError(this, ADXIEExternalException.Wrap(ex));
				}
			}
		}

		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);
			// Reacts only to Visible changes that happen while connected and outside ShowDW.
			// Example: user code sets Visible to false while isShown is true, and a SHOWHIDE with
			// lParam 0 is posted so the browser's state can follow. Show requests are skipped
			// while inShowBrowserBar is set.
			if(connected && ! locked)
			{
				if(this.Visible)
				{
					if(! isShown &&
						! this.inShowBrowserBar &&
						nativeWindow != null)
					{
						Win32.PostMessage(nativeWindow.Handle, WM_IEBAR_SHOWHIDE, IntPtr.Zero, new IntPtr(1));
					}
				}
				else
				{
					if(isShown && nativeWindow != null)
					{
						Win32.PostMessage(nativeWindow.Handle, WM_IEBAR_SHOWHIDE, IntPtr.Zero, IntPtr.Zero);
					}
				}
			}
		}

		void IDeskBand.ResizeBorderDW(IntPtr borderRectangle, object toolbarSite, bool reserved)
		{
		}

		void IDeskBand.GetWindow(out IntPtr hwnd)
		{
			// Reading Handle creates the window if it does not exist yet.
			hwnd = this.Handle;
		}

		void IDeskBand.ContextSensitiveHelp(bool enterMode)
		{
		}

		#endregion
		/// <summary>
		/// Returns null here, so CollectShortcuts finds no shortcuts unless a derived class returns
		/// its components container.
		/// </summary>
		public virtual IContainer GetContainer()
		{
			return null;
		}
		#region IObjectWithSite Members
		void IObjectWithSite.SetSite(object site)
		{
			// Connection and teardown run under the CurrentInstance lock, the same lock
			// InitializeComponent and Dispose use for the module table.
			lock(ADXIEModule.CurrentInstance)
			{
				if(site == null)
				{
					// IE is unloading the bar
					if(this.disconnectHandler != null)
					{
						try
						{
							this.disconnectHandler(this, EventArgs.Empty);
						}
						catch(Exception ex)
						{
							this.DoError(this, ADXIEExternalException.Wrap(ex));
						}
					}
					if(nativeWindow != null)
					{
						nativeWindow.Dispose(); 
						nativeWindow = null;
					}
					if(this.BandObjectSite != null)
					{
						Marshal.ReleaseComObject(this.BandObjectSite);
						this.BandObjectSite = null;
					}
					if(this.htmlDocObj != null)
					{
						Marshal.ReleaseComObject(this.htmlDocObj);
						this.htmlDocObj = null;
					}
					if(ieObj != null)
					{
						Marshal.ReleaseComObject(ieObj);
						ieObj = null;
					}
					// Forces a collection and waits for finalizers, so released COM wrappers are
					// finalized before the browser continues unloading.
					GC.Collect();
					GC.WaitForPendingFinalizers();
				}
				else
				{
					// IE is loading the bar for the current thread
					this.BandObjectSite = site as IInputObjectSite;
					// Connection proceeds only when the site implements IInputObjectSite;
					// otherwise the bar stays disconnected.
					if(this.BandObjectSite != null)
					{
						object obj = null;
						IServiceProviderCOM sp = (IServiceProviderCOM)this.BandObjectSite; 
						Guid gSID = ExplorerGUIDs.IID_IWebBrowserApp;
						Guid gIID = ExplorerGUIDs.IID_IUnknown;
						try
						{
							// Asks the site's service provider for the browser application object
							// as IUnknown. A COMException on this path is swallowed and the bar
							// stays unconnected.
							sp.QueryService(ref gSID, ref gIID, out obj);
							if(obj != null)
							{
								ieObj = obj;
								// The messaging window is created before InitEvents and before any
								// custom message is posted to it.
								nativeWindow = new InternalMessaging(this.GetType().FullName, this);
								connected = true;
								this.InitEvents(ieObj); 
								IOleWindow iwin = site as IOleWindow;
								// Example: tab window T with parent F and F's parent M gives
								// hwndParent M. If T has no parent, hwndParent stays IntPtr.Zero.
								iwin.GetWindow(out hwndTabWindow);
								IntPtr hTemp = Win32.GetParent(hwndTabWindow);
								hwndParent = hTemp;
								while(hTemp != IntPtr.Zero)
								{
									hTemp = Win32.GetParent(hTemp);
									if(hTemp != IntPtr.Zero)
									{
										hwndParent = hTemp;
									}
								}
								// A thread keyboard hook is installed on the bar's thread, plus a
								// second one on the main window's thread when that thread is
								// different. The GCHandles keep the delegates alive for as long as
								// the hooks may call them.
								if(this.handleShortcuts)
								{
									keyboardProc1 = new Win32.KeyboardHookProc(GetMsgProc1);
									keyboardProcHandle1 = GCHandle.Alloc(keyboardProc1);
									keyboardProc2 = new Win32.KeyboardHookProc(GetMsgProc2);
									keyboardProcHandle2 = GCHandle.Alloc(keyboardProc2);
									sendAsyncProc = new Win32.SendAsyncProc(SendAsyncProcHandler);
									sendAsyncProcHandle = GCHandle.Alloc(sendAsyncProc);
									int threadID = Win32.GetWindowThreadProcessId(hwndParent, IntPtr.Zero);
									if(threadID != currentThread)
									{
										hostWndHook = Win32.SetWindowsHookEx(WH_KEYBOARD, keyboardProc2, IntPtr.Zero, threadID);
									}
									currentWndHook = Win32.SetWindowsHookEx(WH_KEYBOARD, keyboardProc1, IntPtr.Zero, currentThread);
								}
								// The connection is announced by posting to the messaging window
								// after the hooks are in place, rather than by raising OnConnect
								// inline.
								Win32.PostMessage(nativeWindow.Handle, WM_IEBAR_CONNECT, IntPtr.Zero, IntPtr.Zero);
							}
						}
						catch(COMException)
						{
						}
					}
				}
			}
		}
		#endregion

		#region Base class overrides

		/// <summary>
		/// Rebuilds the table from scratch, keyed by the upper-cased shortcut text. Two shortcuts
		/// with the same text collapse to one entry, and the later component wins.
		/// </summary>
		internal override void CollectShortcuts()
		{
			shortcuts.Clear();
			IContainer c = this.GetContainer();
			if(c != null)
			{
				for(int i = 0; i < c.Components.Count; i++)	
				{
					Component e = c.Components[i] as Component;
					if(e is ADXIEKeyboardShortcut)
					{
						shortcuts[Globals.ToUpperOBDELIXString((e as ADXIEKeyboardShortcut).ShortcutText)] = e as ADXIEKeyboardShortcut;
					}
				}
			}
		}

		internal override void DoConnect()
		{
			if(this.connectHandler != null)
			{
				try
				{
					// Handlers receive the creating thread's id as the second argument.
					this.connectHandler(this, currentThread);
				}
				catch(Exception ex)
				{
					this.DoError(this, ADXIEExternalException.Wrap(ex));
				}
			}
		}

		void IObjectWithSite.GetSite(ref Guid riid, out object site)
		{
			// riid is ignored; the stored site is returned whatever interface is asked for.
			site = this.BandObjectSite;
		}

		#endregion

		#region IInputObject Members

		void IInputObject.UIActivateIO(int activate, ref MSG msg)
		{
			// activate 0 means deactivation, which is only reported by posting
			// WM_IEBAR_DEACTIVATE.
			if(activate == 0)
			{
				// Deactivating
				if(nativeWindow != null)
				{
					Win32.PostMessage(nativeWindow.Handle, WM_IEBAR_DEACTIVATE, IntPtr.Zero, IntPtr.Zero);
				}
			}
			else
			{
				if(this.CanFocus)  
				{
					// Forward activation focuses the first child in tab order. With Shift held it
					// focuses the last, matching the direction the user is tabbing from the
					// browser.
					Control c = this.GetNextControl(this, true);
					if(Control.ModifierKeys == Keys.Shift)
					{
						c = this.GetNextControl(this, false);
					}
					this.Focus();
					if(c != null)  
					{
						c.Select();
						c.Focus();
					}
					if(nativeWindow != null)
					{
						Win32.PostMessage(nativeWindow.Handle, WM_IEBAR_ACTIVATE, IntPtr.Zero, IntPtr.Zero);
					}
				}
			}
		}

		int IInputObject.HasFocusIO()
		{
			// Returns S_OK when the focused window is the bar or any descendant, found by walking
			// GetParent up to the desktop, and S_FALSE otherwise.
			IntPtr focusWnd = Win32.GetFocus();
			if(focusWnd != IntPtr.Zero)
			{
				bool found = false;
				if(focusWnd == this.Handle)
				{
					found = true;
				}
				else
				{
					IntPtr pParent = focusWnd;
					do
					{
						pParent = Win32.GetParent(pParent);
						if(pParent == this.Handle)
						{
							found = true;
							break;
						}
					}
					while(pParent != IntPtr.Zero);
				}
				if(found) 
				{
					return OBDELIXNativeMethods.S_OK;
				}
			}
			return OBDELIXNativeMethods.S_FALSE;
		}

		int IInputObject.TranslateAcceleratorIO(ref MSG msg)
		{
			// S_OK a component has processed the message
			// S_FALSE the browser will call TranslateMessage/DispatchMessage
			if(msg.message == OBDELIXNativeMethods.WM_KEYDOWN)
			{
				int flag = msg.wParam;
				if(flag == VK_TAB)
				{
					this.GetNextControl(this.ActiveControl, Control.ModifierKeys != Keys.Shift);
					// Wrapping is off, so SelectNextControl returns false once the last control
					// (or the first, with Shift) is passed. That is the point at which focus goes
					// back to the browser.
					bool selectContinue = this.SelectNextControl(this.ActiveControl, Control.ModifierKeys == Keys.Shift ? false : true, true, true, false);
					if(selectContinue) 
					{
						return OBDELIXNativeMethods.S_OK; // a component has processed the message
					}
					// The last control is reached: let the browser continue tabbing.
					this.BandObjectSite.OnFocusChangeIS(this, 0); 
					return OBDELIXNativeMethods.S_FALSE;
				}
				if(flag == VK_F6)
				{
					// F6 is left to the browser, which uses it to move between its own panes.
					return OBDELIXNativeMethods.S_FALSE;
				}
				// Any other key-down is translated and dispatched straight to the bar's focused
				// window and reported as handled, so the browser does not act on it as an
				// accelerator.
				Win32.TranslateMessage(ref msg);
				Win32.DispatchMessage(ref msg);
				return OBDELIXNativeMethods.S_OK;
			}
			return OBDELIXNativeMethods.S_FALSE;
		}

		#endregion

		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);
			if(this.BandObjectSite != null)
			{
				try
				{
					// Notifies the site that the bar now has focus. Failures are ignored so focus
					// handling continues.
					this.BandObjectSite.OnFocusChangeIS(this, 1); 
				}
				catch
				{
				}
			}
			if(nativeWindow != null)
			{
				Win32.PostMessage(nativeWindow.Handle, WM_IEBAR_ACTIVATE, IntPtr.Zero, IntPtr.Zero);
			}
		}

		protected override void OnLostFocus(EventArgs e)
		{
			base.OnLostFocus(e);
		}

		protected override void WndProc(ref System.Windows.Forms.Message m)
		{
			// Messages 7, 513 and 516, and a parent notification whose wParam is 513 or 516, all
			// route through InvokeGotFocus, so clicks on child controls also activate the bar.
			// base.WndProc always runs afterwards.
			switch(m.Msg)
			{
				case 7:
					this.InvokeGotFocus(this, EventArgs.Empty);
					break;
				case WM_PARENTNOTIFY:
					if(((int)m.WParam == 513) || ((int)m.WParam == 516)) 
					{
						this.InvokeGotFocus(this, EventArgs.Empty);
					}
					break;
				case 513:// 0x0201
				case 516:// 0x0204
					this.InvokeGotFocus(this, EventArgs.Empty);
					break;
			}
			base.WndProc(ref m);  
		}

		protected override void OnPaintBackground(PaintEventArgs e)
		{
			// With a theme module loaded and a theme active outside design mode, the parent's
			// themed background is drawn in place of the default fill. The HDC is released in
			// finally, even if drawing throws.
			if(hThemeModule != IntPtr.Zero && !this.DesignMode && IsThemeActive())
			{
				IntPtr screenDC = IntPtr.Zero;
				Win32.RECT bounds = new Win32.RECT(0, 0, this.Width, this.Height);
				try
				{
					screenDC = e.Graphics.GetHdc();
					DrawThemeParentBackground(this.Handle, screenDC, ref bounds);
				}
				finally
				{
					if(screenDC != IntPtr.Zero)	
					{
						e.Graphics.ReleaseHdc(screenDC);
					}
				}
				return;
			}
			base.OnPaintBackground(e);
		}


		#region Event raising

		internal override void DoError(object sender, System.Exception e)
		{
			// errorHandler is called outside any try block. If none of its handlers sets Handled,
			// a dialog is shown whose text depends on whether the exception was wrapped as
			// external handler code.
			ADXIEErrorEventArgs eventArgs = new ADXIEErrorEventArgs(e);
			if(this.errorHandler != null)
			{
				this.errorHandler(eventArgs); 
			}
			if(! eventArgs.Handled)
			{
				string strDetails;
				if(e is ADXIEExternalException)
				{
					strDetails = string.Format("An error occured in the code of the {0} Browser extension. See 'Details' section to get more detailed information about the error.", moduleName);
				}
				else
				{
					strDetails = "An error occured in the code of Add-in Express library. See 'Details' section to get more detailed information about the error.";
				}
				OBDELIXExceptionManager.ShowDialog(string.Format("{0} error: the Browser extension has fired an exception. ", sender.GetType().FullName), strDetails, e, MessageBoxButtons.OK, MessageBoxIcon.Error, OBDELIXExceptionManager.UserErrorDefaultButton.Default); 
			}
		}

		internal override void DoIEBarActivate()
		{
			if(this.activateHandler != null)
			{
				try
				{
					this.activateHandler(this, EventArgs.Empty);
				}
				catch(Exception ex)
				{
					this.DoError(this, ADXIEExternalException.Wrap(ex));
				}
			}
		}

		internal override void DoIEBarDeactivate()
		{
			if(this.deactivateHandler != null)
			{
				try
				{
					this.deactivateHandler(this, EventArgs.Empty);
				}
				catch(Exception ex)
				{
					this.DoError(this, ADXIEExternalException.Wrap(ex));
				}
			}
		}

		internal override void DoOnSendMessage(Message msg)
		{
			if(this.sendMessageHandler != null)
			{
				try
				{
					ADXIESendMessageEventArgs e = new ADXIESendMessageEventArgs(msg.Msg, msg.WParam, msg.LParam);
					this.sendMessageHandler(e);
				}
				catch(Exception ex)
				{
					this.DoError(this, ADXIEExternalException.Wrap(ex));
				}
			}
		}

		internal override void DoShortcutAction(int index)
		{
			try
			{
				// index is a position in the shortcuts value list; a bad index or a failing action
				// both end in DoError.
				ADXIEKeyboardShortcut s = shortcuts.GetValueList()[index] as ADXIEKeyboardShortcut;
				s.DoAction();
			}
			catch(Exception ex)
			{
				this.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Mouse activation needs no handling in the bar.
		/// </summary>
		internal override void DoMouseActivate(int x, int y)
		{
			// No ContextMenu in ADXIEBar
		}

		#endregion

		#region COM Registration and Unregistration
		
		/// <summary>
		/// The bar counts as machine-wide when its CLSID is visible under HKCR, and per-user
		/// otherwise. In either case a non-empty MenuText becomes the key's default value before
		/// SetInprocServer runs.
		/// </summary>
		[ComRegisterFunction()]
		internal static void RegisterIEBarInternal(Type t)
		{
			bool isHKLM = false;
			string keyCLSID = t.GUID.ToString("B");
			using(OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, false))
			{
				if(hkcr.CurrentKey != null)
					isHKLM = true;
			}
			if(isHKLM)
			{
				using(OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, true))
				{
					if(hkcr.CurrentKey != null)
					{
						string menuText = (string)hkcr.CurrentKey.GetValue("MenuText", string.Empty);
						if(menuText != string.Empty)
							hkcr.CurrentKey.SetValue(null, menuText);
						SetInprocServer(hkcr, t, menuText, "{F310E97F-0955-40a0-88B4-4F56570515F9}");
					}
				}
			}
			else
			{
				using(OBDELIXRegistry hkcr = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Classes\CLSID\" + keyCLSID, true))
				{
					if(hkcr.CurrentKey != null)
					{
						string menuText = (string)hkcr.CurrentKey.GetValue("MenuText", string.Empty);
						if(menuText != string.Empty)
							hkcr.CurrentKey.SetValue(null, menuText);
						SetInprocServer(hkcr, t, menuText, "{F310E97F-0955-40a0-88B4-4F56570515F9}");
					}
				}
			}
		}

		private static void SetInprocServer(OBDELIXRegistry key, Type t, string menuValue, string objectType)
		{
			using(OBDELIXRegistry hkcrInprocServer32 = OBDELIXRegistry.OpenSubKey(key, "InprocServer32", true))
			{
				if(hkcrInprocServer32.CurrentKey != null)
				{
					bool exists = false;
					string strCodeBase = (string)hkcrInprocServer32.CurrentKey.GetValue("CodeBase", string.Empty);
					if(strCodeBase == string.Empty)
					{
						strCodeBase = t.Assembly.CodeBase; 
					}
					strCodeBase = strCodeBase.Replace("file:///", string.Empty);
					strCodeBase = Path.GetDirectoryName(strCodeBase);
					string strInprocServer = Path.Combine(strCodeBase, "adxloader.dll");
					exists = File.Exists(strInprocServer);	 
					if(!exists)
					{
						strInprocServer = Path.Combine(strCodeBase, "adxloader." + t.Assembly.GetName().Name + ".dll");  
						exists = File.Exists(strInprocServer);	
					}
					if(exists)
					{
						hkcrInprocServer32.CurrentKey.SetValue("", strInprocServer);  
						string strPublicKeyToken = string.Empty;
						// Token bytes are written as uppercase hex pairs, so bytes 0xB7 and 0x7A
						// give "B77A". With no token, the Assembly value holds only the name.
						byte[] bytePKT = t.Assembly.GetName().GetPublicKeyToken(); 
						if(bytePKT != null)
						{
							for(int i = 0; i < bytePKT.GetLength(0); i++)
							{
								strPublicKeyToken += string.Format("{0:X2}", bytePKT[i]);
							}
						}
						if(strPublicKeyToken != string.Empty)
						{
							hkcrInprocServer32.CurrentKey.SetValue("Assembly", t.Assembly.GetName().Name + ", PublicKeyToken=" + strPublicKeyToken);
						}
						else
						{
							hkcrInprocServer32.CurrentKey.SetValue("Assembly", t.Assembly.GetName().Name);
						}
						hkcrInprocServer32.CurrentKey.DeleteSubKey(t.Assembly.GetName().Version.ToString(4), false);
						key.CurrentKey.SetValue("", menuValue);
						key.CurrentKey.SetValue("ObjectType", objectType);
					}
					else
					{
						// Without a loader, a bare "mscoree.dll" entry is replaced with its full
						// path in the system folder.
						string s = (string)hkcrInprocServer32.CurrentKey.GetValue("", string.Empty);
						if(Globals.CompareOBDELIXStrings(s, "mscoree.dll"))
						{
							hkcrInprocServer32.CurrentKey.SetValue("", Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.System), "mscoree.dll"));
						}
					}
				}
			}
		}
		
		/// <summary>
		/// Deletes the whole CLSID tree from whichever hive registration used. Failures are
		/// ignored.
		/// </summary>
		[ComUnregisterFunction()]
		internal static void UnregisterIEBarInternal(Type t)
		{
			bool isHKLM = false;
			string keyCLSID = t.GUID.ToString("B");
			using(OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, false))
			{
				if(hkcr.CurrentKey != null)
					isHKLM = true;
			}
			if(isHKLM)
			{
				using(OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID", true))
				{
					if(hkcr.CurrentKey != null)
					{
						try
						{
							hkcr.CurrentKey.DeleteSubKeyTree(keyCLSID);
						}
						catch
						{
						}
					}
				}
			}
			else
			{
				using(OBDELIXRegistry hkcu = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Classes\CLSID", true))
				{
					if(hkcu.CurrentKey != null)
					{
						try
						{
							hkcu.CurrentKey.DeleteSubKeyTree(keyCLSID);
						}
						catch
						{
						}
					}
				}
			}
		}
		#endregion

		protected override void Dispose(bool disposing)
		{
			// Cleanup runs only once. base.Dispose is still called on every call.
			if(!this.disposed)
			{
				this.disposed = true;
				try
				{
					try
					{
						this.components.Dispose();
						if(! this.isRegmode)
						{
							// Hook delegate handles are freed and this bar's entry is removed from
							// its thread's module. Any exception is swallowed, so disposal always
							// reaches SuppressFinalize.
							if(this.keyboardProcHandle1.IsAllocated)
							{
								keyboardProcHandle1.Free();
							}
							if(this.keyboardProcHandle2.IsAllocated)
							{
								keyboardProcHandle2.Free();
							}
							if(this.sendAsyncProcHandle.IsAllocated)
							{
								sendAsyncProcHandle.Free();
							}
							lock(ADXIEModule.CurrentInstance)
							{
								if(ADXIEModule.CurrentInstance.ContainsKey(this.currentThread))
								{
									ADXIEModule currentModule = ADXIEModule.CurrentInstance[this.currentThread] as ADXIEModule;
									int j = currentModule.Bars.IndexOf(this.GetType().FullName);
									if(j != - 1)
									{
										currentModule.Bars.RemoveAt(j);
									}
								}
							}
						}
					}
					catch
					{
					}
				}
				finally
				{
					GC.SuppressFinalize(this);
				}
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// Outside registration mode, records the thread id and, if no module exists for that
		/// thread, takes the module type name from the Explorer Bars registry entry for this CLSID
		/// in the same hive registration used. It then creates that type from this assembly and
		/// stores it under the thread id. The bar then links itself to its item in that module's
		/// Bars and copies the title and sizes. Any failure is swallowed, leaving the empty title
		/// and -1 sizes in place.
		/// </summary>
		private void InitializeComponent()
		{
			if(! this.isRegmode)
			{
				currentThread = Win32.GetCurrentThreadId();
				this.components = new System.ComponentModel.Container();
				this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
				try
				{
					if(ADXIEModule.CurrentInstance != null)
					lock(ADXIEModule.CurrentInstance)
					{
						if(! ADXIEModule.CurrentInstance.ContainsKey(currentThread))
						{
							bool isHKLM = false;
							string keyCLSID = this.GetType().GUID.ToString("B");
							using(OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, false))
							{
								if(hkcr.CurrentKey != null)
									isHKLM = true;
							}
							OBDELIXRegistry baseKey = null;
							if(isHKLM)
							{
								baseKey = OBDELIXRegistry.LocalMachine;
							}
							else
							{
								baseKey = OBDELIXRegistry.CurrentUser;
							}
							using(OBDELIXRegistry explorerBarsKey = OBDELIXRegistry.OpenSubKey(baseKey, @"Software\Microsoft\Internet Explorer\Explorer Bars", false))
							{
								if(explorerBarsKey.CurrentKey != null)
								{
									using(OBDELIXRegistry barKey = OBDELIXRegistry.OpenSubKey(explorerBarsKey, keyCLSID, false))
									{
										if(barKey.CurrentKey != null)
										{
											string moduleType = (string)barKey.CurrentKey.GetValue(string.Empty, string.Empty);
											Type typeIEModule = this.GetType().Assembly.GetType(moduleType, false);
											if(typeIEModule != null)
											{
												ADXIEModule.CurrentInstance[currentThread] = Activator.CreateInstance(typeIEModule) as ADXIEModule;
											}
										}
									}
								}
							}
						}
						if(ADXIEModule.CurrentInstance.ContainsKey(currentThread))
						{
							ADXIEModule currentModule = ADXIEModule.CurrentInstance[currentThread] as ADXIEModule;
							this.moduleName = currentModule.ModuleName;
							int i = currentModule.Bars.IndexOf(this.GetType().FullName);
							if(i != -1)
							{
								ADXIEBarItem barItem = currentModule.Bars[i];
								barItem.SetBarObj(this);
								this.title = barItem.Title;
								this.minSize = barItem.MinSize;
								this.maxSize = barItem.MaxSize;
							}
						}
					}
				}
				catch
				{
				}
			}
		}
	}
}
