// Stand-in for Internet Explorer's document object model (MSHTML's document, window, element and
// collection objects), built over HtmlAgilityPack. Members are public and named as the callers spell
// them, because the framework and the Visual Basic add-ons call most of them late-bound (by
// reflection). The page is not laid out or rendered: no element lies under any point and there is
// never a text selection. fireEvent lets a host raise a page or element event on the advised sinks.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;
using HtmlAgilityPack;

namespace mshtml
{
	/// <summary>Base of the document, window and element objects: their event connection points.</summary>
	public abstract class HTMLEventSource : ConnectionPointContainer
	{
		protected HTMLEventSource(Predicate<Guid> supports) : base(supports) { }

		/// <summary>
		/// Raises the named event (e.g. "onclick") on every sink advised on this object and returns
		/// false when a sink cancelled it. The event object passed is null: the framework's sinks
		/// hand a non-null one to Marshal.ReleaseComObject, which accepts only real COM objects.
		/// </summary>
		public bool fireEvent(string bstrEventName)
		{
			bool proceed = true;
			foreach (Guid iid in AdvisedInterfaces())
			{
				Type face = Array.Find(typeof(HTMLEventSource).Assembly.GetTypes(), t => t.IsInterface && t.GUID == iid);
				MethodInfo method = face == null ? null : face.GetMethod(bstrEventName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
				if (method == null)
					continue;
				int dispId = ((DispIdAttribute)Attribute.GetCustomAttribute(method, typeof(DispIdAttribute))).Value;
				foreach (object result in Raise(iid, dispId, new object[method.GetParameters().Length]))
					if (false.Equals(result))
						proceed = false;
			}
			return proceed;
		}
	}

	public class HTMLDocumentClass : HTMLEventSource, HTMLDocument, IHTMLDocument2
	{
		private readonly HtmlDocument page = new HtmlDocument();
		private readonly List<HTMLElementClass> elements = new List<HTMLElementClass>();
		private readonly string location;
		private readonly HTMLWindowClass window;

		/// <summary>Parses source, the page loaded from url.</summary>
		public HTMLDocumentClass(string url, string source) : base(iid => iid == typeof(IHTMLDocumentEvents2).GUID)
		{
			this.location = url;
			page.LoadHtml(source);
			foreach (HtmlNode node in page.DocumentNode.Descendants())
				if (node.NodeType == HtmlNodeType.Element)
					elements.Add(HTMLElementClass.Create(this, node));
			window = new HTMLWindowClass(this);
		}

		public string url
		{
			get { return location; }
		}

		public string title
		{
			get
			{
				HtmlNode node = page.DocumentNode.SelectSingleNode("//title");
				return node == null ? string.Empty : HtmlEntity.DeEntitize(node.InnerText).Trim();
			}
		}

		public object parentWindow
		{
			get { return window; }
		}

		/// <summary>Every element of the page, in document order.</summary>
		public IHTMLElementCollection all
		{
			get { return new HTMLElementCollectionClass(elements); }
		}

		/// <summary>The elements with that tag name (any case); "*" gives every element.</summary>
		public IHTMLElementCollection getElementsByTagName(string v)
		{
			return new HTMLElementCollectionClass(elements.FindAll(e => v == "*" || string.Equals(e.Node.Name, v, StringComparison.OrdinalIgnoreCase)));
		}

		public IHTMLSelectionObject selection
		{
			get { return new HTMLSelectionObjectClass(); }
		}

		/// <summary>The page has no layout, so no element lies at any point.</summary>
		public IHTMLElement elementFromPoint(int x, int y)
		{
			return null;
		}
	}

	public class HTMLWindowClass : HTMLEventSource
	{
		private readonly HTMLDocumentClass page;

		internal HTMLWindowClass(HTMLDocumentClass page) : base(iid => iid == typeof(IHTMLWindowEvents2).GUID)
		{
			this.page = page;
		}

		public object document
		{
			get { return page; }
		}
	}

	public class HTMLElementClass : HTMLEventSource, IHTMLElement
	{
		/// <summary>An element offers every element event interface declared here.</summary>
		private static readonly List<Guid> elementEvents = new List<Guid>(Array.ConvertAll(
			Array.FindAll(typeof(HTMLElementClass).Assembly.GetTypes(), t => t.IsInterface && t.Name.Contains("Events")
				&& t != typeof(IHTMLDocumentEvents2) && t != typeof(IHTMLWindowEvents2)), t => t.GUID));

		private HTMLDocumentClass page;
		internal HtmlNode Node;

		protected HTMLElementClass() : base(elementEvents.Contains) { }

		/// <summary>
		/// The attribute's value, or null when the element has none. Names match in any case. Without
		/// flag 2 an href or src is given as the absolute address, resolved against the page's url.
		/// </summary>
		public object getAttribute(string strAttributeName, int lFlags = 0)
		{
			HtmlAttribute attribute = Node.Attributes[strAttributeName.ToLowerInvariant()];
			if (attribute == null)
				return null;
			string value = HtmlEntity.DeEntitize(attribute.Value);
			Uri baseUri, resolved;
			if ((lFlags & 2) == 0 && (attribute.Name == "href" || attribute.Name == "src")
				&& Uri.TryCreate(page.url, UriKind.Absolute, out baseUri) && Uri.TryCreate(baseUri, value, out resolved))
				return resolved.AbsoluteUri;
			return value;
		}

		/// <summary>Makes the object of the element's kind, which is what "is IHTMLxxx" tests see.</summary>
		internal static HTMLElementClass Create(HTMLDocumentClass page, HtmlNode node)
		{
			Func<HTMLElementClass> make;
			string name = node.Name;
			if (name == "input")
				name = "input:" + node.GetAttributeValue("type", "text").ToLowerInvariant();
			HTMLElementClass element = kinds.TryGetValue(name, out make) ? make() : new HTMLElementClass();
			element.page = page;
			element.Node = node;
			return element;
		}

		private static readonly Dictionary<string, Func<HTMLElementClass>> kinds = new Dictionary<string, Func<HTMLElementClass>>
		{
			{ "a", () => new Anchor() }, { "area", () => new Area() }, { "br", () => new BR() }, { "body", () => new Body() },
			{ "blockquote", () => new Block() }, { "pre", () => new Block() }, { "address", () => new Block() }, { "center", () => new Block() },
			{ "button", () => new Button() }, { "embed", () => new Embed() }, { "fieldset", () => new FieldSet() }, { "font", () => new Font() },
			{ "form", () => new Form() }, { "frame", () => new Frame() }, { "frameset", () => new FrameSet() }, { "img", () => new Img() },
			{ "input:button", () => new InputButton() }, { "input:submit", () => new InputButton() }, { "input:reset", () => new InputButton() },
			{ "input:file", () => new InputFile() }, { "input:image", () => new InputImage() }, { "input:text", () => new InputText() },
			{ "input:password", () => new InputText() }, { "input:hidden", () => new InputText() },
			{ "input:checkbox", () => new OptionButton() }, { "input:radio", () => new OptionButton() },
			{ "label", () => new Label() }, { "link", () => new Link() }, { "ul", () => new List() }, { "ol", () => new List() },
			{ "dl", () => new List() }, { "map", () => new Map() }, { "marquee", () => new Marquee() }, { "object", () => new ObjectElement() },
			{ "option", () => new Option() }, { "p", () => new Para() }, { "param", () => new Param() },
			{ "b", () => new Phrase() }, { "i", () => new Phrase() }, { "u", () => new Phrase() }, { "em", () => new Phrase() },
			{ "strong", () => new Phrase() }, { "code", () => new Phrase() }, { "small", () => new Phrase() }, { "big", () => new Phrase() },
			{ "script", () => new Script() }, { "select", () => new Select() }, { "style", () => new Style() }, { "table", () => new Table() },
			{ "caption", () => new TableCaption() }, { "td", () => new TableCell() }, { "th", () => new TableCell() },
			{ "col", () => new TableCol() }, { "colgroup", () => new TableCol() }, { "tr", () => new TableRow() },
			{ "thead", () => new TableSection() }, { "tbody", () => new TableSection() }, { "tfoot", () => new TableSection() },
			{ "textarea", () => new TextArea() }, { "title", () => new Title() },
		};

		private sealed class Anchor : HTMLElementClass, IHTMLAnchorElement { }
		private sealed class Area : HTMLElementClass, IHTMLAreaElement { }
		private sealed class BR : HTMLElementClass, IHTMLBRElement { }
		private sealed class Block : HTMLElementClass, IHTMLBlockElement { }
		private sealed class Body : HTMLElementClass, IHTMLBodyElement { }
		private sealed class Button : HTMLElementClass, IHTMLButtonElement { }
		private sealed class Embed : HTMLElementClass, IHTMLEmbedElement { }
		private sealed class FieldSet : HTMLElementClass, IHTMLFieldSetElement { }
		private sealed class Font : HTMLElementClass, IHTMLFontElement { }
		private sealed class Form : HTMLElementClass, IHTMLFormElement { }
		private sealed class Frame : HTMLElementClass, IHTMLFrameElement { }
		private sealed class FrameSet : HTMLElementClass, IHTMLFrameSetElement { }
		private sealed class Img : HTMLElementClass, IHTMLImgElement { }
		private sealed class InputButton : HTMLElementClass, IHTMLInputButtonElement { }
		private sealed class InputFile : HTMLElementClass, IHTMLInputFileElement { }
		private sealed class InputImage : HTMLElementClass, IHTMLInputImage { }
		private sealed class InputText : HTMLElementClass, IHTMLInputTextElement { }
		private sealed class Label : HTMLElementClass, IHTMLLabelElement { }
		private sealed class Link : HTMLElementClass, IHTMLLinkElement { }
		private sealed class List : HTMLElementClass, IHTMLListElement { }
		private sealed class Map : HTMLElementClass, IHTMLMapElement { }
		private sealed class Marquee : HTMLElementClass, IHTMLMarqueeElement { }
		private sealed class ObjectElement : HTMLElementClass, IHTMLObjectElement { }
		private sealed class OptionButton : HTMLElementClass, IHTMLOptionButtonElement { }
		private sealed class Option : HTMLElementClass, IHTMLOptionElement { }
		private sealed class Para : HTMLElementClass, IHTMLParaElement { }
		private sealed class Param : HTMLElementClass, IHTMLParamElement { }
		private sealed class Phrase : HTMLElementClass, IHTMLPhraseElement { }
		private sealed class Script : HTMLElementClass, IHTMLScriptElement { }
		private sealed class Select : HTMLElementClass, IHTMLSelectElement { }
		private sealed class Style : HTMLElementClass, IHTMLStyleElement { }
		private sealed class Table : HTMLElementClass, IHTMLTable { }
		private sealed class TableCaption : HTMLElementClass, IHTMLTableCaption { }
		private sealed class TableCell : HTMLElementClass, IHTMLTableCell { }
		private sealed class TableCol : HTMLElementClass, IHTMLTableCol { }
		private sealed class TableRow : HTMLElementClass, IHTMLTableRow { }
		private sealed class TableSection : HTMLElementClass, IHTMLTableSection { }
		private sealed class TextArea : HTMLElementClass, IHTMLTextAreaElement { }
		private sealed class Title : HTMLElementClass, IHTMLTitleElement { }
	}

	public class HTMLElementCollectionClass : IHTMLElementCollection
	{
		private readonly List<HTMLElementClass> items;

		internal HTMLElementCollectionClass(List<HTMLElementClass> items)
		{
			this.items = items;
		}

		public IEnumerator GetEnumerator()
		{
			return items.ToArray().GetEnumerator();
		}
	}

	public class HTMLSelectionObjectClass : IHTMLSelectionObject
	{
		/// <summary>"None": the stand-in page has no text selection.</summary>
		public string type
		{
			get { return "None"; }
		}
	}
}
