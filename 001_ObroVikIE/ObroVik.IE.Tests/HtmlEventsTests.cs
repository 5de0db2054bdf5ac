using System;
using System.Collections;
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
		// page to cancel the click. ADXIEHTMLEvents.ConnectTo stops on Mono (see the next test), so the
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

		// Each element gets the sink of its kind (two anchors share one; a table cell gets the text-container
		// sink, a row the control-element sink). On Mono ConnectTo stops before the walk, at
		// Marshal.GetUniqueObjectForIUnknown, and no element sink is made.
		[Fact]
		public void ElementsGetTheSinkOfTheirKind()
		{
			ADXIEHTMLEvents events = Attach(new ADXIEHTMLDocEvents());
			HTMLDocumentClass page = new HTMLDocumentClass("file:///page.html", "<a href='1'>1</a><a href='2'>2</a><table><tr><td>c</td></tr></table>");
			IDictionary helpers = (IDictionary)Field(events, typeof(ADXIEHTMLEvents), "helpers");

			Exception stop = Record.Exception(() => events.ConnectTo(page, ADXIEHTMLSupportedEvents.seAnchors | ADXIEHTMLSupportedEvents.seTable
				| ADXIEHTMLSupportedEvents.seTableRow | ADXIEHTMLSupportedEvents.seTableCell));
			if (stop is PlatformNotSupportedException)
			{
				Assert.Empty(helpers);
				return;
			}
			Assert.Equal(new object[] { "Anchor", "Table", "TableCell", "TableRow" }, new ArrayList(helpers.Keys).ToArray());
			Assert.Equal("HTMLAnchorEvents_SinkHelper", helpers["Anchor"].GetType().Name);
			Assert.Equal("HTMLTextContainerEvents_SinkHelper", helpers["TableCell"].GetType().Name);
			Assert.Equal("HTMLControlElementEvents_SinkHelper", helpers["TableRow"].GetType().Name);
		}
	}
}
