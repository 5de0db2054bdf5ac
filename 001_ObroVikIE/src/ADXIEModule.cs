/*
 * Builds the per-browser-thread module component that an IE add-on is built on. It owns the
 * command, context-menu, bar and toolbar collections, and it exposes the browser object, its HTML
 * document and its window handles. Each module records the id of the thread that built it, and the
 * GetModule* methods look modules up in a shared registry keyed by thread id. Each add or remove
 * on a public window event also attaches or detaches an internal Do* handler on the
 * ADXIEWebBrowserEvents_Event interface. Tab methods check the tabbed-browsing settings before
 * sending a tab command message, and Dispose runs its cleanup only once.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using WinFormsControlHost = System.Windows.Forms.AxHost;
using Microsoft.Win32;

namespace ObroVik.IE
{
	#region ObroVik.IE.ADXIEModule
	/// <summary>
	///  Represents the base class for the AXIEModule component.
	/// </summary>
	public partial class  ADXIEModule: Component, IObjectWithSite, ADXIEWebBrowserEvents_Event
	{
		#region events

		/// <summary>
		/// Explicit event accessors keep the user handler in the private windowClosing delegate.
		/// Each add or remove is matched by an add or remove of DoWindowClosing on the class's own
		/// ADXIEWebBrowserEvents_Event.WindowClosing event.
		/// </summary>
		[DescriptionAttribute(" Fires when the window of the object is about to be closed by script.")]
		[CategoryAttribute("Add-in Express IE Application")]
		public event ObroVik.IE.ADXIEWindowClosing_EventHandler WindowClosing
		{
			add
			{
				// The lock makes the private delegate and the interface event change together when
				// several threads subscribe at once.
				lock(this)
				{
					windowClosing += value;
                    ((ADXIEWebBrowserEvents_Event)this).WindowClosing += new ADXIEWindowClosingEventHandler_Internal(DoWindowClosing);
				}
			}
			remove
			{
				lock(this)
				{
					windowClosing -= value;
                    ((ADXIEWebBrowserEvents_Event)this).WindowClosing -= new ADXIEWindowClosingEventHandler_Internal(DoWindowClosing);
				}
			}
		}
		/// <summary>
		/// Uses the same pairing as WindowClosing: the user delegate goes in windowSetHeight, and
		/// DoWindowSetHeight is added to or removed from the interface event.
		/// </summary>
		[DescriptionAttribute(" Fires when the object changes its height.")]
		[CategoryAttribute("Add-in Express IE Application")]
		public event ObroVik.IE.ADXIEWindowSetHeight_EventHandler WindowSetHeight
		{
			add
			{
				lock(this)
				{
					windowSetHeight += value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetHeight += new ADXIEWindowSetHeightEventHandler_Internal(DoWindowSetHeight);
				}
			}
			remove
			{
				lock(this)
				{
					windowSetHeight -= value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetHeight -= new ADXIEWindowSetHeightEventHandler_Internal(DoWindowSetHeight);
				}
			}
		}
		/// <summary>
		/// Same pairing, with windowSetLeft and DoWindowSetLeft.
		/// </summary>
		[DescriptionAttribute(" Fires when the object changes its left position.")]
		[CategoryAttribute("Add-in Express IE Application")]
		public event ObroVik.IE.ADXIEWindowSetLeft_EventHandler WindowSetLeft
		{
			add
			{
				lock(this)
				{
					windowSetLeft += value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetLeft += new ADXIEWindowSetLeftEventHandler_Internal(DoWindowSetLeft);
				}
			}
			remove
			{
				lock(this)
				{
					windowSetLeft -= value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetLeft -= new ADXIEWindowSetLeftEventHandler_Internal(DoWindowSetLeft);
				}
			}
		}
		/// <summary>
		/// Same pairing, with windowSetResizable and DoWindowSetResizable.
		/// </summary>
		[DescriptionAttribute(" Fires to indicate whether the host window should allow resizing of the object.")]
		[CategoryAttribute("Add-in Express IE Application")]
		public event ObroVik.IE.ADXIEWindowSetResizable_EventHandler WindowSetResizable
		{
			add
			{
				lock(this)
				{
					windowSetResizable += value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetResizable += new ADXIEWindowSetResizableEventHandler_Internal(DoWindowSetResizable);
				}
			}
			remove
			{
				lock(this)
				{
					windowSetResizable -= value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetResizable -= new ADXIEWindowSetResizableEventHandler_Internal(DoWindowSetResizable);
				}
			}
		}
		/// <summary>
		/// Same pairing, with windowSetTop and DoWindowSetTop.
		/// </summary>
		[DescriptionAttribute(" Fires when the object changes its top position.")]
		[CategoryAttribute("Add-in Express IE Application")]
		public event ObroVik.IE.ADXIEWindowSetTop_EventHandler WindowSetTop
		{
			add
			{
				lock(this)
				{
					windowSetTop += value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetTop += new ADXIEWindowSetTopEventHandler_Internal(DoWindowSetTop);
				}
			}
			remove
			{
				lock(this)
				{
					windowSetTop -= value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetTop -= new ADXIEWindowSetTopEventHandler_Internal(DoWindowSetTop);
				}
			}
		}
		/// <summary>
		/// Same pairing, with windowSetWidth and DoWindowSetWidth.
		/// </summary>
		[DescriptionAttribute(" Fires when the object changes its width.")]
		[CategoryAttribute("Add-in Express IE Application")]
		public event ObroVik.IE.ADXIEWindowSetWidth_EventHandler WindowSetWidth
		{
			add
			{
				lock(this)
				{
					windowSetWidth += value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetWidth += new ADXIEWindowSetWidthEventHandler_Internal(DoWindowSetWidth);
				}
			}
			remove
			{
				lock(this)
				{
					windowSetWidth -= value;
					((ADXIEWebBrowserEvents_Event)this).WindowSetWidth -= new ADXIEWindowSetWidthEventHandler_Internal(DoWindowSetWidth);
				}
			}
		}
		/// <summary>
		/// Same pairing, with setPhishingFilterStatus and DoSetPhishingFilterStatus.
		/// </summary>
		[DescriptionAttribute(" Fires to indicate the progress and status of Microsoft Phishing Filter analysis of the current webpage.")]
		[CategoryAttribute("Add-in Express IE Application")]
		public event ObroVik.IE.ADXIESetPhishingFilterStatus_EventHandler SetPhishingFilterStatus
		{
			add
			{
				lock(this)
				{
					setPhishingFilterStatus += value;
					((ADXIEWebBrowserEvents_Event)this).SetPhishingFilterStatus += new ADXIESetPhishingFilterStatusEventHandler_Internal(DoSetPhishingFilterStatus);
				}
			}
			remove
			{
				lock(this)
				{
					setPhishingFilterStatus -= value;
					((ADXIEWebBrowserEvents_Event)this).SetPhishingFilterStatus -= new ADXIESetPhishingFilterStatusEventHandler_Internal(DoSetPhishingFilterStatus);
				}
			}
		}
		/// <summary>
		/// Same pairing, with windowStateChanged and DoWindowStateChanged; this is the last of the
		/// events wired to the browser event interface.
		/// </summary>
		[DescriptionAttribute(" Fires when the visibility state of a content window, such as the browser window or a tab, changes.")]
		[CategoryAttribute("Add-in Express IE Application")]
		public event ObroVik.IE.ADXIEWindowStateChanged_EventHandler WindowStateChanged
		{
			add
			{
				lock(this)
				{
					windowStateChanged += value;
					((ADXIEWebBrowserEvents_Event)this).WindowStateChanged += new ADXIEWindowStateChangedEventHandler_Internal(DoWindowStateChanged);
				}
			}
			remove
			{
				lock(this)
				{
					windowStateChanged -= value;
					((ADXIEWebBrowserEvents_Event)this).WindowStateChanged -= new ADXIEWindowStateChangedEventHandler_Internal(DoWindowStateChanged);
				}
			}
		}
		/// <summary>
		/// Module-level events like this one only store handlers under the lock. Unlike the window
		/// events above, adding one attaches nothing to the browser event interface.
		/// </summary>
		[DescriptionAttribute(" Occurs when IE loads your add-on.")]
		[CategoryAttribute("Add-in Express IE Module")]
		public event ObroVik.IE.ADXIEConnect_EventHandler OnConnect
		{
			add
			{
				lock(this)
				{
					onConnect += value;
				}
			}
			remove
			{
				lock(this)
				{
					onConnect -= value;
				}
			}
		}
		/// <summary>
		/// Uses the plain System.EventHandler signature, so handlers receive only a sender and
		/// EventArgs.
		/// </summary>
		[DescriptionAttribute(" Occurs when IE unloads your add-on.")]
		[CategoryAttribute("Add-in Express IE Module")]
		public event System.EventHandler OnDisconnect
		{
			add
			{
				lock(this)
				{
					onDisconnect += value;
				}
			}
			remove
			{
				lock(this)
				{
					onDisconnect -= value;
				}
			}
		}
		[CategoryAttribute("Add-in Express IE Module")]
		[DescriptionAttribute("Occurs after the SendMessage method is called.")]
		[Browsable(true)]
		public event ObroVik.IE.ADXIESendMessage_EventHandler OnSendMessage
		{
			add
			{
				lock(this)
				{
					onSendMessage += value;
				}
			}
			remove
			{
				lock(this)
				{
					onSendMessage -= value;
				}
			}
		}
		[Browsable(true)]
		[DescriptionAttribute(" Occurs when an exception fires in the code of ADXIEModule event handlers.")]
		[CategoryAttribute("Add-in Express IE Module")]
		public event ObroVik.IE.ADXIEError_EventHandler OnError
		{
			add
			{
				lock(this)
				{
					onError += value;
				}
			}
			remove
			{
				lock(this)
				{
					onError -= value;
				}
			}
		}
		/// <summary>
		/// The tab events from here on store handlers the same way, and their designer descriptions
		/// are blank.
		/// </summary>
		[DescriptionAttribute(" ")]
		[CategoryAttribute("Add-in Express IE Module")]
		public event ObroVik.IE.ADXIETabChanging_EventHandler OnTabChanging
		{
			add
			{
				lock(this)
				{
					onTabChanging += value;
				}
			}
			remove
			{
				lock(this)
				{
					onTabChanging -= value;
				}
			}
		}
		[CategoryAttribute("Add-in Express IE Module")]
		[DescriptionAttribute(" ")]
		public event ObroVik.IE.ADXIETabChanged_EventHandler OnTabChanged
		{
			add
			{
				lock(this)
				{
					onTabChanged += value;
				}
			}
			remove
			{
				lock(this)
				{
					onTabChanged -= value;
				}
			}
		}
		[CategoryAttribute("Add-in Express IE Module")]
		[DescriptionAttribute(" ")]
		public event System.EventHandler OnTabMoved
		{
			add
			{
				lock(this)
				{
					onTabMoved += value;
				}
			}
			remove
			{
				lock(this)
				{
					onTabMoved -= value;
				}
			}
		}
		[CategoryAttribute("Add-in Express IE Module")]
		[DescriptionAttribute(" ")]
		public event System.EventHandler OnTabActivated
		{
			add
			{
				lock(this)
				{
					onTabActivated += value;
				}
			}
			remove
			{
				lock(this)
				{
					onTabActivated -= value;
				}
			}
		}
		[CategoryAttribute("Add-in Express IE Module")]
		[DescriptionAttribute(" ")]
		public event System.EventHandler OnTabCreated
		{
			add
			{
				lock(this)
				{
					onTabCreated += value;
				}
			}
			remove
			{
				lock(this)
				{
					onTabCreated -= value;
				}
			}
		}
		[CategoryAttribute("Add-in Express IE Module")]
		[DescriptionAttribute(" ")]
		public event System.EventHandler OnTabClosed
		{
			add
			{
				lock(this)
				{
					onTabClosed += value;
				}
			}
			remove
			{
				lock(this)
				{
					onTabClosed -= value;
				}
			}
		}
		#endregion

		/// <summary>
		/// TabNext, TabPrevious and TabActivate send TabCommandMessage as the message, with one of
		/// the three command values below as wParam and IntPtr.Zero as lParam.
		/// </summary>
		private const int TabCommandMessage = 11793;
		private const int TabActivateCommand = 11783;
		private const int TabNextCommand = 11789;
		private const int TabPreviousCommand = 11790;

        /// <summary>
        /// Read by MainWindowHandle, and stays IntPtr.Zero until assigned.
        /// </summary>
        private IntPtr hwndParent = IntPtr.Zero;
        private IntPtr hwndDirectUI = IntPtr.Zero;
		private IntPtr lpSubClassID = IntPtr.Zero;
		private string moduleName = string.Empty;
		/// <summary>
		/// Backing stores for the two obsolete properties below.
		/// </summary>
		private ADXIELoadBehavior loadBehavior = ADXIELoadBehavior.lbLoadAtStartup;
		private string onDemandType = string.Empty;
        
		/// <summary>
		/// Read by ParentHandle, and by IsTabActive and TabActivate to test whether the tab window
		/// is visible.
		/// </summary>
		private IntPtr hwndTabWindow = IntPtr.Zero;
        private IntPtr hwndStatusBar = IntPtr.Zero;

		private bool createVersionKey = true;

		/// <summary>
		/// Both constructors run the same initialisation, which captures the calling thread's id.
		/// ThreadID and GetModuleIndex therefore refer to the thread that constructed the module.
		/// </summary>
		public ADXIEModule()
		{
			InitializeComponent();
		}

		public ADXIEModule(IContainer container)
		{
			InitializeComponent();
		}
		
		#region obsolete LoadBehavior
		/// <summary>
		///  Returns or sets the load behavior of the add-on.
		/// </summary>
		/// <seealso cref="HandleShortcuts"/>
		/// <seealso cref="ModuleName"/>
        [TypeConverter(typeof(ADXIELoadBehaviorConvertor))]
		[Category("Add-in Express IE Module")]
		[Browsable(false)]
		[Description("Returns or sets the load behavior of the add-on.")]
		[DefaultValue(ADXIELoadBehavior.lbLoadAtStartup)]
        [Obsolete("The property is not supported.", true)]
		public ADXIELoadBehavior LoadBehavior 
		{
			// Obsolete with error set to true, so any source reference to this property is a
			// compile error, and Browsable(false) hides it from the property grid.
			get 
			{
				ADXIELoadBehavior ret;
				lock(this) 
				{
					ret = loadBehavior;
				}
				return ret;
			}
			set 
			{
				lock(this) 
				{
					loadBehavior = value;
				}
			}
		}
		#endregion
		
		#region obsolete LoadOnBehalfOf
		/// <summary>
		/// The type name of a toolbar or explorer bar which loads the add-on on demand. Only makes sense when ADXIEModule.LoadBehaivior is ADXIELoadBehavior.lbLoadOnDemand.
		/// </summary>
		/// <seealso cref="HandleShortcuts"/>
		/// <seealso cref="ModuleName"/>
		[TypeConverter(typeof(ADXIEForCheckingPurposesConverter))]
		[RefreshProperties(RefreshProperties.Repaint)]
		[Category("Add-in Express IE Module")]
		[Editor(typeof(ADXIEItemTypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[Browsable(false)]
		[Description("The type name of a toolbar or explorer bar which loads the add-on on demand. Only makes sense when ADXIEModule.LoadBehaivior is ADXIELoadBehavior.lbLoadOnDemand.")]
		[DefaultValue("")]
        [Obsolete("The property is not supported.", true)]
		public string LoadOnBehalfOf
		{
			// Gets the same obsolete treatment as LoadBehavior, and its value lives in
			// onDemandType.
			get 
			{
				string ret;
				lock(this) 
				{
					ret = onDemandType;
				}
				return ret;
			}
			set 
			{
				lock(this) 
				{
					onDemandType = value;
				}				
			}
		}
		#endregion
		
		/// <summary>
		///  Returns an ADXIECommandCollection which contains commands for the Command Bar toolbar in IE.
		/// </summary>
		/// <seealso cref="ADXIECommand"/>		
		/// <seealso cref="ADXIECommandCollection"/>		
		/// <seealso cref="ContextMenu"/>
		[Category("Add-in Express IE Module")]
		[Browsable(true)]
		[Description("Returns an ADXIECommandCollection which contains commands for the Command Bar toolbar in IE.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public ADXIECommandCollection Commands 
		{
			// InitializeComponent creates the collection and this file never replaces it, so the
			// lock only guards reading the reference. DesignerSerializationVisibility.Content
			// makes the designer serialize the items rather than assign a new collection.
			get 
			{
				ADXIECommandCollection ret;
				lock(this) 
				{
					ret = commands;
				}
				return ret;
			}
		}

		/// <summary>
		///  Returns an ADXIEContextMenuCommandCollection which contains commands for the context menu in IE.
		/// </summary>
		/// <seealso cref="ADXIEContextMenuCommand"/>		
		/// <seealso cref="ADXIEContextMenuCommandCollection"/>		
		[Category("Add-in Express IE Module")]
		[Browsable(true)]
		[Description("Returns an ADXIEContextMenuCommandCollection which contains commands for the context menu in IE.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public ADXIEContextMenuCommandCollection ContextMenu 
		{
			// Read-only like Commands; items are added through the returned collection.
			get 
			{
				ADXIEContextMenuCommandCollection ret;
				lock(this) 
				{
					ret = menuCommands;
				}
				return ret;
			}
		}

		/// <summary>
		/// Returns an ADXIEBarCollection which contains Internet Explorer bars.
		/// </summary>
		/// <seealso cref="ADXIEBar"/>
		/// <seealso cref="ADXIEToolBar"/>
		/// <seealso cref="ADXIEToolBarCollection"/>
		[Browsable(true), Category("Add-in Express IE Module"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		Description("Returns an ADXIEBarCollection which contains Internet Explorer bars.")]
		public ADXIEBarCollection Bars 
		{
			// Returns the bars collection created with this module as its owner.
			get 
			{
				ADXIEBarCollection ret;
				lock(this) 
				{
					ret = bars;
				}
				return ret;
			}
		}

		/// <summary>
		/// Returns an ADXIEToolBarCollection collection of Internet Explorer toolbars.
		/// </summary>
		/// <seealso cref="ADXIEBar"/>
		/// <seealso cref="ADXIEBarCollection"/>		
		/// <seealso cref="ADXIEToolBar"/>
		[Browsable(true)]
		[Category("Add-in Express IE Module")]
		[Description("Returns an ADXIEToolBarCollection collection of Internet Explorer toolbars.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public ADXIEToolBarCollection ToolBars 
		{
			// Returns the toolbars collection created with this module as its owner.
			get 
			{
				ADXIEToolBarCollection ret;
				lock(this) 
				{
					ret = toolbars;
				}
				return ret;
			}
		}

		/// <summary>
		///  Returns or sets the name of the module.
		/// </summary>
		/// <seealso cref="HandleShortcuts"/>
		[Category("Add-in Express IE Module")]
		[Description("Returns or sets the name of the module.")]
		[DefaultValue("")]
		[Browsable(true)]
		public string ModuleName 
		{
			get 
			{
				string ret;
				lock(this) 
				{
					ret = moduleName;
				}
				return ret;
			}
			// Null or empty values are ignored, so the name can be changed but never cleared. For
			// example, setting "" after "Tools" leaves "Tools".
			set 
			{
				lock(this) 
				{
                    if (!string.IsNullOrEmpty(value))
					    moduleName = value;
				}
			}
		}

		/// <summary>
		///  Returns or sets a boolean value specifying if keyboard shortcuts are processed by the add-on.
		/// </summary>
		/// <seealso cref="ModuleName"/>
		[Category("Add-in Express IE Module")]
		[Description("Returns or sets a booleanvalue specifying if keyboard shortcuts are processed by the add-on.")]
		[Browsable(true)]
		[DefaultValue(false)]
		public bool HandleShortcuts 
		{
			get 
			{
				bool ret;
				lock(this) 
				{
					ret = handleShortcuts;
				}
				return ret;
			}
			set 
			{
				lock(this) 
				{
					handleShortcuts = value;
				}
			}
		}
		
		/// <summary>
		///  Returns the WebBrowser object.
		/// </summary>
		/// <remarks>
		/// Use the IEObj property to work with the WebBrowser object directly.
		/// </remarks>
		/// <seealso cref="NativeWindowHandle"/>
		[Browsable(false)]
		public object IEObj 
		{
			// Returns the stored browser reference as is; unlike HTMLDocumentObj, no COM reference
			// is released or fetched here.
			get 
			{ 
				object ret;
				lock(this) 
				{
					ret = this.ieObj;
				}
				return ret;
			}
		}

		/// <summary>
		/// Returns the HTML document object of the WebBrowser object.
		/// </summary>
		/// <seealso cref="IEObj"/>
		[Browsable(false)]
		public object HTMLDocumentObj 
		{
			get 
			{
                object ret;
				lock(this) 
				{
                    // Releases the document wrapper fetched by the previous read and ignores any
                    // failure. The finally block clears the field, so it never keeps a released
                    // reference.
                    if (htmlDocObj != null)
                    {
                        try
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(htmlDocObj);
                        }
                        catch { }
                        finally
                        {
                            htmlDocObj = null;
                        }
                    }
					if (ieObj != null)
					{
						// Document is read by late binding through reflection on the COM object,
						// so no interop type for the browser is needed. The result is kept in
						// htmlDocObj so the next read can release it, and each read makes a fresh
						// COM call.
						htmlDocObj = ieObj.GetType().InvokeMember("Document", System.Reflection.BindingFlags.GetProperty, null, ieObj, null);
						ret = htmlDocObj;
					} 
					else 
						ret = null;
				}
				return ret;
			}
		}

		/// <summary>
		/// Returns the native window handle.
		/// </summary>
		/// <seealso cref="IEObj"/>
		[Browsable(false)]
		public IntPtr NativeWindowHandle 
		{
			get 
			{
				lock(this) 
				{
					// Returning from inside the lock still releases the monitor. With no native
					// window the result is IntPtr.Zero.
					if (nativeWindow != null)
						return nativeWindow.Handle;
				}
				return IntPtr.Zero;
			}
		}

		/// <summary>
		/// Returns the handle of the tab window.
		/// </summary>
		/// <seealso cref="IEObj"/>
		/// <seealso cref="MainWindowHandle"/>
		/// <seealso cref="NativeWindowHandle"/>
		[Browsable(false)]
		public IntPtr ParentHandle 
		{
			get 
			{ 
				IntPtr ret;
				lock(this) 
				{ 
					ret = hwndTabWindow;
				}
				return ret;
			}
		}

		/// <summary>
		/// Returns the main window handle.
		/// </summary>
		/// <seealso cref="IEObj"/>
		/// <seealso cref="NativeWindowHandle"/>
		[Browsable(false)]
		public IntPtr MainWindowHandle 
		{
			get 
			{ 
				IntPtr ret;
				lock(this) 
				{ 
					ret = hwndParent;
				}
				return ret;
			}
		}

		/// <summary>
		/// Returns the thread id of the component.
		/// </summary>
		/// <seealso cref="IEObj"/>
		/// <seealso cref="MainWindowHandle"/>
		/// <seealso cref="NativeWindowHandle"/>
		[Browsable(false)]
		public int ThreadID 
		{
			get 
			{ 
				int ret;
				lock(this) 
				{ 
					ret = currentThread;
				}
				return ret;
			}
		}

		/// <summary>
		/// Returns the major version of Internet Explorer.
		/// </summary>
		/// <remarks>
		/// Use the IEVersion property to retrieve the major version of Internet Explorer.
		/// </remarks>
		/// <seealso cref="MainWindowHandle"/>
		/// <seealso cref="NativeWindowHandle"/>
		/// <seealso cref="ThreadID"/>
		[Browsable(false)]
		public int IEVersion 
		{
			// Read without a lock, unlike the other state properties.
			get 
			{ 
				return ieVersion;
			}
		}

		/// <summary>
		/// Returns the number of modules in the add-on.
		/// </summary>
		/// <seealso cref="GetModuleByIndex"/>
		/// <seealso cref="GetModuleByThread"/>
		/// <seealso cref="GetModuleIndex"/>
		public int GetModuleCount()
		{
            // The registry object itself is the lock shared by all modules, so counts and lookups
            // see it in a consistent state.
            int ret;
			lock(CurrentInstance) 
			{
                ret = CurrentInstance.Count;
			}
			return ret;
		}

		/// <summary>
		/// Returns the ADXIEModule object with a given index.
		/// </summary>
		/// <seealso cref="GetModuleCount"/>
		/// <seealso cref="GetModuleByThread"/>
		/// <seealso cref="GetModuleIndex"/>
		public ADXIEModule GetModuleByIndex(int index)
		{
			ADXIEModule ret;
			lock(CurrentInstance) 
			{
				// The index counts into the registry's value list, in the same order whose
				// positions GetModuleIndex reports.
				ret = CurrentInstance.GetValueList()[index] as ADXIEModule;
			}
			return ret;
		}

		/// <summary>
		/// Returns the ADXIEModule object that responds to a given thread.
		/// </summary>
		/// <seealso cref="GetModuleCount"/>
		/// <seealso cref="GetModuleByIndex"/>
		/// <seealso cref="GetModuleIndex"/>
		public ADXIEModule GetModuleByThread(int threadId) 
		{
			ADXIEModule ret;
			lock(CurrentInstance) 
			{
				// Looks the module up by thread id. The as cast yields null when the stored value
				// is null or not an ADXIEModule.
				ret = CurrentInstance[threadId] as ADXIEModule;
			}
			return ret;
		}

		/// <summary>
		/// Returns the index of the ADXIEModule object that responds to the current thread.
		/// </summary>
		/// <seealso cref="GetModuleCount"/>
		/// <seealso cref="GetModuleByIndex"/>
		/// <seealso cref="GetModuleByThread"/>
		public int GetModuleIndex()
		{
            int ret;
			lock(CurrentInstance) 
			{
				// Uses the thread id this module captured at construction rather than the caller's
				// thread, so it reports this module's position whichever thread asks.
				ret = CurrentInstance.IndexOfKey(currentThread);
			}
			return ret;
		}

        public bool IsTabbedBrowsingEnabled()
        {
            bool ret;
            lock (this)
            {
                ret = Globals.IsTabbedBrowsingEnabled();
            }
            return ret;
        }
        
        public bool IsQuickTabsEnabled()
        {
            bool ret;
            lock (this)
            {
                ret = Globals.IsQuickTabsEnabled();
            }
            return ret;
        }
        
        public bool IsTabActive()
        {
            bool ret;
            lock (this)
            {
                // IsWindowVisible's result is compared with 1, so the tab counts as active only
                // while its window is visible. A zero handle is reported as inactive.
                ret = (Win32.IsWindowVisible(hwndTabWindow) == 1);
            }
            return ret;
        }
        
        public void TabActivate()
        {
            lock (this)
            {
                // The nested checks lock this again, which is allowed because Monitor locks are
                // reentrant. Nothing is sent unless both tabbed browsing and quick tabs are
                // enabled.
                if (IsTabbedBrowsingEnabled() && IsQuickTabsEnabled())
                {
                    // Skips the message when the tab window is already visible, so activating the
                    // current tab sends nothing.
                    if (Win32.IsWindowVisible(hwndTabWindow) != 1)
                        SendMessage(TabCommandMessage, (IntPtr)TabActivateCommand, IntPtr.Zero);
                }
            }
        }
        
        public void TabNext()
        {
            lock (this)
            {
                if (IsTabbedBrowsingEnabled() && IsQuickTabsEnabled())
                {
                    // Sent once both settings are on; unlike TabActivate there is no visibility
                    // check. TabPrevious follows the same rule with TabPreviousCommand.
                    SendMessage(TabCommandMessage, (IntPtr)TabNextCommand, IntPtr.Zero);
                }
            }
        }
        
        public void TabPrevious()
        {
            lock (this)
            {
                if (IsTabbedBrowsingEnabled() && IsQuickTabsEnabled())
                {
                    SendMessage(TabCommandMessage, (IntPtr)TabPreviousCommand, IntPtr.Zero);
                }
            }
        }

		protected override void Dispose(bool disposing) 
		{
            // The flag is set before any cleanup. A second call, or one re-entered from a
            // component disposal below, skips straight to base.Dispose.
            if (!disposed)
            {
                disposed = true;
                try
                {
                    lock (CurrentInstance)
                    {
                        // Only a connected module removes its thread's entry from the shared
                        // registry.
                        if ((CurrentInstance != null) && connected)
                        {
                            CurrentInstance.Remove(currentThread);
                        }
                    }

                    // Each owned collection is disposed if present; all four were created in
                    // InitializeComponent with this module as owner.
                    if (bars != null)
                    {
                        bars.Dispose();
                    }
                    if (toolbars != null)
                    {
                        toolbars.Dispose();
                    }
                    if (commands != null)
                    {
                        commands.Dispose();
                    }
                    if (menuCommands != null)
                    {
                        menuCommands.Dispose();
                    }
                    // The lookup tables are emptied rather than set to null.
                    cmbByTag.Clear();
                    crlByShortcut.Clear();

                    // The list is null once the last browser-event handler has been removed.
                    if (m_aEventSinkHelpers != null)
                        m_aEventSinkHelpers.Clear();
                    if (nativeWindow != null)
                    {
                        nativeWindow.Dispose();
                    }
                    // Each hook is unhooked and reset to 0, the value these checks treat as no
                    // hook installed.
                    if (hostWndHook != 0)
                    {
                        Win32.UnhookWindowsHookEx(hostWndHook);
                        hostWndHook = 0;
                    }
                    if (currentWndHook != 0)
                    {
                        Win32.UnhookWindowsHookEx(currentWndHook);
                        currentWndHook = 0;
                    }
                    if (ieServerHook != 0)
                    {
                        Win32.UnhookWindowsHookEx(ieServerHook);
                        ieServerHook = 0;
                    }
                    // Disconnects the context-menu subclass and drops the reference so it is not
                    // used again.
                    if (ctxSubClass != null)
                    {
                        ctxSubClass.Disconnect();
                        ctxSubClass = null;
                    }
                    // Handles are freed only when allocated, because GCHandle.Free on an
                    // unallocated handle throws InvalidOperationException.
                    if (keyboardProcHandle1.IsAllocated)
                    {
                        keyboardProcHandle1.Free();
                    }
                    if (sendAsyncProcHandle.IsAllocated)
                    {
                        sendAsyncProcHandle.Free();
                    }
                    if (ieServerProcHandle.IsAllocated)
                    {
                        ieServerProcHandle.Free();
                    }
                    if (htmlEvents != null)
                    {
                        htmlEvents.Dispose();
                    }
                    // Components are taken from the front one at a time, removed from the
                    // container and disposed. Exceptions are swallowed, and the loop keeps going
                    // while any component remains.
                    if (GetContainer() != null)
                    {
                        while (GetContainer().Components.Count > 0)
                        {
                            try
                            {
                                IComponent component = GetContainer().Components[0];
                                GetContainer().Remove(component);
                                component.Dispose();
                            }
                            catch { }
                        }
                    }
                }
                finally
                {
                    // Placed in finally so finalization is suppressed even if cleanup throws.
                    GC.SuppressFinalize(this);
                }
            }
			// Runs on every call, including repeated ones, so the Component base always sees
			// Dispose.
			base.Dispose(disposing);
		}

		/// <summary>
		/// Records the creating thread's id, then creates the event-sink list and the SortedList
		/// tables cmbByTag and crlByShortcut. It also builds the four collections, passing this
		/// module as their owner.
		/// </summary>
		private void InitializeComponent()
		{
			currentThread = Win32.GetCurrentThreadId();

			m_aEventSinkHelpers = new System.Collections.ArrayList();
			cmbByTag = new System.Collections.SortedList();
			crlByShortcut = new System.Collections.SortedList();

			bars =  new ObroVik.IE.ADXIEBarCollection(this);
			toolbars =  new ObroVik.IE.ADXIEToolBarCollection(this);
			commands =  new ObroVik.IE.ADXIECommandCollection(this);
			menuCommands = new ObroVik.IE.ADXIEContextMenuCommandCollection(this);
		}

		Guid s_ManagedCategoryGuid = new Guid("{62C8FE65-4EBB-45e7-B440-6E39B2CDBF29}");
	}
	#endregion
}
