// Stand-in for the mshtml interop assembly (Internet Explorer's MSHTML): the document, element,
// collection and selection interfaces that the framework and the add-ons use. IIDs are from the
// Windows SDK's mshtml.h, DISPIDs from mshtmdid.h. Only the members the callers use are declared;
// as dispinterfaces they are reached by DISPID, so the partial member lists are safe.
using System.Collections;
using System.Runtime.InteropServices;

namespace mshtml
{
	/// <summary>The document object as the add-ons declare it (they only cast to it).</summary>
	[ComImport, Guid("3050F55F-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface HTMLDocument { }

	/// <summary>
	/// Unlike the real IHTMLDocument2, which also declares the document's url, title, all,
	/// parentWindow and many more members, this stub declares only selection and elementFromPoint,
	/// so those others are reached only through the late-bound members of the document class.
	/// </summary>
	[ComImport, Guid("332C4425-26CB-11D0-B483-00C04FD90119"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IHTMLDocument2
	{
		[DispId(1017)] IHTMLSelectionObject selection { get; }
		[DispId(1068)] IHTMLElement elementFromPoint(int x, int y);
	}

	/// <summary>
	/// The real IHTMLSelectionObject also has createRange, empty and clear; this stub declares only
	/// type.
	/// </summary>
	[ComImport, Guid("3050F25A-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IHTMLSelectionObject
	{
		[DispId(1004)] string type { get; }
	}

	/// <summary>
	/// The real IHTMLElement declares dozens of members, such as tagName, id, innerText and click;
	/// this stub declares only getAttribute.
	/// </summary>
	[ComImport, Guid("3050F1FF-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IHTMLElement
	{
		[DispId(-2147417610)] object getAttribute(string strAttributeName, int lFlags = 0);
	}

	/// <summary>Enumerable, so that Visual Basic's For Each walks it.</summary>
	[ComImport, Guid("3050F21F-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IHTMLElementCollection : IEnumerable
	{
		[DispId(-4)] new IEnumerator GetEnumerator();
	}

	// Element kinds, tested with "is" only: the IID is all they need.
	[ComImport, Guid("3050F1DA-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLAnchorElement { }
	/// <summary>
	/// Unlike the real element interfaces, each with its own properties and methods, these declare
	/// no members, so a cast to one gives access to nothing but its identity.
	/// </summary>
	[ComImport, Guid("3050F265-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLAreaElement { }
	[ComImport, Guid("3050F1F0-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLBRElement { }
	[ComImport, Guid("3050F208-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLBlockElement { }
	[ComImport, Guid("3050F1D8-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLBodyElement { }
	[ComImport, Guid("3050F2BB-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLButtonElement { }
	[ComImport, Guid("3050F25F-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLEmbedElement { }
	[ComImport, Guid("3050F3E7-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLFieldSetElement { }
	[ComImport, Guid("3050F1D9-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLFontElement { }
	[ComImport, Guid("3050F1F7-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLFormElement { }
	[ComImport, Guid("3050F313-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLFrameElement { }
	[ComImport, Guid("3050F319-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLFrameSetElement { }
	[ComImport, Guid("3050F240-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLImgElement { }
	[ComImport, Guid("3050F2B2-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLInputButtonElement { }
	[ComImport, Guid("3050F2AD-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLInputFileElement { }
	[ComImport, Guid("3050F2C2-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLInputImage { }
	[ComImport, Guid("3050F2A6-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLInputTextElement { }
	[ComImport, Guid("3050F32A-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLLabelElement { }
	[ComImport, Guid("3050F205-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLLinkElement { }
	[ComImport, Guid("3050F20E-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLListElement { }
	[ComImport, Guid("3050F266-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLMapElement { }
	[ComImport, Guid("3050F2B5-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLMarqueeElement { }
	[ComImport, Guid("3050F24F-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLObjectElement { }
	[ComImport, Guid("3050F2BC-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLOptionButtonElement { }
	[ComImport, Guid("3050F211-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLOptionElement { }
	[ComImport, Guid("3050F1F5-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLParaElement { }
	[ComImport, Guid("3050F83D-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLParamElement { }
	[ComImport, Guid("3050F20A-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLPhraseElement { }
	[ComImport, Guid("3050F28B-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLScriptElement { }
	[ComImport, Guid("3050F244-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLSelectElement { }
	[ComImport, Guid("3050F375-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLStyleElement { }
	[ComImport, Guid("3050F21E-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLTable { }
	[ComImport, Guid("3050F2EB-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLTableCaption { }
	[ComImport, Guid("3050F23D-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLTableCell { }
	[ComImport, Guid("3050F23A-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLTableCol { }
	[ComImport, Guid("3050F23C-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLTableRow { }
	[ComImport, Guid("3050F23B-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLTableSection { }
	[ComImport, Guid("3050F2AA-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLTextAreaElement { }
	[ComImport, Guid("3050F322-98B5-11CF-BB82-00AA00BDCE0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)] public interface IHTMLTitleElement { }
}
