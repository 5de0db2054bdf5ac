// Stand-in for Internet Explorer's browser object (the SHDocVw interop assembly, Interop.SHDocVw):
// the WebBrowser interface as the add-ons use it, and a browser that loads file: pages and http:
// pages of this machine (loopback only), parses them into the mshtml stand-in document, and raises
// the DWebBrowserEvents2 events on the sinks advised through its connection point (IID and DISPIDs
// from the Windows SDK's exdisp.h/exdispid.h; the WebBrowser DISPIDs are those of exdisp.idl).
// Navigate raises its events before it returns; PostData and Headers are not sent.
using System;
using System.IO;
using System.Net;
using System.Runtime.InteropServices;
using System.Text;
using Interop.SHDocVw;
using mshtml;

namespace Interop.SHDocVw
{
	[ComImport, Guid("D30C1661-CDAF-11D0-8A3E-00C04FC9E26E"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface WebBrowser
	{
		[DispId(104)] void Navigate(string URL, [Optional] ref object Flags, [Optional] ref object TargetFrameName, [Optional] ref object PostData, [Optional] ref object Headers);
		[DispId(203)] object Document { get; }
		[DispId(210)] string LocationName { get; }
		[DispId(211)] string LocationURL { get; }
	}
}

// The browser object lives in the namespace SHDocVw, which three framework files import (they use
// no type of it; a namespace exists in an assembly only through its types).
namespace SHDocVw
{
	public class WebBrowserClass : ConnectionPointContainer, WebBrowser
	{
		public static readonly Guid DWebBrowserEvents2 = new Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D");
		private const int DISPID_DOWNLOADCOMPLETE = 104, DISPID_DOWNLOADBEGIN = 106, DISPID_TITLECHANGE = 113,
			DISPID_BEFORENAVIGATE2 = 250, DISPID_NAVIGATECOMPLETE2 = 252, DISPID_DOCUMENTCOMPLETE = 259, DISPID_NAVIGATEERROR = 271;
		/// <summary>Status codes of a page that could not be fetched (urlmon's INET_E_RESOURCE_NOT_FOUND, INET_E_OBJECT_NOT_FOUND).</summary>
		private const int INET_E_RESOURCE_NOT_FOUND = unchecked((int)0x800C0005), INET_E_OBJECT_NOT_FOUND = unchecked((int)0x800C0006);

		private HTMLDocumentClass document;

		public WebBrowserClass() : base(iid => iid == DWebBrowserEvents2) { }

		public object Document
		{
			get { return document; }
		}

		public string LocationURL
		{
			get { return document == null ? string.Empty : document.url; }
		}

		/// <summary>The page's title, or its address when it has none.</summary>
		public string LocationName
		{
			get { return document == null || document.title.Length == 0 ? LocationURL : document.title; }
		}

		/// <summary>
		/// Loads URL: a file: address or path, or an http: address on this machine ("host/page" is
		/// taken as http://host/page). A sink that sets Cancel in BeforeNavigate2 stops it; a page
		/// that fails raises NavigateError with its HTTP status (or an INET_E_ code) and the
		/// current page stays.
		/// </summary>
		public void Navigate(string URL, [Optional] ref object Flags, [Optional] ref object TargetFrameName, [Optional] ref object PostData, [Optional] ref object Headers)
		{
			object[] before = { this, URL, Flags, TargetFrameName, PostData, Headers, false };
			Raise(DWebBrowserEvents2, DISPID_BEFORENAVIGATE2, before);
			if ((bool)before[6])
				return;
			Raise(DWebBrowserEvents2, DISPID_DOWNLOADBEGIN);
			Uri address = null;
			string source = null;
			int status = INET_E_RESOURCE_NOT_FOUND;
			try
			{
				address = ToUri(URL);
				source = Load(address);
			}
			catch (FileNotFoundException) { status = INET_E_OBJECT_NOT_FOUND; }
			catch (DirectoryNotFoundException) { status = INET_E_OBJECT_NOT_FOUND; }
			catch (WebException e)
			{
				HttpWebResponse response = e.Response as HttpWebResponse;
				if (response != null)
					status = (int)response.StatusCode;
			}
			catch (UriFormatException) { }
			catch (NotSupportedException) { }
			if (source == null)
			{
				Raise(DWebBrowserEvents2, DISPID_NAVIGATEERROR, this, URL, string.Empty, status, false);
				Raise(DWebBrowserEvents2, DISPID_DOWNLOADCOMPLETE);
				return;
			}
			document = new HTMLDocumentClass(address.AbsoluteUri, source);
			Raise(DWebBrowserEvents2, DISPID_NAVIGATECOMPLETE2, this, document.url);
			Raise(DWebBrowserEvents2, DISPID_TITLECHANGE, LocationName);
			Raise(DWebBrowserEvents2, DISPID_DOWNLOADCOMPLETE);
			Raise(DWebBrowserEvents2, DISPID_DOCUMENTCOMPLETE, this, document.url);
		}

		private static Uri ToUri(string url)
		{
			Uri address;
			if (Uri.TryCreate(url, UriKind.Absolute, out address) && (address.Scheme == Uri.UriSchemeFile || address.Scheme == Uri.UriSchemeHttp))
				return address;
			if (address != null)
				throw new NotSupportedException(url);
			if (File.Exists(url))
				return new Uri(Path.GetFullPath(url));
			return new Uri("http://" + url);
		}

		private static string Load(Uri address)
		{
			if (address.IsFile)
				return File.ReadAllText(address.LocalPath);
			if (!address.IsLoopback)
				throw new NotSupportedException("Only pages of this machine are loaded: " + address);
			HttpWebRequest request = (HttpWebRequest)WebRequest.Create(address);
			request.AllowAutoRedirect = false;
			using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
			using (StreamReader reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8, true))
				return reader.ReadToEnd();
		}
	}
}
