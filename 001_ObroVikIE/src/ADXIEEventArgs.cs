using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// Event data of the cancellable HTML events: setting Cancel to true cancels the default action.
	/// </summary>
	[ComVisible(false)]
	public class OBDELIXCancelEventArgs : EventArgs
	{
		private bool cancel;

		public bool Cancel
		{
			get { return cancel; }
			set { cancel = value; }
		}
	}

	/// <summary>
	/// Event data of the OnError event: setting Handled to true suppresses the error dialog.
	/// </summary>
	[ComVisible(false)]
	public class ADXIEErrorEventArgs : EventArgs
	{
		private Exception exception;
		private bool handled;

		public ADXIEErrorEventArgs(Exception e)
		{
			this.exception = e;
		}

		/// <summary>The exception that occurred.</summary>
		public Exception Exception
		{
			get { return exception; }
		}

		public bool Handled
		{
			get { return handled; }
			set { handled = value; }
		}
	}

	/// <summary>
	/// Event data of the OnSendMessage event: a message that reached the hidden messaging window.
	/// </summary>
	[ComVisible(false)]
	public class ADXIESendMessageEventArgs : EventArgs
	{
		private int message;
		private IntPtr wParam;
		private IntPtr lParam;

		public ADXIESendMessageEventArgs(int message, IntPtr wParam, IntPtr lParam)
		{
			this.message = message;
			this.wParam = wParam;
			this.lParam = lParam;
		}

		public int Message
		{
			get { return message; }
		}

		public IntPtr WParam
		{
			get { return wParam; }
		}

		public IntPtr LParam
		{
			get { return lParam; }
		}
	}

	/// <summary>
	/// Event data of the OnBeforeShowEx event: setting Cancel to true keeps the bar hidden.
	/// </summary>
	[ComVisible(false)]
	public class ADXIEBeforeShowEventArgs : EventArgs
	{
		private bool cancel;

		public ADXIEBeforeShowEventArgs(bool cancel)
		{
			this.cancel = cancel;
		}

		public bool Cancel
		{
			get { return cancel; }
			set { cancel = value; }
		}
	}

	/// <summary>
	/// Event data of the OnBeforeHideEx event: setting Cancel to true keeps the bar shown.
	/// </summary>
	[ComVisible(false)]
	public class ADXIEBeforeHideEventArgs : EventArgs
	{
		private bool cancel;

		public ADXIEBeforeHideEventArgs(bool cancel)
		{
			this.cancel = cancel;
		}

		public bool Cancel
		{
			get { return cancel; }
			set { cancel = value; }
		}
	}

	/// <summary>
	/// Event data of the OnHeightAdjust event: the toolbar takes the Height the handler leaves.
	/// </summary>
	[ComVisible(false)]
	public class ADXIEHeightAdjustEventArgs : EventArgs
	{
		private int height;

		public ADXIEHeightAdjustEventArgs(int height)
		{
			this.height = height;
		}

		public int Height
		{
			get { return height; }
			set { height = value; }
		}
	}

	/// <summary>
	/// Event data of the OnCreateMenuItem event: the handler may move the item (Position) or cancel it.
	/// </summary>
	[ComVisible(false)]
	public class ADXIECreateMenuItemEventArgs : EventArgs
	{
		private IntPtr hMenu;
		private int position;
		private ADXIEMenuContexts contexts;
		private ADXIEExtendedMenuContexts extendedContexts;
		private Point location;
		private bool cancel;

		public ADXIECreateMenuItemEventArgs(IntPtr hMenu, int position, ADXIEMenuContexts contexts,
			ADXIEExtendedMenuContexts extendedContexts, Point location, bool cancel)
		{
			this.hMenu = hMenu;
			this.position = position;
			this.contexts = contexts;
			this.extendedContexts = extendedContexts;
			this.location = location;
			this.cancel = cancel;
		}

		/// <summary>The handle of the context menu.</summary>
		public IntPtr HMenu
		{
			get { return hMenu; }
		}

		public int Position
		{
			get { return position; }
			set { position = value; }
		}

		/// <summary>The contexts of the element the menu was opened on.</summary>
		public ADXIEMenuContexts Contexts
		{
			get { return contexts; }
		}

		public ADXIEExtendedMenuContexts ExtendedContexts
		{
			get { return extendedContexts; }
		}

		/// <summary>The screen location of the menu.</summary>
		public Point Location
		{
			get { return location; }
		}

		public bool Cancel
		{
			get { return cancel; }
			set { cancel = value; }
		}
	}

	/// <summary>
	/// Event data of the OnCreatePopupMenu event.
	/// </summary>
	[ComVisible(false)]
	public class ADXIECreatePopupMenuEventArgs : EventArgs
	{
	}

	/// <summary>
	/// Event data of the BeforeNavigate2 event: setting Cancel to true cancels the navigation.
	/// </summary>
	[ComVisible(false)]
	public class ADXIEBeforeNavigate2EventArgs : EventArgs
	{
		private object pDisp;
		private string url;
		private int flags;
		private string targetFrameName;
		private object postData;
		private string headers;
		private bool cancel;

		public ADXIEBeforeNavigate2EventArgs(object pDisp, string url, int flags, string targetFrameName,
			object postData, string headers, bool cancel)
		{
			this.pDisp = pDisp;
			this.url = url;
			this.flags = flags;
			this.targetFrameName = targetFrameName;
			this.postData = postData;
			this.headers = headers;
			this.cancel = cancel;
		}

		/// <summary>The window or frame object that navigates.</summary>
		public object PDisp
		{
			get { return pDisp; }
		}

		public string Url
		{
			get { return url; }
		}

		public int Flags
		{
			get { return flags; }
		}

		public string TargetFrameName
		{
			get { return targetFrameName; }
		}

		public object PostData
		{
			get { return postData; }
		}

		public string Headers
		{
			get { return headers; }
		}

		public bool Cancel
		{
			get { return cancel; }
			set { cancel = value; }
		}
	}

	/// <summary>
	/// Event data of the NavigateComplete2 event.
	/// </summary>
	[ComVisible(false)]
	public class ADXIENavigateComplete2EventArgs : EventArgs
	{
		private object pDisp;
		private string url;

		public ADXIENavigateComplete2EventArgs(object pDisp, string url)
		{
			this.pDisp = pDisp;
			this.url = url;
		}

		public object PDisp
		{
			get { return pDisp; }
		}

		public string Url
		{
			get { return url; }
		}
	}

	/// <summary>
	/// Event data of the NavigateError event. StatusCode is the HTTP status or the error code of the
	/// failed navigation (for example 403 or 404); setting Cancel to true cancels the error page.
	/// </summary>
	[ComVisible(false)]
	public class ADXIENavigateErrorEventArgs : EventArgs
	{
		private object pDisp;
		private string url;
		private string frame;
		private int statusCode;
		private bool cancel;

		public ADXIENavigateErrorEventArgs(object pDisp, string url, string frame, int statusCode, bool cancel)
		{
			this.pDisp = pDisp;
			this.url = url;
			this.frame = frame;
			this.statusCode = statusCode;
			this.cancel = cancel;
		}

		public object PDisp
		{
			get { return pDisp; }
		}

		public string Url
		{
			get { return url; }
		}

		public string Frame
		{
			get { return frame; }
		}

		public int StatusCode
		{
			get { return statusCode; }
		}

		public bool Cancel
		{
			get { return cancel; }
			set { cancel = value; }
		}
	}

	/// <summary>
	/// Event data of the NewWindow2 event: the handler may supply the new window (PpDisp) or cancel it.
	/// </summary>
	[ComVisible(false)]
	public class ADXIENewWindow2EventArgs : EventArgs
	{
		private object ppDisp;
		private bool cancel;

		public ADXIENewWindow2EventArgs(object ppDisp, bool cancel)
		{
			this.ppDisp = ppDisp;
			this.cancel = cancel;
		}

		public object PpDisp
		{
			get { return ppDisp; }
			set { ppDisp = value; }
		}

		public bool Cancel
		{
			get { return cancel; }
			set { cancel = value; }
		}
	}

	/// <summary>
	/// Event data of the NewWindow3 event: NewWindow2's data plus the NWMF flags and both URLs.
	/// </summary>
	[ComVisible(false)]
	public class ADXIENewWindow3EventArgs : ADXIENewWindow2EventArgs
	{
		private uint flags;
		private string urlContext;
		private string url;

		public ADXIENewWindow3EventArgs(object ppDisp, bool cancel, uint flags, string urlContext, string url)
			: base(ppDisp, cancel)
		{
			this.flags = flags;
			this.urlContext = urlContext;
			this.url = url;
		}

		public uint Flags
		{
			get { return flags; }
		}

		/// <summary>The URL of the page that opens the window.</summary>
		public string UrlContext
		{
			get { return urlContext; }
		}

		public string Url
		{
			get { return url; }
		}
	}

	/// <summary>
	/// Event data of the FileDownload event: setting Cancel to true cancels the download.
	/// </summary>
	[ComVisible(false)]
	public class ADXIEFileDownloadEventArgs : EventArgs
	{
		private bool activeDocument;
		private bool cancel;

		public ADXIEFileDownloadEventArgs(bool activeDocument, bool cancel)
		{
			this.activeDocument = activeDocument;
			this.cancel = cancel;
		}

		/// <summary>True when the download is of a document the browser shows itself.</summary>
		public bool ActiveDocument
		{
			get { return activeDocument; }
		}

		public bool Cancel
		{
			get { return cancel; }
			set { cancel = value; }
		}
	}

	/// <summary>
	/// Event data of the ClientToHostWindow event: the handler converts the client size in CX and CY
	/// to the host window size.
	/// </summary>
	[ComVisible(false)]
	public class ADXIEClientToHostWindowEventArgs : EventArgs
	{
		private int cx;
		private int cy;

		public ADXIEClientToHostWindowEventArgs(int cx, int cy)
		{
			this.cx = cx;
			this.cy = cy;
		}

		public int CX
		{
			get { return cx; }
			set { cx = value; }
		}

		public int CY
		{
			get { return cy; }
			set { cy = value; }
		}
	}
}
