/*
 * Declares the browser's event callbacks in the form the browser calls them, so that a managed
 * sink can receive them, along with a matching list of internal events for the module to raise.
 * The browser picks the method by its DispId, not by its name. Parameters declared ref are passed
 * by reference, so a value the sink writes into them goes back to the browser. That is how cancel
 * flags, sizes and new-window objects are returned.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// The browser's DWebBrowserEvents2 dispinterface (exdisp.h). The browser calls its members
	/// through IDispatch, so only the DISPIDs (exdispid.h) and the parameter lists matter, not the
	/// member order. It must stay public for the browser to reach a sink through it.
	/// </summary>
	[ComImport, Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface ADXIEWebBrowserEvents
	{
		/// <summary>
		/// The DispIds here do not run in sequence, for example 102, 108 and 105, so a new member
		/// needs its exact id from exdispid.h. Its position in the list does not matter.
		/// </summary>
		[DispId(102)] void StatusTextChange(string text);
		[DispId(108)] void ProgressChange(int progress, int progressMax);
		[DispId(105)] void CommandStateChange(int command, bool enable);
		[DispId(106)] void DownloadBegin();
		[DispId(104)] void DownloadComplete();
		[DispId(113)] void TitleChange(string text);
		[DispId(112)] void PropertyChange(string property);
		/// <summary>
		/// url, flags, targetFrameName, postData and headers arrive as by-reference VARIANTs, which
		/// is why they are typed object. Setting cancel to true is written back to the browser
		/// before the navigation goes on.
		/// </summary>
		[DispId(250)] void BeforeNavigate2([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object url, ref object flags,
			ref object targetFrameName, ref object postData, ref object headers, ref bool cancel);
		/// <summary>
		/// ppDisp is by reference so the sink can hand back an IDispatch of its own for the browser
		/// to use. Setting cancel stops the new window from opening.
		/// </summary>
		[DispId(251)] void NewWindow2([MarshalAs(UnmanagedType.IDispatch)] ref object ppDisp, ref bool cancel);
		[DispId(252)] void NavigateComplete2([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object url);
		[DispId(259)] void DocumentComplete([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object url);
		/// <summary>
		/// Takes no parameters.
		/// </summary>
		[DispId(253)] void OnQuit();
		[DispId(254)] void OnVisible(bool visible);
		[DispId(255)] void OnToolBar(bool toolBar);
		[DispId(256)] void OnMenuBar(bool menuBar);
		[DispId(257)] void OnStatusBar(bool statusBar);
		[DispId(258)] void OnFullScreen(bool fullScreen);
		[DispId(260)] void OnTheaterMode(bool theaterMode);
		[DispId(262)] void WindowSetResizable(bool resizable);
		[DispId(264)] void WindowSetLeft(int left);
		[DispId(265)] void WindowSetTop(int top);
		[DispId(266)] void WindowSetWidth(int width);
		[DispId(267)] void WindowSetHeight(int height);
		/// <summary>
		/// isChildWindow tells a window opened by script apart from a top-level one. Setting cancel
		/// to true keeps the window open.
		/// </summary>
		[DispId(263)] void WindowClosing(bool isChildWindow, ref bool cancel);
		/// <summary>
		/// cx and cy are by reference, so the sink can change the client size the browser is about
		/// to give to the host window.
		/// </summary>
		[DispId(268)] void ClientToHostWindow(ref int cx, ref int cy);
		[DispId(269)] void SetSecureLockIcon(int secureLockIcon);
		[DispId(270)] void FileDownload(bool activeDocument, ref bool cancel);
		/// <summary>
		/// statusCode is a VARIANT, so it is typed object like url and frame. Setting cancel
		/// controls whether the browser goes on to show its own error page.
		/// </summary>
		[DispId(271)] void NavigateError([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object url, ref object frame,
			ref object statusCode, ref bool cancel);
		[DispId(225)] void PrintTemplateInstantiation([MarshalAs(UnmanagedType.IDispatch)] object pDisp);
		[DispId(226)] void PrintTemplateTeardown([MarshalAs(UnmanagedType.IDispatch)] object pDisp);
		/// <summary>
		/// nPage and fDone are VARIANTs passed by reference.
		/// </summary>
		[DispId(227)] void UpdatePageStatus([MarshalAs(UnmanagedType.IDispatch)] object pDisp, ref object nPage, ref object fDone);
		[DispId(272)] void PrivacyImpactedStateChange(bool impacted);
		/// <summary>
		/// Unlike NewWindow2, this one also passes dwFlags and the URLs of the opener and of the
		/// target as plain strings. ppDisp and cancel work the same way as in NewWindow2.
		/// </summary>
		[DispId(273)] void NewWindow3([MarshalAs(UnmanagedType.IDispatch)] ref object ppDisp, ref bool cancel, uint dwFlags,
			string bstrUrlContext, string bstrUrl);
		[DispId(282)] void SetPhishingFilterStatus(int phishingFilterStatus);
		/// <summary>
		/// Only the bits of dwWindowStateFlags that are also set in dwValidFlagsMask carry a value.
		/// </summary>
		[DispId(283)] void WindowStateChanged(uint dwWindowStateFlags, uint dwValidFlagsMask);
	}

	/// <summary>
	/// One event per browser event the module relays (all of DWebBrowserEvents2 but
	/// UpdatePageStatus). ADXIEModule implements every one explicitly: adding a handler creates a
	/// sink helper for it and advises that helper on the browser's connection point.
	/// </summary>
	internal interface ADXIEWebBrowserEvents_Event
	{
		/// <summary>
		/// The events use the same names as the dispinterface members but are listed
		/// alphabetically, with the phishing and window-state events at the end. Their delegate
		/// types carry the _Internal suffix.
		/// </summary>
		event ADXIEBeforeNavigate2EventHandler_Internal BeforeNavigate2;
		event ADXIEClientToHostWindowEventHandler_Internal ClientToHostWindow;
		event ADXIECommandStateChangeEventHandler_Internal CommandStateChange;
		event ADXIEDocumentCompleteEventHandler_Internal DocumentComplete;
		event ADXIEDownloadBeginEventHandler_Internal DownloadBegin;
		event ADXIEDownloadCompleteEventHandler_Internal DownloadComplete;
		event ADXIEFileDownloadEventHandler_Internal FileDownload;
		event ADXIENavigateComplete2EventHandler_Internal NavigateComplete2;
		event ADXIENavigateErrorEventHandler_Internal NavigateError;
		event ADXIENewWindow2EventHandler_Internal NewWindow2;
		event ADXIENewWindow3EventHandler_Internal NewWindow3;
		event ADXIEOnFullScreenEventHandler_Internal OnFullScreen;
		event ADXIEOnMenuBarEventHandler_Internal OnMenuBar;
		event ADXIEOnQuitEventHandler_Internal OnQuit;
		event ADXIEOnStatusBarEventHandler_Internal OnStatusBar;
		event ADXIEOnTheaterModeEventHandler_Internal OnTheaterMode;
		event ADXIEOnToolBarEventHandler_Internal OnToolBar;
		event ADXIEOnVisibleEventHandler_Internal OnVisible;
		event ADXIEPrintTemplateInstantiationEventHandler_Internal PrintTemplateInstantiation;
		event ADXIEPrintTemplateTeardownEventHandler_Internal PrintTemplateTeardown;
		event ADXIEPrivacyImpactedStateChangeEventHandler_Internal PrivacyImpactedStateChange;
		event ADXIEProgressChangeEventHandler_Internal ProgressChange;
		event ADXIEPropertyChangeEventHandler_Internal PropertyChange;
		event ADXIESetSecureLockIconEventHandler_Internal SetSecureLockIcon;
		event ADXIEStatusTextChangeEventHandler_Internal StatusTextChange;
		event ADXIETitleChangeEventHandler_Internal TitleChange;
		event ADXIEWindowClosingEventHandler_Internal WindowClosing;
		event ADXIEWindowSetHeightEventHandler_Internal WindowSetHeight;
		event ADXIEWindowSetLeftEventHandler_Internal WindowSetLeft;
		event ADXIEWindowSetResizableEventHandler_Internal WindowSetResizable;
		event ADXIEWindowSetTopEventHandler_Internal WindowSetTop;
		event ADXIEWindowSetWidthEventHandler_Internal WindowSetWidth;
		event ADXIESetPhishingFilterStatusEventHandler_Internal SetPhishingFilterStatus;
		event ADXIEWindowStateChangedEventHandler_Internal WindowStateChanged;
	}
}
