using System;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	#region Event Handlers

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEConnect.OnConnect event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="threadId">The identifier of an add-in's thread.</param>
	[ComVisible(false)]
	public delegate void ADXIEConnect_EventHandler(object sender, Int32 threadId);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEClient.OnClientToHostWindow event.
	/// </summary>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIEClientToHostWindow_EventHandler(ADXIEClientToHostWindowEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEClient.OnClientToHostWindow event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEClientToHostWindowEventHandler_Internal(ref Int32 cx, ref Int32 cy);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIECommandStateChange.OnCommandStateChange event.
	/// </summary>
	/// <param name="command">A command.</param>
	/// <param name="enable">If set to true, the command will be enabled; otherwise, the command will be disabled.</param>
	[ComVisible(false)]
	public delegate void ADXIECommandStateChange_EventHandler(ADXIECommandStateChangeConstants command, Boolean enable);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIECommandStateChange.OnCommandStateChange event.
	/// </summary>
	/// <param name="command">A command.</param>
	/// <param name="enable">If set to true, the command will be enabled; otherwise, the command will be disabled.</param>
	[ComVisible(false)]
	internal delegate void ADXIECommandStateChangeEventHandler_Internal(Int32 command, Boolean enable);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEDocumentComplete.OnDocumentComplete event.
	/// </summary>
	/// <param name="pDisp">An object, whose method called DocumentComplete.</param>
	/// <param name="url">URL of the whole document container or a specific frame inside a container.</param>
	[ComVisible(false)]
	public delegate void ADXIEDocumentComplete_EventHandler(Object pDisp, String url);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEDocumentComplete.OnDocumentComplete event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEDocumentCompleteEventHandler_Internal(Object pDisp, ref object url);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEDownloadBegin.OnDownloadBegin event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEDownloadBegin_EventHandler();

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEDownloadBegin.OnDownloadBegin event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEDownloadBeginEventHandler_Internal();

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEDownloadComplete.OnDownloadComplete event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEDownloadComplete_EventHandler();

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEDownloadComplete.OnDownloadComplete event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEDownloadCompleteEventHandler_Internal();

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEError.OnError event.
	/// </summary>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIEError_EventHandler(ADXIEErrorEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEFileDownload.OnFileDownload event.
	/// </summary>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIEFileDownload_EventHandler(ADXIEFileDownloadEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEFileDownload.OnFileDownload event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEFileDownloadEventHandler_Internal(Boolean bActiveDocument, ref Boolean cancel);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEHTMLError.OnHTMLError event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="description">A description of the error.</param>
	/// <param name="line">The line number at which an error is occurred in the HTML document</param>
	/// <param name="url">URL of the whole document container.</param>
	[ComVisible(false)]
	public delegate void ADXIEHTMLError_EventHandler(Object sender, String description, String url, Int32 line);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEHTMLEventObject.OnHTMLEvent event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="eventObject">An object which describes the current state of an IE event procedure.</param>
	[ComVisible(false)]
	public delegate void ADXIEHTMLEventObject_EventHandler(Object sender, Object eventObject);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEHTMLEventObjectEx.OnHTMLEventEx event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="eventObject">An object which describes the current state of an IE event procedure.</param>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIEHTMLEventObjectEx_EventHandler(Object sender, Object eventObject, OBDELIXCancelEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEHeightAdjust.OnHeightAdjust event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIEHeightAdjust_EventHandler(Object sender, ADXIEHeightAdjustEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEKeyboardShortcut.OnKeyboardShortcut event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	[ComVisible(false)]
	public delegate void ADXIEKeyboardShortcut_EventHandler(Object sender);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEOnFullScreen.OnFullScreen event.
	/// </summary>
	/// <param name="fullScreen">An object indicating full screen mode</param>
	[ComVisible(false)]
	public delegate void ADXIEOnFullScreen_EventHandler(Boolean fullScreen);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEOnFullScreen.OnFullScreen event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEOnFullScreenEventHandler_Internal(Boolean fullScreen);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEOnMenuBar.OnMenuBar event.
	/// </summary>
	/// <param name="menuBar">An object indicating menubar mode</param>
	[ComVisible(false)]
	public delegate void ADXIEOnMenuBar_EventHandler(Boolean menuBar);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEOnMenuBar.OnMenuBar event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEOnMenuBarEventHandler_Internal(Boolean menuBar);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnQuit event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEOnQuitEventHandler_Internal();

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIENavigateComplete2.OnNavigateComplete2 event.
	/// </summary>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIENavigateComplete2_EventHandler(ADXIENavigateComplete2EventArgs e);
	/// <summary>
	/// Provides the delegate that is used for handling the ADXIENavigateComplete2.OnNavigateComplete2 event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIENavigateComplete2EventHandler_Internal(Object pDisp, ref object url);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEBeforeNavigate2.OnBeforeNavigate2 event.
	/// </summary>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIEBeforeNavigate2_EventHandler(ADXIEBeforeNavigate2EventArgs e);
	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEBeforeNavigate2.OnBeforeNavigate2 event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEBeforeNavigate2EventHandler_Internal(Object pDisp, 
		ref object url, ref object flags, ref object targetFrameName, ref object postData, ref object headers, ref bool cancel);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIENavigateError.OnNavigateError event.
	/// </summary>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIENavigateError_EventHandler(ADXIENavigateErrorEventArgs e);
	/// <summary>
	/// Provides the delegate that is used for handling the ADXIENavigateError.OnNavigateError event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIENavigateErrorEventHandler_Internal(Object pDisp, ref object url, ref object frame, ref object statusCode, ref bool cancel);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIENewWindow2.OnNewWindow2 event.
	/// </summary>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIENewWindow2_EventHandler(ADXIENewWindow2EventArgs e);
	/// <summary>
	/// Provides the delegate that is used for handling the ADXIENewWindow2.OnNewWindow2 event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIENewWindow2EventHandler_Internal(ref object ppDisp, ref Boolean cancel);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIENewWindow3.OnNewWindow3 event.
	/// </summary>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIENewWindow3_EventHandler(ADXIENewWindow3EventArgs e);
	/// <summary>
	/// Provides the delegate that is used for handling the ADXIENewWindow3.OnNewWindow3 event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIENewWindow3EventHandler_Internal(ref object ppDisp, ref Boolean cancel, UInt32 dwFlags, String bstrUrlContext, String bstrUrl);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIECreateMenuItem.OnCreateMenuItem event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIECreateMenuItem_EventHandler(Object sender, ADXIECreateMenuItemEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIECreatePopupMenu.OnCreatePopupMenu event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIECreatePopupMenu_EventHandler(Object sender, ADXIECreatePopupMenuEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEBeforeShow.OnBeforeShow event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIEBeforeShow_EventHandler(Object sender, ADXIEBeforeShowEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEBeforeHide.OnBeforeHide event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIEBeforeHide_EventHandler(Object sender, ADXIEBeforeHideEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIECommandClick.OnClick event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="htmlDoc">An object that represents an HTML document (IHTMLDocument2).</param>
	[ComVisible(false)]
	public delegate void ADXIECommandClick_EventHandler(Object sender, Object htmlDoc);

	/// <summary>
	/// Provides the delegate that is used for handling the ADXIEMenuItemClick.OnClick event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="eventObj">An object that represents an HTML document (IHTMLDocument2).</param>
	[ComVisible(false)]
	public delegate void ADXIEMenuItemClick_EventHandler(Object sender, Object eventObj);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnQuit event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEOnQuit_EventHandler();

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnStatusBar event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEOnStatusBar_EventHandler(Boolean statusBar);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnStatusBar event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEOnStatusBarEventHandler_Internal(Boolean statusBar);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnTheaterMode event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEOnTheaterMode_EventHandler(Boolean theaterMode);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnTheaterMode event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEOnTheaterModeEventHandler_Internal(Boolean theaterMode);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnToolBar event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEOnToolBar_EventHandler(Boolean toolBar);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnToolBar event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEOnToolBarEventHandler_Internal(Boolean toolBar);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnVisible event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEOnVisible_EventHandler(Boolean visible);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's OnVisible event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEOnVisibleEventHandler_Internal(Boolean visible);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's PrintTemplateInstantiation event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEPrintTemplateInstantiation_EventHandler(Object pDisp);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's PrintTemplateInstantiation event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEPrintTemplateInstantiationEventHandler_Internal(Object pDisp);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's PrintTemplateTeardown event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEPrintTemplateTeardown_EventHandler(Object pDisp);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's PrintTemplateTeardown event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEPrintTemplateTeardownEventHandler_Internal(Object pDisp);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's PrivacyImpactedStateChange event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEPrivacyImpactedStateChange_EventHandler(Boolean impacted);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's PrivacyImpactedStateChange event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEPrivacyImpactedStateChangeEventHandler_Internal(Boolean impacted);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's ProgressChange event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEProgressChange_EventHandler(Int32 progress, Int32 progressMax);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's ProgressChange event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEProgressChangeEventHandler_Internal(Int32 progress, Int32 progressMax);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's PropertyChange event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEPropertyChange_EventHandler(String property);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's PropertyChange event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEPropertyChangeEventHandler_Internal(String property);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's SetSecureLockIcon event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIESetSecureLockIcon_EventHandler(Int32 secureLockIcon);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's SetSecureLockIcon event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIESetSecureLockIconEventHandler_Internal(Int32 secureLockIcon);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's StatusTextChange event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEStatusTextChange_EventHandler(String text);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's StatusTextChange event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEStatusTextChangeEventHandler_Internal(String text);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's TitleChange event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIETitleChange_EventHandler(String text);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's TitleChange event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIETitleChangeEventHandler_Internal(String text);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowClosing event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEWindowClosing_EventHandler(Boolean isChildWindow, ref Boolean cancel);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowClosing event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEWindowClosingEventHandler_Internal(Boolean isChildWindow, ref Boolean cancel);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetHeight event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEWindowSetHeight_EventHandler(Int32 height);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetHeight event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEWindowSetHeightEventHandler_Internal(Int32 height);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetLeft event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEWindowSetLeft_EventHandler(Int32 left);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetLeft event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEWindowSetLeftEventHandler_Internal(Int32 left);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetResizable event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEWindowSetResizable_EventHandler(Boolean resizable);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetResizable event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEWindowSetResizableEventHandler_Internal(Boolean resizable);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetTop event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEWindowSetTop_EventHandler(Int32 top);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetTop event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEWindowSetTopEventHandler_Internal(Int32 top);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetWidth event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEWindowSetWidth_EventHandler(Int32 width);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowSetWidth event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEWindowSetWidthEventHandler_Internal(Int32 width);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's SetPhishingFilterStatus event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIESetPhishingFilterStatus_EventHandler(Int32 phishingFilterStatus);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's SetPhishingFilterStatus event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIESetPhishingFilterStatusEventHandler_Internal(Int32 phishingFilterStatus);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowStateChanged event.
	/// </summary>
	[ComVisible(false)]
	public delegate void ADXIEWindowStateChanged_EventHandler(UInt32 dwWindowStateFlags, UInt32 dwValidFlagsMask);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's WindowStateChanged event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEWindowStateChangedEventHandler_Internal(UInt32 dwWindowStateFlags, UInt32 dwValidFlagsMask);

	/// <summary>
	/// Provides the delegate that is used for handling the browser's UpdatePageStatus event.
	/// </summary>
	[ComVisible(false)]
	internal delegate void ADXIEUpdatePageStatusEventHandler_Internal(Object pDisp, ref object nPage, ref object fDone);

	/// <summary>
	/// Provides the delegate that is used for handling the OnSendMessage event.
	/// </summary>
	/// <param name="e">An object that contains event data.</param>
	[ComVisible(false)]
	public delegate void ADXIESendMessage_EventHandler(ADXIESendMessageEventArgs e);

	/// <summary>
	/// Provides the delegate that is used for handling the OnTabChanging event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	[ComVisible(false)]
	public delegate void ADXIETabChanging_EventHandler(Object sender);

	/// <summary>
	/// Provides the delegate that is used for handling the OnTabChanged event.
	/// </summary>
	/// <param name="sender">The object where the event handler is attached.</param>
	/// <param name="success">True if the requested tab was activated.</param>
	[ComVisible(false)]
	public delegate void ADXIETabChanged_EventHandler(Object sender, Boolean success);

	#endregion Event Handlers


}
