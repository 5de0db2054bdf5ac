using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;
using Microsoft.Win32;

namespace ObroVik.IE
{
	public partial class ADXIEModule : Component, IObjectWithSite, ADXIEWebBrowserEvents_Event
	{
		/// <summary>
		/// The connected modules of this process, one per IE tab thread, keyed by the thread id.
		/// Code that reads or changes the table locks the table itself.
		/// </summary>
		public static readonly SortedList CurrentInstance = new SortedList();

		/// <summary>
		/// Posted by ContextMenuSubClass when a custom context-menu item was chosen: wParam is the
		/// item id, lParam the click point in the page (Y in the high word, X in the low word).
		/// </summary>
		private const int ContextMenuClickMessage = 0x2E2C;
		private const int WM_USER = 0x400;
		private const string BHOKeyName = @"Software\Microsoft\Windows\CurrentVersion\Explorer\Browser Helper Objects\";
		private const string ToolbarKeyName = @"SOFTWARE\Microsoft\Internet Explorer\Toolbar";
		private const string ExplorerBarsKeyName = @"Software\Microsoft\Internet Explorer\Explorer Bars\";
		private const string ExtensionsKeyName = @"Software\Microsoft\Internet Explorer\Extensions\";
		private const string MenuExtKeyName = @"Software\Microsoft\Internet Explorer\MenuExt\";
		private const string ExplorerBarCategoryKeyName = @"Implemented Categories\{00021493-0000-0000-C000-000000000046}";
		/// <summary>
		/// The CLSID IE gives its toolbar button and menu item extensions.
		/// </summary>
		private const string ExtensionClsid = "{1FBA04EE-3024-11D2-8F1F-0000F87ABD16}";

		#region Errors

		/// <summary>
		/// Raises OnError; unless a handler sets Handled, the error dialog is shown. Exceptions
		/// wrapped as ADXIEExternalException come from add-on code, the rest from the library.
		/// </summary>
		internal void DoError(object sender, Exception e)
		{
			ADXIEErrorEventArgs eventArgs = new ADXIEErrorEventArgs(e);
			if (onError != null)
			{
				onError(eventArgs);
			}
			if (!eventArgs.Handled)
			{
				string strDetails;
				if (e is ADXIEExternalException)
					strDetails = string.Format("An error occured in the code of the {0} Browser extension. See 'Details' section to get more detailed information about the error.", moduleName);
				else
					strDetails = "An error occured in the code of the library. See 'Details' section to get more detailed information about the error.";
				OBDELIXExceptionManager.ShowDialog(string.Format("{0} error: the Browser extension has fired an exception. ", sender.GetType().FullName), strDetails, e, MessageBoxButtons.OK, MessageBoxIcon.Error, OBDELIXExceptionManager.UserErrorDefaultButton.Default);
			}
		}

		/// <summary>
		/// Calls the handlers of a module event; an exception from add-on code goes to DoError.
		/// Values a handler gives back through ref parameters are left in args.
		/// </summary>
		private void Raise(Delegate handlers, params object[] args)
		{
			if (handlers == null)
				return;
			try
			{
				handlers.DynamicInvoke(args);
			}
			catch (TargetInvocationException ex)
			{
				DoError(this, ADXIEExternalException.Wrap(ex.InnerException));
			}
		}

		#endregion

		#region Browser events: relays to the public events

		private void DoBeforeNavigate2(object pDisp, ref object url, ref object flags, ref object targetFrameName, ref object postData, ref object headers, ref bool cancel)
		{
			ADXIEBeforeNavigate2EventArgs e = new ADXIEBeforeNavigate2EventArgs(pDisp, Convert.ToString(url), Convert.ToInt32(flags),
				Convert.ToString(targetFrameName), postData, Convert.ToString(headers), cancel);
			Raise(beforeNavigate2Handlers, e);
			cancel = e.Cancel;
		}

		private void DoClientToHostWindow(ref int cx, ref int cy)
		{
			ADXIEClientToHostWindowEventArgs e = new ADXIEClientToHostWindowEventArgs(cx, cy);
			Raise(clientToHostWindow, e);
			cx = e.CX;
			cy = e.CY;
		}

		private void DoFileDownload(bool activeDocument, ref bool cancel)
		{
			ADXIEFileDownloadEventArgs e = new ADXIEFileDownloadEventArgs(activeDocument, cancel);
			Raise(fileDownload, e);
			cancel = e.Cancel;
		}

		private void DoNavigateError(object pDisp, ref object url, ref object frame, ref object statusCode, ref bool cancel)
		{
			ADXIENavigateErrorEventArgs e = new ADXIENavigateErrorEventArgs(pDisp, Convert.ToString(url), Convert.ToString(frame),
				Convert.ToInt32(statusCode), cancel);
			Raise(navigateError, e);
			cancel = e.Cancel;
		}

		private void DoNewWindow2(ref object ppDisp, ref bool cancel)
		{
			ADXIENewWindow2EventArgs e = new ADXIENewWindow2EventArgs(ppDisp, cancel);
			Raise(newWindow2, e);
			ppDisp = e.PpDisp;
			cancel = e.Cancel;
		}

		private void DoNewWindow3(ref object ppDisp, ref bool cancel, uint flags, string urlContext, string url)
		{
			ADXIENewWindow3EventArgs e = new ADXIENewWindow3EventArgs(ppDisp, cancel, flags, urlContext, url);
			Raise(newWindow3, e);
			ppDisp = e.PpDisp;
			cancel = e.Cancel;
		}

		private void DoWindowClosing(bool isChildWindow, ref bool cancel)
		{
			object[] args = new object[] { isChildWindow, cancel };
			Raise(windowClosing, args);
			cancel = (bool)args[1];
		}

		private void DoCommandStateChange(int command, bool enable) { Raise(commandStateChange, (ADXIECommandStateChangeConstants)command, enable); }
		private void DoDocumentComplete(object pDisp, ref object url) { Raise(documentComplete, pDisp, Convert.ToString(url)); }
		private void DoDownloadBegin() { Raise(downloadBegin); }
		private void DoDownloadComplete() { Raise(downloadComplete); }
		private void DoNavigateComplete2(object pDisp, ref object url) { Raise(navigateComplete2, new ADXIENavigateComplete2EventArgs(pDisp, Convert.ToString(url))); }
		private void DoOnFullScreen(bool fullScreen) { Raise(onFullScreen, fullScreen); }
		private void DoOnMenuBar(bool menuBar) { Raise(onMenuBar, menuBar); }
		private void DoOnStatusBar(bool statusBar) { Raise(onStatusBar, statusBar); }
		private void DoOnTheaterMode(bool theaterMode) { Raise(onTheaterMode, theaterMode); }
		private void DoOnToolBar(bool toolBar) { Raise(onToolBar, toolBar); }
		private void DoOnVisible(bool visible) { Raise(onVisible, visible); }
		private void DoPrintTemplateInstantiation(object pDisp) { Raise(printTemplateInstantiation, pDisp); }
		private void DoPrintTemplateTeardown(object pDisp) { Raise(printTemplateTeardown, pDisp); }
		private void DoPrivacyImpactedStateChange(bool impacted) { Raise(privacyImpactedStateChange, impacted); }
		private void DoProgressChange(int progress, int progressMax) { Raise(progressChange, progress, progressMax); }
		private void DoPropertyChange(string property) { Raise(propertyChange, property); }
		private void DoSetSecureLockIcon(int secureLockIcon) { Raise(setSecureLockIcon, secureLockIcon); }
		private void DoStatusTextChange(string text) { Raise(statusTextChange, text); }
		private void DoTitleChange(string text) { Raise(titleChange, text); }
		private void DoSetPhishingFilterStatus(int phishingFilterStatus) { Raise(setPhishingFilterStatus, phishingFilterStatus); }
		private void DoWindowSetHeight(int height) { Raise(windowSetHeight, height); }
		private void DoWindowSetLeft(int left) { Raise(windowSetLeft, left); }
		private void DoWindowSetResizable(bool resizable) { Raise(windowSetResizable, resizable); }
		private void DoWindowSetTop(int top) { Raise(windowSetTop, top); }
		private void DoWindowSetWidth(int width) { Raise(windowSetWidth, width); }
		private void DoWindowStateChanged(uint flags, uint validMask) { Raise(windowStateChanged, flags, validMask); }

		/// <summary>
		/// The page events of the ADXIEHTMLDocEvents component follow the top frame: they are
		/// attached to each document it completes and detached when it navigates on.
		/// </summary>
		private void DoHTMLDocConnect(object pDisp, ref object url)
		{
			if (htmlEvents != null && pDisp == ieObj)
			{
				try
				{
					htmlEvents.Connect(HTMLDocumentObj);
				}
				catch (Exception ex)
				{
					DoError(this, ex);
				}
			}
		}

		private void DoHTMLDocDisconnect(object pDisp, ref object url)
		{
			if (htmlEvents != null && pDisp == ieObj)
				htmlEvents.Disconnect();
		}

		#endregion

		#region Browser events: connection point

		/// <summary>
		/// Advises every sink helper on the browser's DWebBrowserEvents2 connection point,
		/// including those made for handlers added before the module had a site. Before that it
		/// finds the ADXIEHTMLDocEvents component and has its page events follow the top frame.
		/// </summary>
		internal void InitEvents(object ieObj)
		{
			IContainer container = GetContainer();
			if (htmlEvents == null && container != null)
			{
				foreach (IComponent comp in container.Components)
				{
					if (comp is ADXIEHTMLDocEvents)
					{
						htmlEvents = comp as ADXIEHTMLDocEvents;
						htmlEvents.SetModule(this);
						((ADXIEWebBrowserEvents_Event)this).NavigateComplete2 += new ADXIENavigateComplete2EventHandler_Internal(DoHTMLDocDisconnect);
						((ADXIEWebBrowserEvents_Event)this).DocumentComplete += new ADXIEDocumentCompleteEventHandler_Internal(DoHTMLDocConnect);
						break;
					}
				}
			}

			m_ConnectionPointContainer = ieObj as IConnectionPointContainer;
			if (m_ConnectionPointContainer != null)
			{
				Guid iid = typeof(ADXIEWebBrowserEvents).GUID;
				m_ConnectionPointContainer.FindConnectionPoint(ref iid, out m_ConnectionPoint);
				if (m_ConnectionPoint != null && m_aEventSinkHelpers != null)
				{
					foreach (ADXIEWebBrowserEvents2_SinkHelper helper in m_aEventSinkHelpers)
					{
						int dwCookie = 0;
						m_ConnectionPoint.Advise(helper, out dwCookie);
						helper.m_dwCookie = dwCookie;
					}
				}
			}
		}

		/// <summary>
		/// The add half of the explicit interface events (same scheme as
		/// ADXIEModule.InterfaceEvents.cs): one helper per handler, advised at once when the
		/// connection point is known, otherwise later by InitEvents.
		/// </summary>
		private void AddSinkHelper(ADXIEWebBrowserEvents2_SinkHelper helper)
		{
			if (m_aEventSinkHelpers == null)
				return;
			m_aEventSinkHelpers.Add(helper);
			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}
		}

		/// <summary>
		/// The remove half: unadvises the first helper that holds the handler; removing the last
		/// helper releases the connection point.
		/// </summary>
		private void RemoveSinkHelper(Predicate<ADXIEWebBrowserEvents2_SinkHelper> holdsHandler)
		{
			if (m_aEventSinkHelpers == null)
				return;
			int nCount = m_aEventSinkHelpers.Count;
			for (int i = 0; i < nCount; i++)
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper)m_aEventSinkHelpers[i];
				if (holdsHandler(helper))
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);
					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					break;
				}
			}
		}

		event ADXIEBeforeNavigate2EventHandler_Internal ADXIEWebBrowserEvents_Event.BeforeNavigate2
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_BeforeNavigate2Delegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_BeforeNavigate2Delegate)); }
		}

		event ADXIEClientToHostWindowEventHandler_Internal ADXIEWebBrowserEvents_Event.ClientToHostWindow
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_ClientToHostWindowDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_ClientToHostWindowDelegate)); }
		}

		event ADXIEProgressChangeEventHandler_Internal ADXIEWebBrowserEvents_Event.ProgressChange
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_ProgressChangeDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_ProgressChangeDelegate)); }
		}

		event ADXIEPropertyChangeEventHandler_Internal ADXIEWebBrowserEvents_Event.PropertyChange
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_PropertyChangeDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_PropertyChangeDelegate)); }
		}

		event ADXIESetSecureLockIconEventHandler_Internal ADXIEWebBrowserEvents_Event.SetSecureLockIcon
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_SetSecureLockIconDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_SetSecureLockIconDelegate)); }
		}

		event ADXIEStatusTextChangeEventHandler_Internal ADXIEWebBrowserEvents_Event.StatusTextChange
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_StatusTextChangeDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_StatusTextChangeDelegate)); }
		}

		event ADXIETitleChangeEventHandler_Internal ADXIEWebBrowserEvents_Event.TitleChange
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_TitleChangeDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_TitleChangeDelegate)); }
		}

		event ADXIEWindowClosingEventHandler_Internal ADXIEWebBrowserEvents_Event.WindowClosing
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_WindowClosingDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_WindowClosingDelegate)); }
		}

		event ADXIEWindowSetHeightEventHandler_Internal ADXIEWebBrowserEvents_Event.WindowSetHeight
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_WindowSetHeightDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_WindowSetHeightDelegate)); }
		}

		event ADXIEWindowSetLeftEventHandler_Internal ADXIEWebBrowserEvents_Event.WindowSetLeft
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_WindowSetLeftDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_WindowSetLeftDelegate)); }
		}

		event ADXIEWindowSetResizableEventHandler_Internal ADXIEWebBrowserEvents_Event.WindowSetResizable
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_WindowSetResizableDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_WindowSetResizableDelegate)); }
		}

		event ADXIEWindowSetTopEventHandler_Internal ADXIEWebBrowserEvents_Event.WindowSetTop
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_WindowSetTopDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_WindowSetTopDelegate)); }
		}

		event ADXIEWindowSetWidthEventHandler_Internal ADXIEWebBrowserEvents_Event.WindowSetWidth
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_WindowSetWidthDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_WindowSetWidthDelegate)); }
		}

		event ADXIESetPhishingFilterStatusEventHandler_Internal ADXIEWebBrowserEvents_Event.SetPhishingFilterStatus
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_SetPhishingFilterStatusDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_SetPhishingFilterStatusDelegate)); }
		}

		event ADXIEWindowStateChangedEventHandler_Internal ADXIEWebBrowserEvents_Event.WindowStateChanged
		{
			add { AddSinkHelper(new ADXIEWebBrowserEvents2_SinkHelper { m_WindowStateChangedDelegate = value }); }
			remove { RemoveSinkHelper(h => value.Equals(h.m_WindowStateChangedDelegate)); }
		}

		/// <summary>
		/// The sink the browser calls; each instance forwards to the one delegate it was made for.
		/// </summary>
		[ComVisible(true), ClassInterface(ClassInterfaceType.None)]
		internal sealed partial class ADXIEWebBrowserEvents2_SinkHelper
		{
			public int m_dwCookie;
			public ADXIEBeforeNavigate2EventHandler_Internal m_BeforeNavigate2Delegate;
			public ADXIEClientToHostWindowEventHandler_Internal m_ClientToHostWindowDelegate;
			public ADXIECommandStateChangeEventHandler_Internal m_CommandStateChangeDelegate;
			public ADXIEDocumentCompleteEventHandler_Internal m_DocumentCompleteDelegate;
			public ADXIEDownloadBeginEventHandler_Internal m_DownloadBeginDelegate;
			public ADXIEDownloadCompleteEventHandler_Internal m_DownloadCompleteDelegate;
			public ADXIEFileDownloadEventHandler_Internal m_FileDownloadDelegate;
			public ADXIENavigateComplete2EventHandler_Internal m_NavigateComplete2Delegate;
			public ADXIENavigateErrorEventHandler_Internal m_NavigateErrorDelegate;
			public ADXIENewWindow2EventHandler_Internal m_NewWindow2Delegate;
			public ADXIENewWindow3EventHandler_Internal m_NewWindow3Delegate;
			public ADXIEOnFullScreenEventHandler_Internal m_OnFullScreenDelegate;
			public ADXIEOnMenuBarEventHandler_Internal m_OnMenuBarDelegate;
			public ADXIEOnQuitEventHandler_Internal m_OnQuitDelegate;
			public ADXIEOnStatusBarEventHandler_Internal m_OnStatusBarDelegate;
			public ADXIEOnTheaterModeEventHandler_Internal m_OnTheaterModeDelegate;
			public ADXIEOnToolBarEventHandler_Internal m_OnToolBarDelegate;
			public ADXIEOnVisibleEventHandler_Internal m_OnVisibleDelegate;
			public ADXIEPrintTemplateInstantiationEventHandler_Internal m_PrintTemplateInstantiationDelegate;
			public ADXIEPrintTemplateTeardownEventHandler_Internal m_PrintTemplateTeardownDelegate;
			public ADXIEPrivacyImpactedStateChangeEventHandler_Internal m_PrivacyImpactedStateChangeDelegate;
			public ADXIEProgressChangeEventHandler_Internal m_ProgressChangeDelegate;
			public ADXIEPropertyChangeEventHandler_Internal m_PropertyChangeDelegate;
			public ADXIESetSecureLockIconEventHandler_Internal m_SetSecureLockIconDelegate;
			public ADXIEStatusTextChangeEventHandler_Internal m_StatusTextChangeDelegate;
			public ADXIETitleChangeEventHandler_Internal m_TitleChangeDelegate;
			public ADXIEUpdatePageStatusEventHandler_Internal m_UpdatePageStatusDelegate;
			public ADXIEWindowClosingEventHandler_Internal m_WindowClosingDelegate;
			public ADXIEWindowSetHeightEventHandler_Internal m_WindowSetHeightDelegate;
			public ADXIEWindowSetLeftEventHandler_Internal m_WindowSetLeftDelegate;
			public ADXIEWindowSetResizableEventHandler_Internal m_WindowSetResizableDelegate;
			public ADXIEWindowSetTopEventHandler_Internal m_WindowSetTopDelegate;
			public ADXIEWindowSetWidthEventHandler_Internal m_WindowSetWidthDelegate;
			public ADXIESetPhishingFilterStatusEventHandler_Internal m_SetPhishingFilterStatusDelegate;
			public ADXIEWindowStateChangedEventHandler_Internal m_WindowStateChangedDelegate;

			public void BeforeNavigate2(object pDisp, ref object url, ref object flags, ref object targetFrameName, ref object postData, ref object headers, ref bool cancel)
			{
				if (m_BeforeNavigate2Delegate != null)
				{
					m_BeforeNavigate2Delegate(pDisp, ref url, ref flags, ref targetFrameName, ref postData, ref headers, ref cancel);
				}
			}

			public void ClientToHostWindow(ref int cx, ref int cy)
			{
				if (m_ClientToHostWindowDelegate != null)
				{
					m_ClientToHostWindowDelegate(ref cx, ref cy);
				}
			}

			public void CommandStateChange(int command, bool enable)
			{
				if (m_CommandStateChangeDelegate != null)
				{
					m_CommandStateChangeDelegate(command, enable);
				}
			}

			public void DocumentComplete(object pDisp, ref object url)
			{
				if (m_DocumentCompleteDelegate != null)
				{
					m_DocumentCompleteDelegate(pDisp, ref url);
				}
			}

			public void DownloadBegin()
			{
				if (m_DownloadBeginDelegate != null)
				{
					m_DownloadBeginDelegate();
				}
			}

			public void DownloadComplete()
			{
				if (m_DownloadCompleteDelegate != null)
				{
					m_DownloadCompleteDelegate();
				}
			}

			public void FileDownload(bool activeDocument, ref bool cancel)
			{
				if (m_FileDownloadDelegate != null)
				{
					m_FileDownloadDelegate(activeDocument, ref cancel);
				}
			}

			public void NavigateComplete2(object pDisp, ref object url)
			{
				if (m_NavigateComplete2Delegate != null)
				{
					m_NavigateComplete2Delegate(pDisp, ref url);
				}
			}

			public void NavigateError(object pDisp, ref object url, ref object frame, ref object statusCode, ref bool cancel)
			{
				if (m_NavigateErrorDelegate != null)
				{
					m_NavigateErrorDelegate(pDisp, ref url, ref frame, ref statusCode, ref cancel);
				}
			}

			public void NewWindow2(ref object ppDisp, ref bool cancel)
			{
				if (m_NewWindow2Delegate != null)
				{
					m_NewWindow2Delegate(ref ppDisp, ref cancel);
				}
			}

			public void NewWindow3(ref object ppDisp, ref bool cancel, uint dwFlags, string bstrUrlContext, string bstrUrl)
			{
				if (m_NewWindow3Delegate != null)
				{
					m_NewWindow3Delegate(ref ppDisp, ref cancel, dwFlags, bstrUrlContext, bstrUrl);
				}
			}

			public void OnFullScreen(bool fullScreen)
			{
				if (m_OnFullScreenDelegate != null)
				{
					m_OnFullScreenDelegate(fullScreen);
				}
			}

			public void OnMenuBar(bool menuBar)
			{
				if (m_OnMenuBarDelegate != null)
				{
					m_OnMenuBarDelegate(menuBar);
				}
			}

			public void OnQuit()
			{
				if (m_OnQuitDelegate != null)
				{
					m_OnQuitDelegate();
				}
			}

			public void OnStatusBar(bool statusBar)
			{
				if (m_OnStatusBarDelegate != null)
				{
					m_OnStatusBarDelegate(statusBar);
				}
			}

			public void OnTheaterMode(bool theaterMode)
			{
				if (m_OnTheaterModeDelegate != null)
				{
					m_OnTheaterModeDelegate(theaterMode);
				}
			}

			public void OnToolBar(bool toolBar)
			{
				if (m_OnToolBarDelegate != null)
				{
					m_OnToolBarDelegate(toolBar);
				}
			}
		}

		#endregion

		#region Site

		void IObjectWithSite.GetSite(ref Guid riid, out object site)
		{
			site = this.BandObjectSite;
		}

		#endregion

		#region Messages

		/// <summary>
		/// The module's hidden top-level window. Its caption is the module's type name, so
		/// FindWindow finds the windows of all modules of that type, in every IE process. It takes
		/// the module's private messages; other messages from WM_USER up raise OnSendMessage.
		/// </summary>
		internal class InternalMessaging : MessagingWindow
		{
			private ADXIEModule owner;

			public InternalMessaging(string windowName, ADXIEModule owner)
			{
				this.owner = owner;
				CreateParams cp = new CreateParams();
				cp.Caption = windowName;
				this.CreateHandle(cp);
			}

			protected override void WndProc(ref Message m)
			{
				switch (m.Msg)
				{
					// SetSite posts it once, when IE has attached the module to its new tab.
					case (int)CheckTabChangedMessage:
						owner.Raise(owner.onTabCreated, owner, EventArgs.Empty);
						break;
					case TabCommandMessage:
						owner.DoTabChange((uint)m.WParam.ToInt32());
						break;
					case QuickTabFirstMessage:
						owner.DoTabFirst();
						break;
					case QuickTabLastMessage:
						owner.DoTabLast();
						break;
					// Replies of the tab window to a tab change request: wParam is the title
					// buffer sent with the request, lParam the result.
					case (int)TabActivateMessage:
					case (int)TabNextMessage:
					case (int)TabPrevMessage:
						owner.DoResetTabChangeRequest((uint)m.Msg, m.WParam, m.LParam.ToInt32());
						break;
					case Win32.WM_ADWAT_CBNBUTTONCLICKEVENT:
					{
						ADXIECustomCommand cmd = owner.FindCustomCommand(m.WParam.ToInt32());
						if (cmd != null)
							cmd.DoOnClick(false);
						break;
					}
					case Win32.WM_ADWAT_CBNBUTTONCLICKEVENTMENU:
					{
						ADXIECustomCommand cmd = owner.FindCustomCommand(m.WParam.ToInt32());
						if (cmd != null)
							cmd.DoOnClickMenuItem((uint)m.LParam.ToInt32());
						break;
					}
					case Win32.WM_ADWAT_CBNBUTTONGETPOPUP:
					{
						// lParam points to the slot that receives the popup menu handle.
						ADXIECustomCommand cmd = owner.FindCustomCommand(m.WParam.ToInt32());
						if (cmd != null)
							cmd.DoOnCreateMenu(m.LParam.ToInt32());
						break;
					}
					case ContextMenuClickMessage:
						owner.DoContextMenuClick((uint)m.WParam.ToInt32(), m.LParam.ToInt32());
						break;
					case Win32.WM_ADXSELTAB:
						owner.Raise(owner.onTabActivated, owner, EventArgs.Empty);
						break;
					case Win32.WM_ADXCLOSETAB:
						owner.Raise(owner.onTabClosed, owner, EventArgs.Empty);
						break;
					// The tab band's move of the active tab: begun, then done.
					case Win32.WM_ADXBEFORENAVIGATETAB:
						break;
					case Win32.WM_ADXNAVIGATECOMPLETETAB:
						owner.Raise(owner.onTabMoved, owner, EventArgs.Empty);
						break;
					default:
						if (m.Msg >= WM_USER)
							owner.Raise(owner.onSendMessage, new ADXIESendMessageEventArgs(m.Msg, m.WParam, m.LParam));
						base.WndProc(ref m);
						break;
				}
			}
		}

		private ADXIECustomCommand FindCustomCommand(int commandId)
		{
			ADXIECommands cmds = FindCommands();
			if (cmds != null)
			{
				for (int i = 0; i < cmds.Controls.Count; i++)
				{
					if (cmds.Controls[i].CommandId == commandId)
						return cmds.Controls[i];
				}
			}
			return null;
		}

		/// <summary>
		/// Hands the chosen context-menu id to the items until one takes it, with the page element
		/// at the click point as the event object. The item that takes it releases that object.
		/// </summary>
		private void DoContextMenuClick(uint itemId, int point)
		{
			object eventObject = null;
			try
			{
				IHTMLDocument2 doc = HTMLDocumentObj as IHTMLDocument2;
				if (doc != null)
					eventObject = doc.elementFromPoint(point & 0xFFFF, point >> 16);
			}
			catch { }
			foreach (ADXIECustomContextMenuCommandItem item in menuCommands)
			{
				if (item.DoOnClick(itemId, eventObject))
					return;
			}
			if (eventObject != null && Marshal.IsComObject(eventObject))
				Marshal.ReleaseComObject(eventObject);
		}

		#endregion

		#region Components of the module

		internal ADXIECommandBar FindCommandBarByTag(string tag)
		{
			lock (this)
			{
				return cmbByTag[tag] as ADXIECommandBar;
			}
		}

		internal void CollectCommandBars()
		{
			lock (this)
			{
				cmbByTag.Clear();
				IContainer container = GetContainer();
				if (container != null)
				{
					foreach (IComponent comp in container.Components)
					{
						if (comp is ADXIECommandBar)
							cmbByTag[(comp as ADXIECommandBar).CommandBarTag] = comp;
					}
				}
			}
		}

		internal ADXIECommands FindCommands()
		{
			IContainer container = GetContainer();
			if (container != null)
			{
				foreach (IComponent comp in container.Components)
				{
					if (comp is ADXIECommands)
						return comp as ADXIECommands;
				}
			}
			return null;
		}

		/// <summary>
		/// The top-level main-menu items (the items no popup item holds), in container order.
		/// </summary>
		internal IList FindMainMenu()
		{
			ArrayList items = new ArrayList();
			IContainer container = GetContainer();
			if (container != null)
			{
				foreach (IComponent comp in container.Components)
				{
					if (comp is ADXIECustomMenuItem && (comp as ADXIECustomMenuItem).Collection == null)
						items.Add(comp);
				}
			}
			return items;
		}

		#endregion

		#region Keyboard and hooks

		/// <summary>
		/// Runs the enabled ADXIEKeyboardShortcut whose text names the pressed key and the held
		/// Ctrl/Shift/Alt keys (texts as normalized by ShortcutText, e.g. "Ctrl+Shift+F5"). Returns
		/// true when a shortcut took the key, so the hook swallows it; key releases never match.
		/// </summary>
		internal bool ProcessKeys(int nCode, IntPtr wParam, IntPtr lParam)
		{
			// Bit 31 of lParam is set while the key goes up.
			if (nCode != 0 || (lParam.ToInt64() & 0x80000000) != 0)
				return false;
			if (crlByShortcut.Count == 0)
			{
				IContainer container = GetContainer();
				if (container != null)
				{
					foreach (IComponent comp in container.Components)
					{
						if (comp is ADXIEKeyboardShortcut)
							crlByShortcut[Globals.ToUpperOBDELIXString((comp as ADXIEKeyboardShortcut).ShortcutText)] = comp;
					}
				}
			}
			int index = ADXIEUserControl.IndexOfShortcut(crlByShortcut, wParam.ToInt32() & 0xFFFF);
			if (index < 0)
				return false;
			try
			{
				((ADXIEKeyboardShortcut)crlByShortcut.GetByIndex(index)).DoAction();
			}
			catch (Exception ex)
			{
				DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return true;
		}

		/// <summary>
		/// WH_KEYBOARD hook of the module's thread (HandleShortcuts).
		/// </summary>
		private int GetMsgProc1(int nCode, IntPtr wParam, IntPtr lParam)
		{
			if (nCode >= 0 && ProcessKeys(nCode, wParam, lParam))
				return 1;
			return Win32.CallNextHookEx(currentWndHook, nCode, wParam, lParam);
		}

		/// <summary>
		/// The SENDASYNCPROC callback kept with the keyboard hook. No message is sent with a
		/// callback, so it has nothing to do.
		/// </summary>
		private void SendAsyncProcHandler(IntPtr hwnd, uint msg, IntPtr dwData, IntPtr lResult)
		{
		}

		/// <summary>
		/// WH_CALLWNDPROC hook of the tab thread (IE 8 and later). While the module has
		/// context-menu items it subclasses the page window (Internet Explorer_Server) as soon as
		/// that exists, hands every message to the subclass for the owner-drawn menu, and starts
		/// anew when that window is destroyed.
		/// </summary>
		private int IEServerHookProc(int nCode, IntPtr wParam, IntPtr lParam)
		{
			if (nCode >= 0 && menuCommands.Count > 0)
			{
				try
				{
					// lParam points to a CWPSTRUCT: lParam, wParam, message and hwnd at 0, 4, 8 and 12.
					if (ctxSubClass != null && Marshal.ReadInt32(lParam, 8) == Win32.WM_NCDESTROY &&
						Marshal.ReadInt32(lParam, 12) == ctxSubClass.hwndIEServer.ToInt32())
					{
						ctxSubClass = null;
					}
					else
					{
						if (ctxSubClass == null)
							ctxSubClass = new ContextMenuSubClass(this);
						if (!ctxSubClass.Connected)
							ctxSubClass.ConnectTo(hwndTabWindow);
						if (ctxSubClass.Connected)
							ctxSubClass.ProcessIEServerWndMessages(lParam);
					}
				}
				catch (Exception ex)
				{
					DoError(this, ex);
				}
			}
			return Win32.CallNextHookEx(ieServerHook, nCode, wParam, lParam);
		}

		#endregion

		#region Registration

		/// <summary>
		/// For internal use: called by the add-on module's [ComRegisterFunction]. Writes the
		/// Browser Helper Objects key IE loads the module from, and for the module's toolbars and
		/// explorer bars the values their constructors read back to find the module type: the
		/// value {toolbar CLSID} of ...\Internet Explorer\Toolbar and the default value of
		/// ...\Internet Explorer\Explorer Bars\{bar CLSID}; then the bands' menu texts (RegisterMenuTexts)
		/// and the command items (RegisterCommands).
		/// Like the other registration code, each entry goes below HKLM when the class is registered
		/// under HKCR, else below HKCU.
		/// </summary>
		public static void RegisterIEModuleInternal(Type t)
		{
			ADXIEModule module = Activator.CreateInstance(t) as ADXIEModule;
			try
			{
				RegistrationRoot(t).CreateSubKey(BHOKeyName + t.GUID.ToString("B")).Close();
				foreach (Type tb in BandTypes(module, true).Keys)
				{
					using (RegistryKey key = RegistrationRoot(tb).CreateSubKey(ToolbarKeyName))
						key.SetValue(tb.GUID.ToString("B"), t.FullName);
				}
				foreach (Type bar in BandTypes(module, false).Keys)
				{
					using (RegistryKey key = RegistrationRoot(bar).CreateSubKey(ExplorerBarsKeyName + bar.GUID.ToString("B")))
						key.SetValue(string.Empty, t.FullName);
				}
				RegisterMenuTexts(module, true);
				RegisterCommands(t, module);
			}
			finally
			{
				module.Dispose();
			}
		}

		/// <summary>
		/// For internal use: called by the add-on module's [ComUnregisterFunction]. Removes what
		/// RegisterIEModuleInternal wrote.
		/// </summary>
		public static void UnregisterIEModuleInternal(Type t)
		{
			ADXIEModule module = Activator.CreateInstance(t) as ADXIEModule;
			try
			{
				RegistrationRoot(t).DeleteSubKeyTree(BHOKeyName + t.GUID.ToString("B"), false);
				foreach (Type tb in BandTypes(module, true).Keys)
				{
					using (RegistryKey key = RegistrationRoot(tb).OpenSubKey(ToolbarKeyName, true))
					{
						if (key != null)
							key.DeleteValue(tb.GUID.ToString("B"), false);
					}
				}
				foreach (Type bar in BandTypes(module, false).Keys)
					RegistrationRoot(bar).DeleteSubKeyTree(ExplorerBarsKeyName + bar.GUID.ToString("B"), false);
				RegisterMenuTexts(module, false);
				UnregisterCommands(t, module);
			}
			finally
			{
				module.Dispose();
			}
		}

		/// <summary>
		/// HKLM when HKCR holds the class's CLSID key, else HKCU (the rule the toolbar and bar
		/// constructors read by).
		/// </summary>
		private static RegistryKey RegistrationRoot(Type t)
		{
			using (OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + t.GUID.ToString("B"), false))
			{
				return (hkcr.CurrentKey != null ? OBDELIXRegistry.LocalMachine : OBDELIXRegistry.CurrentUser).CurrentKey;
			}
		}

		/// <summary>
		/// Registers each command item as an IE script extension: a page next to the assembly,
		/// {CommandGuid}.html, whose script hands the page's window and the item's index to
		/// ExecuteCommand of the add-on's ADXIECommandDispatcher (by its ProgId). The toolbar button
		/// and the Tools/Help menu item run it from ...\Internet Explorer\Extensions\{CommandGuid},
		/// the context-menu item from ...\Internet Explorer\MenuExt\{Caption} (on every kind of
		/// element). The button's icons are written next to the page (SetIcon).
		/// </summary>
		private static void RegisterCommands(Type t, ADXIEModule module)
		{
			Type dispatcher = CommandDispatcherType(t);
			RegistryKey root = RegistrationRoot(dispatcher);
			string folder = Path.GetDirectoryName(t.Assembly.Location);
			for (int i = 0; i < module.Commands.Count; i++)
			{
				ADXIECommandItem cmd = module.Commands[i];
				bool inMenu = cmd.ShowInMenu == ADXIECommandMenuType.cmtShowInToolsMenu || cmd.ShowInMenu == ADXIECommandMenuType.cmtShowInHelpMenu;
				bool inContextMenu = cmd.ShowInMenu == ADXIECommandMenuType.ShowInContextMenu && cmd.Caption != string.Empty;
				if (!cmd.ShowInToolbar && !inMenu && !inContextMenu)
					continue;
				string page = Path.Combine(folder, cmd.CommandGuid + ".html");
				File.WriteAllText(page, string.Format("<html><script type=\"text/javascript\">new ActiveXObject(\"{0}\").ExecuteCommand(external.menuArguments, {1});</script></html>",
					Marshal.GenerateProgIdForType(dispatcher), i));
				if (cmd.ShowInToolbar || inMenu)
				{
					using (RegistryKey key = root.CreateSubKey(ExtensionsKeyName + cmd.CommandGuid))
					{
						key.SetValue("CLSID", ExtensionClsid);
						key.SetValue("Script", page);
						if (cmd.ShowInToolbar)
						{
							key.SetValue("ButtonText", cmd.Caption);
							key.SetValue("Default Visible", cmd.DefaultVisible ? "Yes" : "No");
							SetIcon(key, "Icon", t, folder, cmd.InactiveIcon);
							SetIcon(key, "HotIcon", t, folder, cmd.ActiveIcon);
						}
						if (inMenu)
						{
							key.SetValue("MenuText", cmd.Caption);
							key.SetValue("MenuStatusBar", cmd.HelpText);
							if (cmd.ShowInMenu == ADXIECommandMenuType.cmtShowInHelpMenu)
								key.SetValue("MenuCustomize", "help");
						}
					}
				}
				if (inContextMenu)
				{
					using (RegistryKey key = root.CreateSubKey(MenuExtKeyName + cmd.Caption))
					{
						key.SetValue(string.Empty, page);
						// ADXIEMenuContexts mcDefault through mcAnchor.
						key.SetValue("Contexts", 0x3F);
					}
				}
			}
		}

		/// <summary>
		/// Removes the keys and files RegisterCommands wrote.
		/// </summary>
		private static void UnregisterCommands(Type t, ADXIEModule module)
		{
			RegistryKey root = RegistrationRoot(CommandDispatcherType(t));
			string folder = Path.GetDirectoryName(t.Assembly.Location);
			for (int i = 0; i < module.Commands.Count; i++)
			{
				ADXIECommandItem cmd = module.Commands[i];
				root.DeleteSubKeyTree(ExtensionsKeyName + cmd.CommandGuid, false);
				if (cmd.ShowInMenu == ADXIECommandMenuType.ShowInContextMenu && cmd.Caption != string.Empty)
					root.DeleteSubKeyTree(MenuExtKeyName + cmd.Caption, false);
				File.Delete(Path.Combine(folder, cmd.CommandGuid + ".html"));
				foreach (string icon in new string[] { cmd.ActiveIcon, cmd.InactiveIcon })
				{
					if (icon != string.Empty)
						File.Delete(Path.Combine(folder, icon + ".ico"));
				}
			}
		}

		/// <summary>
		/// The ADXIECommandDispatcher subclass the add-on nests in its module (IE creates it by its
		/// ProgId), else the dispatcher itself.
		/// </summary>
		private static Type CommandDispatcherType(Type t)
		{
			return Array.Find(t.GetNestedTypes(), n => n.IsSubclassOf(typeof(ADXIECommandDispatcher))) ?? typeof(ADXIECommandDispatcher);
		}

		/// <summary>
		/// Writes the icon that ActiveIcon or InactiveIcon names, "&lt;resx base&gt;.&lt;key&gt;" as the
		/// icon editor lists it (e.g. "Icons.SampleIcon1": key SampleIcon1 of the assembly's resource
		/// ...Icons.resources), as &lt;name&gt;.ico in the folder, and sets the value to its path. An
		/// image is turned into an icon; a name the resources lack sets nothing.
		/// </summary>
		private static void SetIcon(RegistryKey key, string valueName, Type t, string folder, string iconName)
		{
			int dot = iconName.LastIndexOf('.');
			if (dot < 0)
				return;
			string resources = "." + iconName.Substring(0, dot) + ".resources";
			foreach (string name in t.Assembly.GetManifestResourceNames())
			{
				if (!("." + name).EndsWith(resources, StringComparison.Ordinal))
					continue;
				using (ResourceSet set = new ResourceSet(t.Assembly.GetManifestResourceStream(name)))
				{
					object icon = set.GetObject(iconName.Substring(dot + 1));
					if (icon == null)
						return;
					string path = Path.Combine(folder, iconName + ".ico");
					using (FileStream file = File.Create(path))
						(icon as Icon ?? Icon.FromHandle(((Bitmap)icon).GetHicon())).Save(file);
					key.SetValue(valueName, path);
				}
				return;
			}
		}

		/// <summary>
		/// The toolbar (or explorer bar) classes the module's items name, found in the module's assembly,
		/// each with its item's MenuText.
		/// </summary>
		private static Hashtable BandTypes(ADXIEModule module, bool toolbars)
		{
			Hashtable types = new Hashtable();
			int count = toolbars ? module.ToolBars.Count : module.Bars.Count;
			for (int i = 0; i < count; i++)
			{
				string name = toolbars ? module.ToolBars[i].ToolBarType : module.Bars[i].BarType;
				Type t = module.GetType().Assembly.GetType(name, false);
				if (t != null)
					types[t] = toolbars ? module.ToolBars[i].MenuText : module.Bars[i].MenuText;
			}
			return types;
		}

		/// <summary>
		/// Writes each toolbar's and explorer bar's MenuText in the band's CLSID key, where the bands'
		/// register functions read it, and makes it the key's default value as they do (the name IE
		/// lists under View > Toolbars or View > Explorer Bars), whichever of them regasm calls first.
		/// A bar's key also gets the explorer-bar category, without which IE does not list it. With
		/// register false, MenuText and the category are removed. The key is the one those functions
		/// open: under HKCR when there, else below HKCU\Software\Classes.
		/// </summary>
		private static void RegisterMenuTexts(ADXIEModule module, bool register)
		{
			foreach (bool toolbars in new bool[] { true, false })
			{
				foreach (DictionaryEntry band in BandTypes(module, toolbars))
				{
					string name = @"CLSID\" + ((Type)band.Key).GUID.ToString("B");
					using (RegistryKey key = OBDELIXRegistry.ClassesRoot.OpenKey(name, true).CurrentKey ??
						OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Classes\" + name, true).CurrentKey)
					{
						if (key == null)
							continue;
						if (!register)
						{
							key.DeleteValue("MenuText", false);
							key.DeleteSubKeyTree(ExplorerBarCategoryKeyName, false);
							continue;
						}
						if ((string)band.Value != string.Empty)
						{
							key.SetValue("MenuText", band.Value);
							key.SetValue(string.Empty, band.Value);
						}
						if (!toolbars)
							key.CreateSubKey(ExplorerBarCategoryKeyName).Close();
					}
				}
			}
		}

		#endregion
	}
}
