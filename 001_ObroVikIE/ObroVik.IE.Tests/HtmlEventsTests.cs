using System;
using System.Reflection;
using mshtml;
using ObroVik.IE;
using Xunit;

namespace ObroVik.IE.Tests
{
	public class HtmlEventsTests
	{
		private const BindingFlags Hidden = BindingFlags.Instance | BindingFlags.NonPublic;

		private static object Field(object owner, Type type, string name) => type.GetField(name, Hidden).GetValue(owner);

		/// <summary>The page-events component after the module hands it over (SetModule), and the ADXIEHTMLEvents it then owns.</summary>
		private static ADXIEHTMLEvents Attach(ADXIEHTMLDocEvents component)
		{
			typeof(ADXIEHTMLDocEvents).GetMethod("SetModule", Hidden).Invoke(component, new object[] { new ADXIEModule() });
			return (ADXIEHTMLEvents)Field(component, typeof(ADXIEHTMLDocEvents), "events");
		}

		// A click on the page reaches the add-on's OnClick handler, and its Cancel makes the sink tell the
		// page to cancel the click. ADXIEHTMLEvents.ConnectTo stops on Mono at
		// Marshal.GetUniqueObjectForIUnknown (see the README), so the
		// document sink it holds is connected to the page directly.
		[Fact]
		public void DocumentClickReachesHandlerAndCancelIsHonoured()
		{
			ADXIEHTMLDocEvents component = new ADXIEHTMLDocEvents();
			ADXIEHTMLEvents events = Attach(component);
			HTMLDocumentClass page = new HTMLDocumentClass("file:///page.html", "<html><body><p>text</p></body></html>");
			object sink = Field(events, typeof(ADXIEHTMLEvents), "document");
			Assert.True((bool)sink.GetType().GetMethod("ConnectTo", Hidden).Invoke(sink, new object[] { page }));
			int clicks = 0;
			component.OnClick += (sender, eventObject, e) => { clicks++; e.Cancel = true; };

			Assert.False(page.fireEvent("onclick"));
			Assert.Equal(1, clicks);
		}
	}
}
