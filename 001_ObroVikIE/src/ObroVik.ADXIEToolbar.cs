using System;
using System.Reflection;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO;

namespace ObroVik.IE
{
	/// <summary>
	/// Represents a ObdeLixIEToolbar component that is compatible with the Microsoft Visual Studio .NET designer and lets you create Browser Extensions using Microsoft Visual C#, Microsoft Visual C++, and Microsoft Visual Basic .NET.
	/// With this component you can create and deploy your own Browser Extensions (toolbars) just like built-in IE toolbars.
	/// </summary>
	[ Guid("5BA298A9-FC3C-4183-9913-AFEE81F89DFD"),
	  ComVisible(true),
	  DesignTimeVisible(false), 
	  Designer(typeof(IEToolBarDesigner), typeof(IRootDesigner)),
	  ToolboxItem(false) ]
	public class ADXIEToolbar : ADXIEUserControl, IObjectWithSite, IDeskBand, IInputObject
	{
		#region Events handling & RegSrv
		/// <summary>
		/// Occurs when IE loads the toolbar. 
		/// This event is triggered when IE calls the standard SetSite method of the IObjectWithSite interface and passes a non-null pointer to an IInputObjectSite object.
		/// This event is used for such purposes as creating a custom component's message window based on the native window of IE.
		/// </summary>
		[Category("Add-in Express IE ToolBar"),
		Description(" Occurs when IE loads the toolbar.")]
		public event ADXIEConnect_EventHandler OnConnect;

		/// <summary>
		/// Occurs when IE unloads the toolbar.
		/// </summary>
		[Description(" Occurs when IE unloads the toolbar."),
		Category("Add-in Express IE ToolBar")]
		public event EventHandler OnDisconnect;

		/// <summary>
		/// Occurs before the toolbar is shown. User actions such as toggling the toolbar on and off, not calling the SetVisible method with True together with OR operator, and switching between menus by using the View menu command will trigger the event.
		/// </summary>
		[Category("Add-in Express IE ToolBar"),
		Description(" Occurs before the toolbar is shown.")]
		public event EventHandler OnBeforeShow;
		/// <summary>
		/// Occurs before the toolbar is shown. User actions such as toggling the toolbar on and off, not calling the SetVisible method with True together with OR operator, and switching between menus by using the View menu command will trigger the event.
		/// </summary>
		[Description(" Occurs before the toolbar is shown."),
		Category("Add-in Express IE ToolBar")]
		public event ADXIEBeforeShow_EventHandler OnBeforeShowEx;
	
		/// <summary>
		/// Occurs before the toolbar is hidden. User actions such as toggling the toolbar on and off, not calling the SetVisible method with False together with OR operator, and switching between menus by using the View menu command will trigger the event.
		/// Windows Explorer does not hide a visible toolbar with this component when the current view mode changes. So the component is not aware that the toolbar has changed.
		/// Thats is why we are highly recommended not to rely on the OnBeforeHide event unconditionally. 
		/// If you do need to provide special actions before toolbar is hidden in all cases please use the OnBeforeDestroy event.
		/// </summary>
		[Category("Add-in Express IE ToolBar"),
		Description(" Occurs before the toolbar is hidden.")]
		public event EventHandler OnBeforeHide;
		/// <summary>
		/// Occurs before the toolbar is hidden. User actions such as toggling the toolbar on and off, not calling the SetVisible method with False together with OR operator, and switching between menus by using the View menu command will trigger the event.
		/// Windows Explorer does not hide a visible toolbar with this component when the current view mode changes. So the component is not aware that the toolbar has changed.
		/// Thats is why we are highly recommended not to rely on the OnBeforeHide event unconditionally. 
		/// If you do need to provide special actions before toolbar is hidden in all cases please use the OnBeforeDestroy event.
		/// </summary>
		[Description(" Occurs before the bar is hidden."),
		Category("Add-in Express IE ToolBar")]
		public event ADXIEBeforeHide_EventHandler OnBeforeHideEx;

		/// <summary>
		/// Occurs before the toolbar is destroyed.
		/// </summary>
		[Category("Add-in Express IE ToolBar"),
		Description(" Occurs before the toolbar is destroyed.")]
		public event EventHandler OnBeforeDestroy;

		/// <summary>
		/// Occurs when Windows Explorer’s User interface invokes the GetBandInfo method. If you do change the height of the toolbar to a non-conventional one then you are highly recommended to use the OnHeightAdjust event.
		/// </summary>
		[Category("Add-in Express IE ToolBar")]
		public event ADXIEHeightAdjust_EventHandler OnHeightAdjust;

		/// <summary>
		/// Occurs after the SendMessage method is called. Use this event in a destination instance of IEToolbar component to handle messages posted directly or retranslated by the ADXIEModule.
		/// </summary>
		[Category("Add-in Express IE ToolBar"),
		Description("Occurs after the SendMessage method is called."),
		Browsable(true)]
		public event ADXIESendMessage_EventHandler OnSendMessage;

		/// <summary>
		/// Occurs when an exception fires in the code of ADXIEToolBar event handlers.
		/// </summary>
		[Description(" Occurs when an exception fires in the code of ADXIEToolBar event handlers."),
		Category("Add-in Express IE ToolBar")]
		public event ADXIEError_EventHandler OnError;
		#endregion Events handling & RegSrv

		private bool shown;
		private int viewMode = 0;
		private bool handleShortcuts;
		private int currentThread;
		private GCHandle keyboardProcHandle1;
		private GCHandle keyboardProcHandle2;
		private GCHandle sendAsyncProcHandle;
		private int startWidth = 0;
		private int startHeight = 0;
		internal bool connected = false;
		private bool hideInWE = false;
		private ADXIEToolBarPosition position = ADXIEToolBarPosition.tbpAny;
		private bool noGripper = false;
		private object tbDisp = null;
		
		#region ADXIEToolbar Members
		private string title = string.Empty;
		private int bandID = -1;
		private IntPtr hwndRebarWindow = IntPtr.Zero;
		private IntPtr hwndParent = IntPtr.Zero;
		private string moduleName = string.Empty;
		private IntPtr hwndDirectUI = IntPtr.Zero;
		private IntPtr lpSubClassID = IntPtr.Zero;
		private IntPtr hToolbar = IntPtr.Zero;
		#endregion ADXIEToolbar Members

		/// <summary>
		/// Initializes a new instance of the ObdeLixIEToolbar class.
		/// </summary>
		public ADXIEToolbar()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Initializes a new instance of the ADXIEToolbar class.
		/// </summary>
		/// <param name="mode">Not used.</param>
		public ADXIEToolbar(int mode)
		{
			InitializeComponent();
		}

		#region .NET components support
		/// <summary>
		/// Gets the information required to create a toolbar control.
		/// </summary>
		protected override System.Windows.Forms.CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				cp.Caption = this.title;
				return cp;
			}
		}

		#endregion

		#region ADXIEToolbar Properties

		/// <summary>
		/// Returns a standard Microsoft Internet Explorer object. The IEObj property provides access to Microsoft Internet Explorer's automation interface and allows you to determine the full functionality of Microsoft Internet Explorer.
		/// </summary>
		[Browsable(false)]
		public object IEObj
		{
			get
			{
				lock(this)
				{
					return this.ieObj;
				}
			}
		}

		private object htmlDocObj = null;
		/// <summary>
		/// Gets a Microsoft Internet Explorer's document object. 
		/// </summary>
		[Browsable(false)]
		public object HTMLDocumentObj
		{
			get
			{
				lock(this)
				{
					// Each call releases the wrapper returned by the previous call and fetches
					// Document again. A caller must therefore not use an earlier result after
					// calling this property a second time.
					if (this.htmlDocObj != null)
					{
						try
						{
							Marshal.ReleaseComObject(this.htmlDocObj);
						}
						catch{}
						finally
						{
							this.htmlDocObj = null;
						}
					}

					if (this.ieObj != null)
					{
						this.htmlDocObj = this.ieObj.GetType().InvokeMember("Document",
							BindingFlags.GetProperty, null, this.ieObj, null);
						return this.htmlDocObj;
					}
					return null;
				}
			}
		}

		/// <summary>
		/// Returns or sets a boolean value specifying if keyboard shortcuts are processed by the toolbar. 
		/// </summary>
		[Browsable(false), 
		DefaultValue(false),
		Description("Returns or sets a boolean value specifying if keyboard shortcuts are processed by the toolbar."), 
		Category("Add-in Express IE ToolBar")]
		public bool HandleShortcuts
		{
			get
			{
				lock(this)
				{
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
		/// Gets an identifier of the window of Internet Explorer’s rebar control that contains the toolbar.
		/// Use the parent window to determine the location of the toolbar 
		/// and the area of the screen it occupies. You should not respond to window messages posted to the parent window, as the rebar control will handle these messages.
		/// </summary>
		[Browsable(false)]
		public IntPtr ParentHandle
		{
			get
			{
				lock(this)
				{
					return this.hwndRebarWindow;
				}
			}
		}

		/// <summary>
		/// Gets the handle of the toolbar's native window of its parent application (Internet Explorer).
		/// </summary>
		[Browsable(false)]
		public IntPtr MainWindowHandle
		{
			get
			{
				lock(this)
				{
					return this.hwndParent;
				}
			}
		}

		/// <summary>
		/// Gets a reference to ADXIEModule.
		/// </summary>
		[Browsable(false)]
		public ADXIEModule Module 
		{
			get
			{
				lock(this)
				{
					lock (ADXIEModule.CurrentInstance)
					{
						// Modules are keyed by the ID of the thread that created this toolbar. The
						// lookup returns null when no module was registered for that thread.
						return (ADXIEModule.CurrentInstance[currentThread] as ADXIEModule);
					}
				}
			}
		}
		#endregion ADXIEToolbar Properties

		#region ADXIEToolbar methods
		/// <summary>
		/// Sends the specified message to this instance. This method is used to communicate between multiple instances of a toolbar component.  
		/// </summary>
		/// <param name="message">A message to post.</param>
		/// <param name="wParam">Depends on the message.</param>
		/// <param name="lParam">Depends on the message.</param>
		public void SendMessage(int message, IntPtr wParam, IntPtr lParam)
		{
			lock(this)
			{
				if (this.nativeWindow != null)
					Win32.PostMessage(this.nativeWindow.Handle, (uint)message, wParam, lParam);
			}
		}

		/// <summary>
		/// Sends a message to the toolbar native window based on a supplied handle. You can use this method to send messages to the toolbars of other applications.
		/// </summary>
		/// <param name="nativeHandle">A handle of the toolbar's native window.</param>
		/// <param name="message">A message to post.</param>
		/// <param name="wParam">Depends on the message.</param>
		/// <param name="lParam">Depends on the message.</param>
		public void SendMessageToInstance(IntPtr nativeHandle, int message, IntPtr wParam, IntPtr lParam)
		{
			lock(this)
			{
				Win32.PostMessage(nativeHandle, (uint)message, wParam, lParam);
			}
		}

		/// <summary>
		/// Sends the specified message to all instances (across all processes) of this component.
		/// </summary>
		/// <param name="message">A message to post.</param>
		/// <param name="wParam">Depends on the message.</param>
		/// <param name="lParam">Depends on the message.</param>
		public void SendMessageToAll(int message, IntPtr wParam, IntPtr lParam)
		{
			lock(this)
			{
				// Instances are found by a window class or caption equal to the type's full name,
				// which is the name given to InternalMessaging when it is created.
				FindWindow fw = new FindWindow(IntPtr.Zero, 0, null, this.GetType().FullName);
				if (fw.Handles.Count > 0)
				{
					foreach (IntPtr h in fw.Handles)
						Win32.PostMessage(h, (uint)message, wParam, lParam);
				}
			}
		}

		/// <summary>
		/// Searches for native windows of each instance of the component.
		/// </summary>
		/// <param name="filter">Specifies how to search instances.</param>
		/// <returns>An array of handles to windows.</returns>
		public IntPtr[] FindNativeWindows(ADXIENativeWindowsFilter filter)
		{
			lock(this)
			{
				switch (filter)
				{
					case ADXIENativeWindowsFilter.nwfAll:
					{
						FindWindow fw = new FindWindow(IntPtr.Zero, 0, null, this.GetType().FullName);
						if (fw.Handles.Count > 0)
						{
							IntPtr[] result = new IntPtr[fw.Handles.Count];
							fw.Handles.CopyTo(result);
							return result;
						}
						break;
					}
					case ADXIENativeWindowsFilter.nwfProcess:
					{
						lock (ADXIEModule.CurrentInstance)
						{
							ArrayList al = new ArrayList();
							// The process-wide table holds one module per browser thread. Each
							// module is asked for a toolbar of this exact type name, and the frame
							// handle of each match is collected.
							for (int a = 0; a < ADXIEModule.CurrentInstance.Count; a++)
							{
								ADXIEModule m = ADXIEModule.CurrentInstance.GetValueList()[a] as ADXIEModule;
								int index = m.ToolBars.IndexOf(this.GetType().FullName);
								if (index > -1)
								{
									ADXIEToolbar tb = m.ToolBars[index].ToolBarObj;
									if (tb != null)
										al.Add(tb.hwndParent);
								}
							}
							if (al.Count > 0)
							{
								IntPtr[] result = new IntPtr[al.Count];
								al.CopyTo(result);
								return result;
							}
						}
						break;
					}
					case ADXIENativeWindowsFilter.nwfMainWindow:
					{
						lock (ADXIEModule.CurrentInstance)
						{
							ArrayList al = new ArrayList();
							for (int a = 0; a < ADXIEModule.CurrentInstance.Count; a++)
							{
								ADXIEModule m = ADXIEModule.CurrentInstance.GetValueList()[a] as ADXIEModule;
								int index = m.ToolBars.IndexOf(this.GetType().FullName);
								if (index > -1)
								{
									ADXIEToolbar tb = m.ToolBars[index].ToolBarObj;
									// Only instances that share this toolbar's frame window are
									// collected, so this toolbar's own handle is included whenever
									// it is registered.
									if (tb != null)
									if (tb.hwndParent.Equals(this.hwndParent))
										al.Add(tb.hwndParent);
								}
							}
							if (al.Count > 0)
							{
								IntPtr[] result = new IntPtr[al.Count];
								al.CopyTo(result);
								return result;
							}
						}
						break;
					}
				}
			}
			// No match in any filter returns an empty array, never null.
			return new IntPtr[0];
		}

		/// <summary>
		/// Makes focus jump to the toolbar.
		/// </summary>
		public void ActivateToolbar()
		{
			this.Focus();
			this.InvokeGotFocus(this, EventArgs.Empty);
		}

		#endregion ADXIEToolbar methods

		#region IDeskBand Members
		void IDeskBand.GetBandInfo(int bandID, int viewMode, ref DESKBANDINFO info)
		{
			this.bandID = bandID;
			this.viewMode = viewMode;

			if ((info.dwMask & DBIM.TITLE) == DBIM.TITLE)
				info.wszTitle = title;

			if ((info.dwMask & DBIM.ACTUAL) == DBIM.ACTUAL)
			{
				// The reported height starts from the control's current height. OnHeightAdjust may
				// replace it, and the control is resized to match so the band and the control
				// agree. A handler exception is reported, and the height set so far is kept.
				info.ptActual.Y = this.Size.Height;
				if (this.OnHeightAdjust != null)
				{
					try
					{
						ADXIEHeightAdjustEventArgs e = new ADXIEHeightAdjustEventArgs(info.ptActual.Y);
						this.OnHeightAdjust(this, e);
						if (info.ptActual.Y != e.Height)
						{
							info.ptActual.Y = e.Height;
							this.Size = new Size(this.Width, info.ptActual.Y);
						}
					}
					catch(Exception error)
					{
						this.DoError(this, ADXIEExternalException.Wrap(error));
					}
				}
				info.ptActual.X = this.Size.Width;
			}

			if ((info.dwMask & DBIM.MAXSIZE) == DBIM.MAXSIZE)
			{
				// A maximum width of -1 lets the band stretch across the row, while minimum and
				// maximum height equal Height so the rebar cannot resize it vertically. A 1x1 step
				// allows resizing by single pixels.
				info.ptMaxSize.X = -1;
				info.ptMaxSize.Y = this.Height;
			}
			if ((info.dwMask & DBIM.MINSIZE) == DBIM.MINSIZE)
			{
				info.ptMinSize.X = 20;
				info.ptMinSize.Y = this.Height;
			}
			if ((info.dwMask & DBIM.INTEGRAL) == DBIM.INTEGRAL)
			{
				info.ptIntegral.X = 1;
				info.ptIntegral.Y = 1;
			}
			if ((info.dwMask & DBIM.MODEFLAGS) == DBIM.MODEFLAGS)
				info.dwModeFlags = DBIMF.DBIMF_NORMAL;
			// Clearing BKCOLOR from the mask tells the host to use its default background instead
			// of a colour supplied here.
			if ((info.dwMask & DBIM.BKCOLOR) == DBIM.BKCOLOR)
				info.dwMask &= ~DBIM.BKCOLOR;

			// These flags are applied whether or not MODEFLAGS was requested, so they add to
			// whatever value dwModeFlags already held.
			if (this.position == ADXIEToolBarPosition.tbpNewRow)
				info.dwModeFlags |= DBIMF.DBIMF_BREAK;
			if (this.noGripper)
				info.dwModeFlags |= DBIMF.DBIMF_NOGRIPPER;

			this.startWidth = Width;
			this.startHeight = Height;
		}

		private bool locked = false;

		/// <summary>
		/// Raises the SizeChanged event.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged(e);
			// Windows Forms resizing alone does not change the band height the rebar reserves. The
			// rebar band holding hToolbar is located and its min/max child height set to Height.
			// Nothing is done while ShowDW has locked the state.
			if (this.connected && !locked && this.hToolbar != IntPtr.Zero)
			{
				IntPtr hToolbarParent = Win32.GetParent(hToolbar);
				if (hToolbarParent != IntPtr.Zero)
				{
					UInt32 wID = 0;
					Win32.REBARBANDINFO bandInfo = new Win32.REBARBANDINFO();
					bandInfo.cbSize = (UInt32)Marshal.SizeOf(typeof(Win32.REBARBANDINFO));
					// The band is looked up by hwndChild and then resolved through its wID,
					// because the band index can differ from the enumeration index once bands are
					// reordered. A wID of 0 is treated as not found.
					bandInfo.fMask = 16 | 256;
					int bandCount = Win32.SendMessage(hToolbarParent, 1036, 0, 0);
					for (int a = 0; a < bandCount; a++)
					{
						if (Win32.SendMessage(hToolbarParent, 1029, (UInt32)a, ref bandInfo) != 0)
							if (bandInfo.hwndChild == hToolbar)
							{
								wID = bandInfo.wID;
								break;
							}
					}
					if (wID != 0)
					{
						int index = Win32.SendMessage(hToolbarParent, 1040, (int)wID, 0);
						if (index != -1)
						{
							// The second query asks only for the child-size fields, so the
							// following set message changes nothing but cyMinChild and cyMaxChild.
							bandInfo.fMask = 32;
							if (Win32.SendMessage(hToolbarParent, 1029, (UInt32)index, ref bandInfo) != 0)
							{
								bandInfo.cyMinChild = (UInt32)Height;
								bandInfo.cyMaxChild = (UInt32)Height;
								Win32.SendMessage(hToolbarParent, 1035, (UInt32)index, ref bandInfo);
							}

						}
					}
				}
			}
		}

		/// <summary>
		/// Called by the Windows Explorer's User interface to display or hide a toolbar.
		/// </summary>
		/// <param name="show">Boolean that shows or hides the bar.</param>
		void IDeskBand.ShowDW(bool show)
		{
			// While ShowDW runs, locked makes OnVisibleChanged and OnSizeChanged ignore the
			// Show/Hide calls made here, so they do not post state changes back to the browser.
			locked = true;
			this.firstStart = false;
			try
			{
				if (show)
				{
					if (!this.shown)
					{
						// When hideInWE is set, the band is not shown. Instead, message 11780 is
						// posted with lParam 0 to ask for it to be hidden again.
						if (this.hideInWE)
						{
							if (this.nativeWindow != null)
								Win32.PostMessage(this.nativeWindow.Handle, 11780u, IntPtr.Zero, (IntPtr)0);
						}
						else
						{
							this.shown = true;
							// The plain event is raised only when no Ex handler is attached. If
							// both are attached, only the Ex handler runs and its Cancel decides
							// the outcome.
							if (this.OnBeforeShow != null && this.OnBeforeShowEx == null)
							{
								try
								{
									this.OnBeforeShow(this, EventArgs.Empty);
								}
								catch (Exception error)
								{
									this.DoError(this, ADXIEExternalException.Wrap(error));
								}
							}
							bool e = false;
							if (this.OnBeforeShowEx != null)
							{
								try
								{
									ADXIEBeforeShowEventArgs ev = new ADXIEBeforeShowEventArgs(e);
									this.OnBeforeShowEx(this, ev);
									e = ev.Cancel;
								}
								catch (Exception error)
								{
									this.DoError(this, ADXIEExternalException.Wrap(error));
								}
							}
							// A cancelled show restores shown to false and posts 11780 with lParam
							// 0, so the browser's notion of the band goes back to hidden.
							if (!e)
								this.Show();
							else
							{
								this.shown = false;
								if (this.nativeWindow != null)
									Win32.PostMessage(this.nativeWindow.Handle, 11780u, IntPtr.Zero, (IntPtr)0);
							}
						}
					}
				}
				else
				{
					this.shown = false;
					if (this.OnBeforeHide != null && this.OnBeforeHideEx == null)
					{
						try
						{
							this.OnBeforeHide(this, EventArgs.Empty);
						}
						catch (Exception error)
						{
							this.DoError(this, ADXIEExternalException.Wrap(error));
						}
					}
					bool e = false;
					if (this.OnBeforeHideEx != null)
					{
						try
						{
							ADXIEBeforeHideEventArgs ev = new ADXIEBeforeHideEventArgs(e);
							this.OnBeforeHideEx(this, ev);
							e = ev.Cancel;
						}
						catch (Exception error)
						{
							this.DoError(this, ADXIEExternalException.Wrap(error));
						}
					}
					if (!e)
						this.Hide();
					else
					{
						// A cancelled hide mirrors the show case: shown goes back to true and
						// 11780 is posted with lParam 1.
						this.shown = true;
						if (this.nativeWindow != null)
							Win32.PostMessage(this.nativeWindow.Handle, 11780u, IntPtr.Zero, (IntPtr)1);
					}
				}
			}
			finally
			{
				locked = false;
			}
		}

		/// <summary>
		/// Removes the toolbar from the desktop.
		/// </summary>
		/// <param name="reserved">Reserved; not used</param>
		void IDeskBand.CloseDW(int reserved)
		{
			this.connected = false;
			if (this.OnBeforeDestroy != null)
			{
				try
				{
					this.OnBeforeDestroy(this, EventArgs.Empty);
				}
				catch (Exception error)
				{
					this.DoError(this, ADXIEExternalException.Wrap(error));
				}
			}
		}

		/// <summary>
		/// Raises the VisibleChanged event.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);
			if (this.connected && !locked)
			{
				if (Visible)
				{
					// A visibility change made outside ShowDW (for example by user code) is
					// reported through message 11780. It is skipped while inShowBrowserBar is set,
					// and before the first ShowDW has cleared firstStart.
					if (!this.shown && !this.inShowBrowserBar && !this.firstStart)
					{
						if (this.nativeWindow != null)
							Win32.PostMessage(this.nativeWindow.Handle, 11780u, IntPtr.Zero, (IntPtr)1);
					}
				}
				else 
				{
					if (this.shown)
					{
						if (this.nativeWindow != null)
							Win32.PostMessage(this.nativeWindow.Handle, 11780u, IntPtr.Zero, (IntPtr)0);
					}
				}
			}
		}

		/// <summary>
		/// Called by the Windows Explorer's User interface to resize a toolbar.
		/// </summary>
		/// <param name="borderRectangle">The new border rectangle of the toolbar in screen coordinates. To get the actual border space available to the toolbar, call the IToolbarSite_GetBorderDW method of the toolbarSite parameter.</param>
		/// <param name="toolbarSite">A pointer to an IDockingWindowSite interface</param>
		/// <param name="reserved">Reserved; not used</param>
		void IDeskBand.ResizeBorderDW(IntPtr borderRectangle, object toolbarSite, bool reserved)
		{
		}

		/// <summary>
		/// Returns the window handle for the window associated with Windows Explorer's User Interface.
		/// </summary>
		/// <param name="hwnd">An integer pointer.</param>
		void IDeskBand.GetWindow(out IntPtr hwnd)
		{
			hwnd = this.Handle;
		}

		/// <summary>
		/// Determines whether context-sensitive help mode should be entered during an extended shell's context-sensitive help mode. 
		/// </summary>
		/// <param name="enterMode">A boolean value.</param>
		void IDeskBand.ContextSensitiveHelp(bool enterMode)
		{
		}

		#endregion

		/// <summary>
		/// Returns null in the ADXIEToolbar class. Redefine this method in subclasses if you need to add a toolbar onto a Windows Forms Container.
		/// The container is used to collect the keyboard shortcut components of the toolbar.
		/// </summary>
		public virtual IContainer GetContainer()
		{
			return null;
		}

		/// <summary>
		/// This method is used internally by IE to initialize the toolbar.
		/// </summary>
		/// <param name="pDisp">An Automation object that corresponds to the top-level object model of the host application.</param>
		/// <param name="parent">A window handle of the toolbar's parent.</param>
		public void InitializeToolbar(object pDisp, int parent)
		{
			this.hToolbar = (IntPtr)parent;
			this.tbDisp = pDisp;

			// WS_CHILD is added to the style before SetParent, so the control becomes a true child
			// of the given window. SW_SHOWNOACTIVATE then shows it without activating it.
			Win32.SetWindowLong(this.Handle, Win32.GWL_STYLE, Win32.GetWindowLong(this.Handle, Win32.GWL_STYLE) | Win32.WS_CHILD);
			Win32.SetParent(this.Handle, (IntPtr)parent);
			Win32.ShowWindow(this.Handle, Win32.SW_SHOWNOACTIVATE);
		}

		private IInputObjectSite BandObjectSite;

		void IObjectWithSite.SetSite(object site)
		{
			lock (ADXIEModule.CurrentInstance)
			{
				// A null site means the browser is unloading the band. OnDisconnect runs first,
				// while the browser and document objects are still usable, and only then are they
				// released.
				if (site == null)
				{
					if (this.OnDisconnect != null)
					{
						try
						{
							this.OnDisconnect(this, EventArgs.Empty);
						}
						catch (Exception error)
						{
							this.DoError(this, ADXIEExternalException.Wrap(error));
						}
					}

					if (this.nativeWindow != null)
					{
						this.nativeWindow.Dispose();
						this.nativeWindow = null;
					}
					if (this.BandObjectSite != null)
					{
						Marshal.ReleaseComObject(this.BandObjectSite);
						this.BandObjectSite = null;
					}
					if (this.htmlDocObj != null)
					{
						Marshal.ReleaseComObject(this.htmlDocObj);
						this.htmlDocObj = null;
					}

					if (this.ieObj != null)
					{
						Marshal.ReleaseComObject(this.ieObj);
						this.ieObj = null;
					}
					// Forcing a collection and waiting for finalizers after releasing the browser
					// objects makes any remaining runtime-callable wrappers let go of their COM
					// references before the browser goes on unloading.
					GC.Collect();
					GC.WaitForPendingFinalizers();
				}
				else
				{
					this.BandObjectSite = site as IInputObjectSite;
					if (this.BandObjectSite != null)
					{
						IServiceProviderCOM bandObjectSite = (IServiceProviderCOM)this.BandObjectSite;
						Guid gSID = ExplorerGUIDs.IID_IWebBrowserApp;
						Guid gIID = ExplorerGUIDs.IID_IUnknown;
						object objUnknown;
						try
						{
							bandObjectSite.QueryService(ref gSID, ref gIID, out objUnknown);
							if (objUnknown != null)
							{
								this.ieObj = objUnknown;
								this.nativeWindow = new InternalMessaging(this.GetType().FullName, this);
								connected = true;
								// Events are wired only after the connection state and the
								// messaging window exist, so handlers raised by the browser can
								// already post to this toolbar.
								InitEvents(ieObj);
								IOleWindow oleWindow = site as IOleWindow;
								// The site window is the rebar that hosts the band. Walking
								// GetParent up to the last non-zero handle leaves hwndParent at
								// the top-level browser frame, which is what MainWindowHandle
								// reports.
								oleWindow.GetWindow(out hwndRebarWindow);
								IntPtr pCurrentWindow = Win32.GetParent(this.hwndRebarWindow);
								hwndParent = pCurrentWindow;
								while (pCurrentWindow != IntPtr.Zero)
								{
									pCurrentWindow = Win32.GetParent(pCurrentWindow);
									if (pCurrentWindow != IntPtr.Zero)
										hwndParent = pCurrentWindow;
								}
								if (this.handleShortcuts)
								{
									// The hook and async delegates are pinned with GCHandle
									// because native code keeps calling them. Without the handles
									// they could be collected while the hooks are still installed.
									// The handles are freed in Dispose.
									keyboardProc1 = new Win32.KeyboardHookProc(this.GetMsgProc1);
									if (keyboardProc1 != null)
										keyboardProcHandle1 = GCHandle.Alloc(keyboardProc1);

									keyboardProc2 = new Win32.KeyboardHookProc(this.GetMsgProc2);
									if (keyboardProc2 != null)
										keyboardProcHandle2 = GCHandle.Alloc(keyboardProc2);

									sendAsyncProc = new Win32.SendAsyncProc(this.SendAsyncProcHandler);
									if (sendAsyncProc != null)
										sendAsyncProcHandle = GCHandle.Alloc(sendAsyncProc);

									// A WH_KEYBOARD hook only sees one thread's input.
									// When the frame window is pumped by a thread other than the
									// one that created this toolbar, a second hook is installed
									// there so shortcuts are caught on both threads.
									int threadForWnd = Win32.GetWindowThreadProcessId(hwndParent, IntPtr.Zero);
									if (threadForWnd != currentThread)
										hostWndHook = Win32.SetWindowsHookEx(Win32.WH_KEYBOARD, keyboardProc2, IntPtr.Zero, threadForWnd);
									currentWndHook = Win32.SetWindowsHookEx(Win32.WH_KEYBOARD, keyboardProc1, IntPtr.Zero, currentThread);
								}
								// Message 11781 is posted rather than raised directly, so whatever
								// its handler does runs after SetSite has returned to the browser.
								Win32.PostMessage(nativeWindow.Handle, 11781u, IntPtr.Zero, IntPtr.Zero);
							}
						}
						catch (COMException)
						{
						}
					}
				}
			}
		}
		internal override void CollectShortcuts()
		{
			shortcuts.Clear();
			Component comp;
			IContainer container = this.GetContainer();
			if (container != null)
			{
				for (int a = 0; a < container.Components.Count; a++)
				{
					comp = container.Components[a] as Component;
					// Shortcuts are keyed by their upper-cased text. A second component with the
					// same text replaces the first one.
					if (comp is ADXIEKeyboardShortcut)
						shortcuts[Globals.ToUpperOBDELIXString((comp as ADXIEKeyboardShortcut).ShortcutText)] = comp;
				}
			}
		}

		internal override void DoConnect()
		{
			if (OnConnect != null)
			{
				try
				{
					OnConnect(this, this.currentThread);
				}
				catch (Exception error)
				{
					this.DoError(this, ADXIEExternalException.Wrap(error));
				}
			}
		}

		void IObjectWithSite.GetSite(ref Guid riid, out object site)
		{
			site = this.BandObjectSite;
		}

		/// <summary>
		/// IInputObject method.
		/// </summary>
		void IInputObject.UIActivateIO(int activate, ref MSG msg)
		{
			if (activate != 0)
			{
				// On activation, focus goes to the first child control, or to the last one when
				// Shift alone is held, so reverse tabbing into the band lands at its end.
				Control control = GetNextControl(this, ModifierKeys != Keys.Shift);
				if (control != null)
					control.Focus();
			}
		}

		/// <summary>
		/// IInputObject method.
		/// </summary>
		int IInputObject.HasFocusIO()
		{
			// Focus counts as inside the band when the focused window is hToolbar or any window
			// whose parent chain reaches hToolbar. It returns S_OK in that case and S_FALSE
			// otherwise, including when no window has focus.
			IntPtr focusWnd = Win32.GetFocus();
			if (focusWnd != IntPtr.Zero)
			{
				bool found = false;
				if (focusWnd == this.hToolbar)
					found = true;
				else
				{
					IntPtr pParent = focusWnd;
					do
					{
						pParent = Win32.GetParent(pParent);
						if (pParent == this.hToolbar)
						{
							found = true;
							break;
						}
					} while (pParent != IntPtr.Zero);
				}
				if (found)
					return Win32.S_OK;
			}
			return Win32.S_FALSE;
		}

		/// <summary>
		/// IInputObject method.
		/// </summary>
		int IInputObject.TranslateAcceleratorIO(ref MSG msg)
		{
			switch (msg.wParam)
			{
				// Tab moves between child controls with wrap-around. When no control can take
				// focus, focus moves to hToolbar and S_FALSE is returned so the browser can move
				// focus on. F6 is returned unhandled, and every other message is translated and
				// dispatched here.
				case (int)Keys.Tab:
				{
					GetNextControl(this.ActiveControl, ModifierKeys != Keys.Shift);
					bool success = SelectNextControl(ActiveControl, ModifierKeys != Keys.Shift, true, true, false);
					if (success)
						return Win32.S_OK;
					Win32.SetFocus(this.hToolbar);
					return Win32.S_FALSE;
				}
				case (int)Keys.F6:
					return Win32.S_FALSE;
				default:
					Win32.TranslateMessage(ref msg);
					Win32.DispatchMessage(ref msg);
					break;
			}
			return Win32.S_OK;
		}

		/// <summary>
		/// Raises the GotFocus event.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);
			if (BandObjectSite != null)
			{
				try
				{
					BandObjectSite.OnFocusChangeIS(tbDisp, 1);
				}
				catch{}
			}
		}

		internal override void DoMouseActivate(int x, int y)
		{
		}
		
		/// <summary>
		/// Paints the background of the toolbar.
		/// </summary>
		/// <param name="e">A PaintEventArgs that contains the event data.</param>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			if (this.hThemeModule != IntPtr.Zero && !this.DesignMode && IsThemeActive())
			{
				IntPtr hdc = IntPtr.Zero;
				Win32.RECT rBody = new Win32.RECT(0, 0, Width, Height);
				try
				{
					hdc = e.Graphics.GetHdc();
					// The themed parent background is drawn from hToolbar once the band is hosted.
					// Before that, it is drawn from the control's own window.
					if (this.hToolbar != IntPtr.Zero)
						DrawThemeParentBackground(this.hToolbar, hdc, ref rBody);
					else
						DrawThemeParentBackground(Handle, hdc, ref rBody);
				}
				finally
				{
					if (hdc != IntPtr.Zero)
						e.Graphics.ReleaseHdc(hdc);
				}
			}
			else
				base.OnPaintBackground(e);
		}

		/// <summary>
		/// Processes Windows messages.
		/// </summary>
		/// <param name="m">The Windows Message to process.</param>
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				case 528: // WM_PARENTNOTIFY
				{
					// A left or right button press in a child window arrives here as
					// WM_PARENTNOTIFY. It is routed to the same focus notification as a press on
					// the toolbar itself.
					if ((int)m.WParam == 513 ||
						(int)m.WParam == 516)
						this.InvokeGotFocus(this, EventArgs.Empty);
					break;
				}
				case 513: // WM_LBUTTONDOWN
				case 516: // WM_RBUTTONDOWN
				{
					this.InvokeGotFocus(this, EventArgs.Empty);
					break;
				}
				case 71: // WM_WINDOWPOSCHANGED
				{
					// After each position change the background is repainted, because the themed
					// parent background under the band changes with its location.
					Graphics g = null;
					try
					{
						g = Graphics.FromHwnd(this.Handle);
						Rectangle pe = new Rectangle(this.Location, this.Size);
						this.InvokePaintBackground(this, new PaintEventArgs(g, pe));
					}
					finally
					{
						g.Dispose();
					}
					break;
				}
				case 5: // WM_SIZE
				{
					// On resize, the width follows the host window hToolbar so the control fills
					// the band horizontally.
					if (this.hToolbar != IntPtr.Zero && this.hwndParent != IntPtr.Zero)
					{
						Win32.RECT rT = new Win32.RECT();
						if (Win32.GetWindowRect(this.hToolbar, ref rT) != 0)
						{
							int w = rT.Right - rT.Left;
							if (w != this.Width)
								this.Width = w;
						}
					}
					break;
				}
			}
			base.WndProc (ref m);
		}

		internal override void DoError(object sender, Exception e)
		{
			ADXIEErrorEventArgs ev = new ADXIEErrorEventArgs(e);
			if (this.OnError != null)
				this.OnError(ev);
			// When no OnError handler sets Handled, a dialog is shown. The wording tells
			// extension-code errors (wrapped as ADXIEExternalException) apart from library errors.
			if (!ev.Handled)
			{
				string st;
				if (e is ADXIEExternalException)
					st = string.Format("An error occured in the code of the {0} Browser extension. " +
						"See 'Details' section to get more detailed information about the error.",this.moduleName);
				else
					st = "An error occured in the code of Add-in Express library. " +
						"See 'Details' section to get more detailed information about the error.";
				OBDELIXExceptionManager.ShowDialog(string.Format("{0} error: the Browser extension has fired an exception. ", sender.GetType().FullName),
					st, e, MessageBoxButtons.OK, MessageBoxIcon.Hand, OBDELIXExceptionManager.UserErrorDefaultButton.Default);
			}
		}

		internal override void DoOnSendMessage(Message msg)
		{
			if (OnSendMessage != null)
			{
				try
				{
					ADXIESendMessageEventArgs e = new ADXIESendMessageEventArgs(msg.Msg, msg.WParam, msg.LParam);
					this.OnSendMessage(e);
				}
				catch (Exception error)
				{
					this.DoError(this, ADXIEExternalException.Wrap(error));
				}
			}
		}

		internal override void DoShortcutAction(int index)
		{
			try
			{
				// The index refers to the sorted order of the shortcut table. An out-of-range
				// index throws, and the exception is reported through DoError.
				ADXIEKeyboardShortcut shortcut = shortcuts.GetValueList()[index] as ADXIEKeyboardShortcut;
				shortcut.DoAction();
			}
			catch (Exception error)
			{
				this.DoError(this, ADXIEExternalException.Wrap(error));
			}
		}
		#region Reg Funcs
		[ComRegisterFunctionAttribute]
		internal static void RegisterIEToolBarInternal(Type t)
		{
			// A CLSID key already present under HKCR means registration was made for all users.
			// Otherwise the per-user Software\Classes branch is updated.
			bool forAllUsers = false;
			string keyCLSID = t.GUID.ToString("B");
			using (OBDELIXRegistry keySet = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\" + keyCLSID, false))
			{
				if (keySet.CurrentKey != null)
					forAllUsers = true;
			}
			if (forAllUsers)
			{
				using (OBDELIXRegistry key = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\" + keyCLSID, true))
				{
					if (key.CurrentKey != null)
					{
						string strMenu = (string)key.CurrentKey.GetValue("MenuText", string.Empty);
						// When a MenuText value exists, it becomes the default value of the CLSID
						// key, which is the name shown for the toolbar.
						if (strMenu != string.Empty)
							key.CurrentKey.SetValue(null, strMenu);
						SetInprocServer(key, t, strMenu, "{9FDA82EE-02B9-4e29-98D5-64B872B6F4EA}");
					}
				}
			}
			else
			{
				using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey("Software\\Classes\\CLSID\\" + keyCLSID, true))
				{
					if (key.CurrentKey != null)
					{
						string strMenu = (string)key.CurrentKey.GetValue("MenuText", string.Empty);
						if (strMenu != string.Empty)
							key.CurrentKey.SetValue(null, strMenu);
						SetInprocServer(key, t, strMenu, "{9FDA82EE-02B9-4e29-98D5-64B872B6F4EA}");
					}
				}
			}
		}

		internal static void SetInprocServer(OBDELIXRegistry key, Type t, string menuValue, string objectType)
		{
			using (OBDELIXRegistry ipds = OBDELIXRegistry.OpenSubKey(key, "InprocServer32", true))
			{
				if (ipds.CurrentKey != null)
				{
					bool found = false;
					string codeBase = (String)ipds.CurrentKey.GetValue("CodeBase", string.Empty);
					if (codeBase == string.Empty)
						codeBase = t.Assembly.CodeBase;
					// A file: URL codebase is reduced to its folder, where adxloader.dll or
					// adxloader.<AssemblyName>.dll is looked for, in that order.
					codeBase = codeBase.Replace("file:///", string.Empty);
					codeBase = Path.GetDirectoryName(codeBase);
					string obdelixLoader = Path.Combine(codeBase, "adxloader.dll");
					found = File.Exists(obdelixLoader);
					if (!found)
					{
						obdelixLoader = Path.Combine(codeBase, "adxloader." + t.Assembly.GetName().Name +".dll");
						found = File.Exists(obdelixLoader);
					}
					if (found)
					{
						ipds.CurrentKey.SetValue(String.Empty, obdelixLoader);

						string token = string.Empty;
						byte[] pk = t.Assembly.GetName().GetPublicKeyToken();
						if (pk != null)
						{
							// The public key token is written as uppercase hex, two characters per
							// byte. For example, bytes 0x0A and 0xFF give "0AFF". An unsigned
							// assembly gets the bare assembly name.
							for (int i = 0; i < pk.GetLength(0); i++)
								token += string.Format("{0:X2}", pk[i]);
						}
						if (token != string.Empty)
							ipds.CurrentKey.SetValue("Assembly", 
								t.Assembly.GetName().Name + ", PublicKeyToken=" + token);
						else
							ipds.CurrentKey.SetValue("Assembly", t.Assembly.GetName().Name);
						// The version-specific subkey is deleted so the loader resolves the
						// assembly only through the Assembly value written above.
						ipds.CurrentKey.DeleteSubKey(t.Assembly.GetName().Version.ToString(4), false);
						key.CurrentKey.SetValue(String.Empty, menuValue);
						key.CurrentKey.SetValue("ObjectType", objectType);
					}
					else
					{
						string currVal = (String)ipds.CurrentKey.GetValue(String.Empty, string.Empty);
						// Without a loader, a bare "mscoree.dll" server entry is widened to its
						// full path in the system folder.
						if (Globals.CompareOBDELIXStrings(currVal, "mscoree.dll"))
							ipds.CurrentKey.SetValue(String.Empty,
								Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "mscoree.dll"));
					}
				}
			}
		}
		[ComUnregisterFunctionAttribute]
		internal static void UnregisterIEToolBarInternal(Type t)
		{
			bool forAllUsers = false;
			string keyCLSID = t.GUID.ToString("B");
			using (OBDELIXRegistry key = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\" + keyCLSID, false))
			{
				if (key.CurrentKey != null)
					forAllUsers = true;
			}
			if (forAllUsers)
			{
				// Unregistration removes the whole CLSID subtree. A missing subtree or a delete
				// failure is swallowed.
				using (OBDELIXRegistry key = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID", true))
				{
					if (key.CurrentKey != null)
					{
						try
						{ 
							key.CurrentKey.DeleteSubKeyTree(keyCLSID);
						}
						catch{}
					}
				}
			}
			else
			{
				using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey("Software\\Classes\\CLSID", true))
				{
					if (key.CurrentKey != null)
					{
						try
						{ 
							key.CurrentKey.DeleteSubKeyTree(keyCLSID);
						}
						catch{}
					}
				}
			}
		}
		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Releases the resources used by the ADXIEToolbar.
		/// </summary>
		/// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
		protected override void Dispose( bool disposing )
		{
			// The disposed flag makes cleanup run once even if Dispose is called repeatedly. Any
			// failure is swallowed so base.Dispose always runs.
			if (!this.disposed)
			{
				this.disposed = true;
				try 
				{
					components.Dispose();
					if (keyboardProcHandle1.IsAllocated)
						keyboardProcHandle1.Free();
					if (keyboardProcHandle2.IsAllocated)
						keyboardProcHandle2.Free();
					if (sendAsyncProcHandle.IsAllocated)
						sendAsyncProcHandle.Free();
					lock (ADXIEModule.CurrentInstance)
					{
						if (ADXIEModule.CurrentInstance.ContainsKey(currentThread))
						{
							ADXIEModule obdelixModule = ADXIEModule.CurrentInstance[currentThread] as ADXIEModule;
							// Only the first toolbar entry with this type name is removed from the
							// module of the creating thread.
							int index = obdelixModule.ToolBars.IndexOf(this.GetType().FullName);
							if (index != -1)
								obdelixModule.ToolBars.RemoveAt(index);
						}
					}
				} 
				catch{}
				finally
				{
					GC.SuppressFinalize(this);
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Component Designer variables
		private bool disposed = false;
		// Required designer variable.
		private IContainer components;
		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.currentThread = Win32.GetCurrentThreadId();
			this.components = new System.ComponentModel.Container();
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			try
			{
				if (ADXIEModule.CurrentInstance != null)
				lock (ADXIEModule.CurrentInstance)
				{
					if (!ADXIEModule.CurrentInstance.ContainsKey(currentThread))
					{
						bool forAllUsers = false;
						string keyCLSID = this.GetType().GUID.ToString("B");
						using (OBDELIXRegistry keySet = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\" + keyCLSID, false))
						{
							if (keySet.CurrentKey != null)
								forAllUsers = true;
						}
						OBDELIXRegistry baseKey = null;
						if (forAllUsers)
							baseKey = OBDELIXRegistry.LocalMachine;
						else
							baseKey = OBDELIXRegistry.CurrentUser;
						using (OBDELIXRegistry keySet = OBDELIXRegistry.OpenSubKey(baseKey, "SOFTWARE\\Microsoft\\Internet Explorer\\Toolbar", false))
						{
							if (keySet.CurrentKey != null)
							{
								string obdelixModuleClass = (string)keySet.CurrentKey.GetValue(keyCLSID, string.Empty);
								Type tModule = this.GetType().Assembly.GetType(obdelixModuleClass, false);
								if (tModule != null)
									ADXIEModule.CurrentInstance[currentThread] = System.Activator.CreateInstance(tModule) as ADXIEModule;
							}
						}
					}
					if (ADXIEModule.CurrentInstance.ContainsKey(currentThread))
					{
						ADXIEModule obdelixModule = ADXIEModule.CurrentInstance[currentThread] as ADXIEModule;
						moduleName = obdelixModule.ModuleName;
						int index = obdelixModule.ToolBars.IndexOf(this.GetType().FullName);
						if (index != -1)
						{
							ADXIEToolBarItem tbi = obdelixModule.ToolBars[index];
							tbi.SetToolBarObj(this);
							title = tbi.Title;
							position = tbi.Position;
							noGripper = tbi.NoGripper;
						}
					}
				}
			}
			catch{}
		}
		#endregion
	}
}
