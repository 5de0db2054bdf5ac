/*
 * Declares the state and the public browser events of a COM-visible component that implements
 * IObjectWithSite and the event interface ADXIEWebBrowserEvents_Event. Each public event except
 * OnQuit keeps its subscribers in a private delegate field. Under lock(this), its accessors also
 * attach a matching Do* forwarder to the interface event of the same name, so the two lists grow
 * and shrink together. OnQuit only stores its handler, and several other handler fields have no
 * accessors here at all. The remaining fields hold the site, native hook handles with the callback
 * delegates and GCHandles that must outlive them, command and toolbar collections,
 * connection-point objects for event sinks, and timers.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Security;
using System.Reflection.Emit;
using System.Runtime.CompilerServices;

namespace ObroVik.IE
{
	[
    ComVisible(true), ClassInterface(ClassInterfaceType.None), 
    Designer(typeof(IEModuleDesigner), typeof(System.ComponentModel.Design.IRootDesigner)),
	DesignTimeVisible(false),
    ToolboxItem(false), Guid("CD168C87-348D-44f7-AD5F-7742F2C0D52C")
    ]
    public partial class ADXIEModule : Component, IObjectWithSite, ADXIEWebBrowserEvents_Event
    {
        #region Component Categories stuff
        /// <summary>
        /// mscoree.dll is the runtime shim that COM loads as the in-process server for managed
        /// classes, in place of the assembly itself.
        /// </summary>
        private const string strMsCorEEFileName = "mscoree.dll";
        /// <summary>
        /// Registry subkey where COM component categories are listed by their GUID.
        /// </summary>
        private const string strComponentCategorySubKey = "Component Categories";
        private const string strManagedCategoryDescription = ".NET Category";
        /// <summary>
        /// COM ThreadingModel value that lets the object be created in either a single-threaded or
        /// a multithreaded apartment.
        /// </summary>
        private const string strManagedTypeThreadingModel = "Both";
        /// <summary>
        /// Keep this value fixed. Registry entries written with it are matched by exact GUID, so a
        /// changed value no longer matches them.
        /// </summary>
        private const string strManagedCategoryGuid = "{62C8FE65-4EBB-45e7-B440-6E39B2CDBF29}";
        private bool disposed = false;
        private const string strDocStringPrefix = "";
        #endregion

        private const string strRecordRootName = "Record";

        private object ieObj;
        /// <summary>
        /// IObjectWithSite, which this class implements, is the COM contract through which a host
        /// hands over its site object. This field is typed for COM-style service queries on such a
        /// site.
        /// </summary>
        private IServiceProviderCOM BandObjectSite;
        private int currentThread;
        /// <summary>
        /// A GCHandle keeps its target alive until Free is called. Each allocated handle must be
        /// freed exactly once, or its target is never collected.
        /// </summary>
        private GCHandle keyboardProcHandle1;
        /// <summary>
        /// The free-exactly-once rule for keyboardProcHandle1 holds for these two handles as well.
        /// A GCHandle that was never allocated reports IsAllocated as false, which is how an
        /// unallocated handle can be told apart from one that still needs Free.
        /// </summary>
        private GCHandle sendAsyncProcHandle;
        private GCHandle ieServerProcHandle;

        private ADXIEModule.InternalMessaging nativeWindow;
        private ADXIEBarCollection bars;
        private ADXIEToolBarCollection toolbars;
        private ADXIECommandCollection commands;
        private ADXIEContextMenuCommandCollection menuCommands;

		#region Custom Add-ins.
		/// <summary>
		/// Each public browser event below keeps its subscribers in a private field and also
		/// attaches its Do* method to the interface event of the same name. Add and remove must
		/// stay mirror images so both lists change together.
		/// </summary>
		private ADXIEBeforeNavigate2_EventHandler beforeNavigate2Handlers;
        
		/// <summary>
		/// Category and Description only feed design-time tools such as the property grid's event
		/// list. They change nothing at run time.
		/// </summary>
		[Category("Add-in Express IE Application"), Description(" Fires before a navigation occurs in the given object (on either a window or frameset element).")]
        public event ADXIEBeforeNavigate2_EventHandler BeforeNavigate2
        {
			add 
			{
				// All these accessors take the monitor of the module instance. Adds and removes
				// for every event therefore serialize against each other and against any code that
				// locks the same instance.
				lock(this)
				{
					// The cast reaches the interface event, whose delegate type is the _Internal
					// one. Without it the name binds to this public event, and the _Internal
					// delegate would not fit its type.
					beforeNavigate2Handlers += value;
					((ADXIEWebBrowserEvents_Event)this).BeforeNavigate2 += new ADXIEBeforeNavigate2EventHandler_Internal(DoBeforeNavigate2);
				}
            }
			// A freshly created DoBeforeNavigate2 delegate still removes an attached one, because
			// delegates compare equal when their target and method match. Removal drops the last
			// matching entry. For example, with three subscribers the interface event holds three
			// copies, and one remove leaves two.
			remove 
			{
				lock(this)
				{
					// Undoes exactly what add did: one handler leaves the public field and one
					// DoBeforeNavigate2 leaves the interface event, under the same lock.
					beforeNavigate2Handlers -= value;
					((ADXIEWebBrowserEvents_Event)this).BeforeNavigate2 -= new ADXIEBeforeNavigate2EventHandler_Internal(DoBeforeNavigate2);
				}
            }
        }
		/// <summary>
		/// ClientToHostWindow and the events after it follow the BeforeNavigate2 pairing. A change
		/// to one accessor needs the matching change in its counterpart.
		/// </summary>
		private ADXIEClientToHostWindow_EventHandler clientToHostWindow;
        
		[Category("Add-in Express IE Application"), Description(" Fires to request that the client window size be converted to the host window size.")]
        public event ADXIEClientToHostWindow_EventHandler ClientToHostWindow
        {
			add 
			{
				lock(this)
				{
					// Adding a null handler leaves clientToHostWindow unchanged, because combining
					// a delegate with null yields the other delegate. The next line still attaches
					// one more DoClientToHostWindow copy.
					clientToHostWindow += value;
					((ADXIEWebBrowserEvents_Event)this).ClientToHostWindow += new ADXIEClientToHostWindowEventHandler_Internal(DoClientToHostWindow);
				}
            }
			remove 
			{
				lock(this)
				{
					clientToHostWindow -= value;
					((ADXIEWebBrowserEvents_Event)this).ClientToHostWindow -= new ADXIEClientToHostWindowEventHandler_Internal(DoClientToHostWindow);
				}
            }
        }
		private ADXIECommandStateChange_EventHandler commandStateChange;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the enabled state of a command changes.")]
        public event ADXIECommandStateChange_EventHandler CommandStateChange
        {
			add 
			{
				lock(this)
				{
					// A handler added twice sits twice in commandStateChange, and each add
					// attaches its own DoCommandStateChange. For example, adding H twice gives H,H
					// here and two forwarder copies; removing H once leaves one H and one copy, so
					// the counts stay in step.
					commandStateChange += value;
					((ADXIEWebBrowserEvents_Event)this).CommandStateChange += new ADXIECommandStateChangeEventHandler_Internal(DoCommandStateChange);
				}
            }
			remove 
			{
				lock(this)
				{
					commandStateChange -= value;
					((ADXIEWebBrowserEvents_Event)this).CommandStateChange -= new ADXIECommandStateChangeEventHandler_Internal(DoCommandStateChange);
				}
            }
        }
		private ADXIEDocumentComplete_EventHandler documentComplete;
        
		[Category("Add-in Express IE Application"), Description(" Fires when a document has been completely loaded and initialized.")]
        public event ADXIEDocumentComplete_EventHandler DocumentComplete
        {
			add 
			{
				lock(this)
				{
					// Delegates are immutable, so += builds a new invocation list and stores it in
					// documentComplete. Code that read the field before this line keeps invoking
					// the old list.
					documentComplete += value;
					((ADXIEWebBrowserEvents_Event)this).DocumentComplete += new ADXIEDocumentCompleteEventHandler_Internal(DoDocumentComplete);
				}
            }
			remove 
			{
				lock(this)
				{
					documentComplete -= value;
					((ADXIEWebBrowserEvents_Event)this).DocumentComplete -= new ADXIEDocumentCompleteEventHandler_Internal(DoDocumentComplete);
				}
            }
        }
		private ADXIEDownloadBegin_EventHandler downloadBegin;
        
		[Category("Add-in Express IE Application"), Description(" Fires when a navigation operation begins.")]
        public event ADXIEDownloadBegin_EventHandler DownloadBegin
        {
			add 
			{
				lock(this)
				{
					downloadBegin += value;
					((ADXIEWebBrowserEvents_Event)this).DownloadBegin += new ADXIEDownloadBeginEventHandler_Internal(DoDownloadBegin);
				}
            }
			remove 
			{
				lock(this)
				{
					// Once the last handler is removed, downloadBegin becomes null rather than an
					// empty delegate, so any code that invokes the field has to check for null
					// first.
					downloadBegin -= value;
					((ADXIEWebBrowserEvents_Event)this).DownloadBegin -= new ADXIEDownloadBeginEventHandler_Internal(DoDownloadBegin);
				}
            }
        }
		private ADXIEDownloadComplete_EventHandler downloadComplete;
        
		[Category("Add-in Express IE Application"), Description(" Fires when a navigation operation finishes, is halted, or fails.")]
        public event ADXIEDownloadComplete_EventHandler DownloadComplete
        {
			add 
			{
				lock(this)
				{
					// Handlers run in the order they were added, because += appends to the end of
					// the invocation list.
					downloadComplete += value;
					((ADXIEWebBrowserEvents_Event)this).DownloadComplete += new ADXIEDownloadCompleteEventHandler_Internal(DoDownloadComplete);
				}
            }
			remove 
			{
				lock(this)
				{
					downloadComplete -= value;
					((ADXIEWebBrowserEvents_Event)this).DownloadComplete -= new ADXIEDownloadCompleteEventHandler_Internal(DoDownloadComplete);
				}
            }
        }
		private ADXIEFileDownload_EventHandler fileDownload;
        
		[Category("Add-in Express IE Application"), Description(" Fires to indicate that a file download is about to occur. If a file download dialog box can be displayed, this event fires prior to the appearance of the dialog box.")]
        public event ADXIEFileDownload_EventHandler FileDownload
        {
			add 
			{
				lock(this)
				{
					fileDownload += value;
					((ADXIEWebBrowserEvents_Event)this).FileDownload += new ADXIEFileDownloadEventHandler_Internal(DoFileDownload);
				}
            }
			remove 
			{
				lock(this)
				{
					fileDownload -= value;
					((ADXIEWebBrowserEvents_Event)this).FileDownload -= new ADXIEFileDownloadEventHandler_Internal(DoFileDownload);
				}
            }
        }
		private ADXIENavigateComplete2_EventHandler navigateComplete2;
        
		[Category("Add-in Express IE Application"), Description(" Fires after a navigation to a link is completed on a window element or a frameSet element.")]
        public event ADXIENavigateComplete2_EventHandler NavigateComplete2
        {
			add 
			{
				lock(this)
				{
					// Invoking a multicast delegate directly stops at the first handler that
					// throws, so in that case later navigateComplete2 subscribers would not run.
					navigateComplete2 += value;
					((ADXIEWebBrowserEvents_Event)this).NavigateComplete2 += new ADXIENavigateComplete2EventHandler_Internal(DoNavigateComplete2);
				}
            }
			remove 
			{
				lock(this)
				{
					navigateComplete2 -= value;
					((ADXIEWebBrowserEvents_Event)this).NavigateComplete2 -= new ADXIENavigateComplete2EventHandler_Internal(DoNavigateComplete2);
				}
            }
        }
		private ADXIENavigateError_EventHandler navigateError;
        
		[Category("Add-in Express IE Application"), Description(" Fires when an error occurs during navigation.")]
        public event ADXIENavigateError_EventHandler NavigateError
        {
			add 
			{
				lock(this)
				{
					navigateError += value;
					((ADXIEWebBrowserEvents_Event)this).NavigateError += new ADXIENavigateErrorEventHandler_Internal(DoNavigateError);
				}
            }
			remove 
			{
				lock(this)
				{
					navigateError -= value;
					((ADXIEWebBrowserEvents_Event)this).NavigateError -= new ADXIENavigateErrorEventHandler_Internal(DoNavigateError);
				}
            }
        }
		/// <summary>
		/// NewWindow2 and NewWindow3 keep separate lists. Subscribing to one attaches only
		/// DoNewWindow2 or DoNewWindow3, and a handler wanting both must subscribe to each event.
		/// </summary>
		private ADXIENewWindow2_EventHandler newWindow2;
        
		[Category("Add-in Express IE Application"), Description(" Fires when a new window is to be created.")] public event ADXIENewWindow2_EventHandler NewWindow2
        {
			add 
			{
				lock(this)
				{
					newWindow2 += value;
					((ADXIEWebBrowserEvents_Event)this).NewWindow2 += new ADXIENewWindow2EventHandler_Internal(DoNewWindow2);
				}
            }
			remove 
			{
				lock(this)
				{
					newWindow2 -= value;
					((ADXIEWebBrowserEvents_Event)this).NewWindow2 -= new ADXIENewWindow2EventHandler_Internal(DoNewWindow2);
				}
            }
        }
		private ADXIENewWindow3_EventHandler newWindow3;
        
		[Category("Add-in Express IE Application"), Description(" Raised when a new window is to be created. Extends NewWindow2 with additional information about the new window.")]
        public event ADXIENewWindow3_EventHandler NewWindow3
        {
			add 
			{
				lock(this)
				{
					newWindow3 += value;
					((ADXIEWebBrowserEvents_Event)this).NewWindow3 += new ADXIENewWindow3EventHandler_Internal(DoNewWindow3);
				}
            }
			remove 
			{
				lock(this)
				{
					newWindow3 -= value;
					((ADXIEWebBrowserEvents_Event)this).NewWindow3 -= new ADXIENewWindow3EventHandler_Internal(DoNewWindow3);
				}
            }
        }
		/// <summary>
		/// OnFullScreen, OnMenuBar, OnStatusBar, OnTheaterMode, OnToolBar and OnVisible all use the
		/// paired pattern. OnQuit, which sits among them, is the one that does not.
		/// </summary>
		private ADXIEOnFullScreen_EventHandler onFullScreen;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the FullScreen property is changed.")]
        public event ADXIEOnFullScreen_EventHandler OnFullScreen
        {
			add 
			{
				lock(this)
				{
					onFullScreen += value;
					((ADXIEWebBrowserEvents_Event)this).OnFullScreen += new ADXIEOnFullScreenEventHandler_Internal(DoOnFullScreen);
				}
            }
			remove 
			{
				lock(this)
				{
					onFullScreen -= value;
					((ADXIEWebBrowserEvents_Event)this).OnFullScreen -= new ADXIEOnFullScreenEventHandler_Internal(DoOnFullScreen);
				}
            }
        }
		private ADXIEOnMenuBar_EventHandler onMenuBar;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the MenuBar property is changed.")]
        public event ADXIEOnMenuBar_EventHandler OnMenuBar
        {
			add 
			{
				lock(this)
				{
					onMenuBar += value;
					((ADXIEWebBrowserEvents_Event)this).OnMenuBar += new ADXIEOnMenuBarEventHandler_Internal(DoOnMenuBar);
				}
            }
			remove 
			{
				lock(this)
				{
					onMenuBar -= value;
					((ADXIEWebBrowserEvents_Event)this).OnMenuBar -= new ADXIEOnMenuBarEventHandler_Internal(DoOnMenuBar);
				}
            }
        }
        /// <summary>
        /// OnQuit differs from the events around it: its accessors only store the handler and
        /// attach nothing to the interface event.
        /// </summary>
        private ADXIEOnQuit_EventHandler onQuit;
        
		[Category("Add-in Express IE Application"), Description(" Fires before the Microsoft Internet Explorer application quits.")] public event ADXIEOnQuit_EventHandler OnQuit
        {
			// Synchronized on an instance accessor locks this, the same monitor the lock(this)
			// blocks use. OnQuit changes therefore serialize with the other events.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				// Nothing is attached to the interface OnQuit event here, so onQuit is reached
				// only by code that reads and invokes this field itself.
				onQuit += value;
			}
			// The remove accessor takes the same monitor as add, so an add and a remove on OnQuit
			// never interleave with each other or with the lock(this) accessors.
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				onQuit -= value;
			}
        }
		private ADXIEOnStatusBar_EventHandler onStatusBar;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the StatusBar property is changed.")]
        public event ADXIEOnStatusBar_EventHandler OnStatusBar
        {
			add 
			{
				lock(this)
				{
					onStatusBar += value;
					((ADXIEWebBrowserEvents_Event)this).OnStatusBar += new ADXIEOnStatusBarEventHandler_Internal(DoOnStatusBar);
				}
            }
			remove 
			{
				lock(this)
				{
					onStatusBar -= value;
					((ADXIEWebBrowserEvents_Event)this).OnStatusBar -= new ADXIEOnStatusBarEventHandler_Internal(DoOnStatusBar);
				}
            }
        }
		private ADXIEOnTheaterMode_EventHandler onTheaterMode;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the TheaterMode property is changed.")]
        public event ADXIEOnTheaterMode_EventHandler OnTheaterMode
        {
			add 
			{
				lock(this)
				{
					onTheaterMode += value;
					((ADXIEWebBrowserEvents_Event)this).OnTheaterMode += new ADXIEOnTheaterModeEventHandler_Internal(DoOnTheaterMode);
				}
            }
			remove 
			{
				lock(this)
				{
					onTheaterMode -= value;
					((ADXIEWebBrowserEvents_Event)this).OnTheaterMode -= new ADXIEOnTheaterModeEventHandler_Internal(DoOnTheaterMode);
				}
            }
        }
		private ADXIEOnToolBar_EventHandler onToolBar;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the ToolBar property is changed.")]
        public event ADXIEOnToolBar_EventHandler OnToolBar
        {
			add 
			{
				lock(this)
				{
					onToolBar += value;
					((ADXIEWebBrowserEvents_Event)this).OnToolBar += new ADXIEOnToolBarEventHandler_Internal(DoOnToolBar);
				}
            }
			remove 
			{
				lock(this)
				{
					onToolBar -= value;
					((ADXIEWebBrowserEvents_Event)this).OnToolBar -= new ADXIEOnToolBarEventHandler_Internal(DoOnToolBar);
				}
            }
        }
		private ADXIEOnVisible_EventHandler onVisible;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the Visible property is changed.")]
        public event ADXIEOnVisible_EventHandler OnVisible
        {
			add 
			{
				lock(this)
				{
					onVisible += value;
					((ADXIEWebBrowserEvents_Event)this).OnVisible += new ADXIEOnVisibleEventHandler_Internal(DoOnVisible);
				}
            }
			remove 
			{
				lock(this)
				{
					onVisible -= value;
					((ADXIEWebBrowserEvents_Event)this).OnVisible -= new ADXIEOnVisibleEventHandler_Internal(DoOnVisible);
				}
            }
        }
		private ADXIEPrintTemplateInstantiation_EventHandler printTemplateInstantiation;
        
		[Category("Add-in Express IE Application"), Description(" Fires when a print template is instantiated.")]
        public event ADXIEPrintTemplateInstantiation_EventHandler PrintTemplateInstantiation
        {
			add 
			{
				lock(this)
				{
					// Instantiation and teardown are tracked in two independent fields. Removing a
					// handler from one leaves any subscription to the other untouched.
					printTemplateInstantiation += value;
					((ADXIEWebBrowserEvents_Event)this).PrintTemplateInstantiation += new ADXIEPrintTemplateInstantiationEventHandler_Internal(DoPrintTemplateInstantiation);
				}
            }
			remove 
			{
				lock(this)
				{
					printTemplateInstantiation -= value;
					((ADXIEWebBrowserEvents_Event)this).PrintTemplateInstantiation -= new ADXIEPrintTemplateInstantiationEventHandler_Internal(DoPrintTemplateInstantiation);
				}
            }
        }
		private ADXIEPrintTemplateTeardown_EventHandler printTemplateTeardown;
        
		[Category("Add-in Express IE Application"), Description(" Fires when a print template is destroyed.")]
        public event ADXIEPrintTemplateTeardown_EventHandler PrintTemplateTeardown
        {
			add 
			{
				lock(this)
				{
					printTemplateTeardown += value;
					((ADXIEWebBrowserEvents_Event)this).PrintTemplateTeardown += new ADXIEPrintTemplateTeardownEventHandler_Internal(DoPrintTemplateTeardown);
				}
            }
			remove 
			{
				lock(this)
				{
					printTemplateTeardown -= value;
					((ADXIEWebBrowserEvents_Event)this).PrintTemplateTeardown -= new ADXIEPrintTemplateTeardownEventHandler_Internal(DoPrintTemplateTeardown);
				}
            }
        }
		private ADXIEPrivacyImpactedStateChange_EventHandler privacyImpactedStateChange;
        
		[Category("Add-in Express IE Application"), Description(" Fired when an event occurs that impacts privacy, or when a user navigates away from a URL that has impacted privacy.")]
        public event ADXIEPrivacyImpactedStateChange_EventHandler PrivacyImpactedStateChange
        {
			add 
			{
				lock(this)
				{
					privacyImpactedStateChange += value;
					((ADXIEWebBrowserEvents_Event)this).PrivacyImpactedStateChange += new ADXIEPrivacyImpactedStateChangeEventHandler_Internal(DoPrivacyImpactedStateChange);
				}
            }
			remove 
			{
				lock(this)
				{
					privacyImpactedStateChange -= value;
					((ADXIEWebBrowserEvents_Event)this).PrivacyImpactedStateChange -= new ADXIEPrivacyImpactedStateChangeEventHandler_Internal(DoPrivacyImpactedStateChange);
				}
            }
        }
		private ADXIEProgressChange_EventHandler progressChange;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the progress of a download operation is updated on the object.")]
        public event ADXIEProgressChange_EventHandler ProgressChange
        {
			add 
			{
				lock(this)
				{
					progressChange += value;
					((ADXIEWebBrowserEvents_Event)this).ProgressChange += new ADXIEProgressChangeEventHandler_Internal(DoProgressChange);
				}
            }
			remove 
			{
				lock(this)
				{
					progressChange -= value;
					((ADXIEWebBrowserEvents_Event)this).ProgressChange -= new ADXIEProgressChangeEventHandler_Internal(DoProgressChange);
				}
            }
        }
		private ADXIEPropertyChange_EventHandler propertyChange;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the PutProperty method of the object changes the value of a property.")]
        public event ADXIEPropertyChange_EventHandler PropertyChange
        {
			add 
			{
				lock(this)
				{
					propertyChange += value;
					((ADXIEWebBrowserEvents_Event)this).PropertyChange += new ADXIEPropertyChangeEventHandler_Internal(DoPropertyChange);
				}
            }
			remove 
			{
				lock(this)
				{
					propertyChange -= value;
					((ADXIEWebBrowserEvents_Event)this).PropertyChange -= new ADXIEPropertyChangeEventHandler_Internal(DoPropertyChange);
				}
            }
        }
		private ADXIESetSecureLockIcon_EventHandler setSecureLockIcon;
        
		[Category("Add-in Express IE Application"), Description(" Fires when there is a change in encryption level.")]
        public event ADXIESetSecureLockIcon_EventHandler SetSecureLockIcon
        {
			add 
			{
				lock(this)
				{
					setSecureLockIcon += value;
					((ADXIEWebBrowserEvents_Event)this).SetSecureLockIcon += new ADXIESetSecureLockIconEventHandler_Internal(DoSetSecureLockIcon);
				}
            }
			remove 
			{
				lock(this)
				{
					setSecureLockIcon -= value;
					((ADXIEWebBrowserEvents_Event)this).SetSecureLockIcon -= new ADXIESetSecureLockIconEventHandler_Internal(DoSetSecureLockIcon);
				}
            }
        }
		private ADXIEStatusTextChange_EventHandler statusTextChange;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the status bar text of the object has changed.")]
        public event ADXIEStatusTextChange_EventHandler StatusTextChange
        {
			add 
			{
				lock(this)
				{
					statusTextChange += value;
					((ADXIEWebBrowserEvents_Event)this).StatusTextChange += new ADXIEStatusTextChangeEventHandler_Internal(DoStatusTextChange);
				}
            }
			remove 
			{
				lock(this)
				{
					statusTextChange -= value;
					((ADXIEWebBrowserEvents_Event)this).StatusTextChange -= new ADXIEStatusTextChangeEventHandler_Internal(DoStatusTextChange);
				}
            }
        }
		private ADXIETitleChange_EventHandler titleChange;
        
		[Category("Add-in Express IE Application"), Description(" Fires when the title of a document in the object becomes available or changes.")]
        public event ADXIETitleChange_EventHandler TitleChange
        {
			add 
			{
				lock(this)
				{
					titleChange += value;
					((ADXIEWebBrowserEvents_Event)this).TitleChange += new ADXIETitleChangeEventHandler_Internal(DoTitleChange);
				}
            }
			remove 
			{
				lock(this)
				{
					titleChange -= value;
					((ADXIEWebBrowserEvents_Event)this).TitleChange -= new ADXIETitleChangeEventHandler_Internal(DoTitleChange);
				}
            }
        }
		/// <summary>
		/// These handler fields have no event accessors in this file. None of the accessors above
		/// fills them or attaches a Do* method for WindowClosing, the WindowSet* events,
		/// SetPhishingFilterStatus or WindowStateChanged.
		/// </summary>
		private ADXIEWindowClosing_EventHandler windowClosing;
		private ADXIEWindowSetHeight_EventHandler windowSetHeight;
		private ADXIEWindowSetLeft_EventHandler windowSetLeft;
		private ADXIEWindowSetResizable_EventHandler windowSetResizable;
		private ADXIEWindowSetTop_EventHandler windowSetTop;
		private ADXIEWindowSetWidth_EventHandler windowSetWidth;
		private ADXIESetPhishingFilterStatus_EventHandler setPhishingFilterStatus;
		private ADXIEWindowStateChanged_EventHandler windowStateChanged;

        /// <summary>
        /// With COM connection points, each sink advised on a connection point is unadvised with
        /// the cookie Advise returned. Releasing the point while a sink is still advised leaves the
        /// source holding a reference to that sink.
        /// </summary>
        private ArrayList m_aEventSinkHelpers = null;
        /// <summary>
        /// Each sink helper method, such as OnVisible or WindowClosing, calls its stored delegate
        /// only when that delegate is non-null, so a sink with an unset delegate drops the
        /// notification. WindowClosing and UpdatePageStatus pass their ref arguments through, so a
        /// delegate can write cancel or the page values back to the caller.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint = null;
        /// <summary>
        /// Under the COM contract, IConnectionPointContainer.FindConnectionPoint returns the
        /// connection point for one outgoing interface, looked up by its IID. Both fields start
        /// null.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer = null;
        #endregion

        private bool handleShortcuts;
        /// <summary>
        /// Components added to a System.ComponentModel container are disposed when the container
        /// itself is disposed.
        /// </summary>
        private System.ComponentModel.IContainer ieComponents;
        /// <summary>
        /// SortedList needs unique, non-null keys. Adding a duplicate key or a null key throws
        /// ArgumentException or ArgumentNullException, while the indexer setter overwrites a
        /// duplicate silently.
        /// </summary>
        private SortedList crlByShortcut;
        /// <summary>
        /// The same unique, non-null key rule as crlByShortcut applies. Entries stay sorted by key,
        /// so index order is key order, not insertion order.
        /// </summary>
        private SortedList cmbByTag;
        private int hostWndHook;
        private int currentWndHook;
        private int ieServerHook;
        /// <summary>
        /// A delegate handed to native code as a callback must stay referenced from managed code
        /// while native code may still call it. Otherwise the garbage collector can reclaim it and
        /// the next native call lands on freed code.
        /// </summary>
        private Win32.KeyboardHookProc keyboardProc1;
        /// <summary>
        /// The callback-lifetime rule for keyboardProc1 applies to these two delegates too. Each
        /// must stay referenced here for as long as native code can still call it.
        /// </summary>
        private Win32.SendAsyncProc sendAsyncProc;
        private Win32.CallWndHookProc ieServerHookProc;
        internal bool connected;
        private ADXIEHTMLDocEvents htmlEvents;
        /// <summary>
        /// The explicit 0 matches the default an int field gets anyway. Field initializers run
        /// before any constructor body, so both fields start at 0 whichever constructor is used.
        /// </summary>
        private int atomId = 0;
        private int ieVersion = 0;
        private uint mainProcessId;
        private uint tabProcessId;

        #region Timers for Back and Forward
        private MyTimer tmPrev;
        private MyTimer tmNext;
        private MyTimer tmActivate;
        #endregion

        private ContextMenuSubClass ctxSubClass;
        internal MainMenuSubClass mainMenuSubClass;

        /// <summary>
        /// Module-level handler fields with no accessors in this file. Five of them, onDisconnect,
        /// onTabMoved, onTabActivated, onTabCreated and onTabClosed, are plain EventHandler and
        /// carry only sender and EventArgs. The others use their own delegate types.
        /// </summary>
        private ADXIEConnect_EventHandler onConnect;
        private EventHandler onDisconnect;
        private ADXIESendMessage_EventHandler onSendMessage;
        private ADXIEError_EventHandler onError;
        private ADXIETabChanging_EventHandler onTabChanging;
        private ADXIETabChanged_EventHandler onTabChanged;
        private EventHandler onTabMoved;
        private EventHandler onTabActivated;
        private EventHandler onTabCreated;
        private EventHandler onTabClosed;

        private object htmlDocObj = null;
	}
}
