using System;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// Specifies a preferred way to load an IE COM add-in.
	/// </summary>
	[ComVisible(false)]
	public enum ADXIELoadBehavior
	{
		/// <summary>
		/// Specifies that an IE COM add-in will be loaded at startup of the browser.
		/// </summary>
		lbLoadAtStartup = 1,
		/// <summary>
		/// Specifies that an IE COM add-in will be loaded on demand only.
		/// </summary>
		lbLoadOnDemand = 2,
		/// <summary>
		/// Specifies that an IE COM add-in will be disconnected at the next browser startup.
		/// </summary>
		lbDisconnected = 0
	}

	/// <summary>
	/// Values of the ADXIECommandMenuType enumeration specify an automatic menu where the IE command will be placed. 
	/// </summary>
	[ComVisible(false)]
	public enum ADXIECommandMenuType
	{
		/// <summary>
		/// Specifies that the IE command will be placed in the ADXIE MenuBar or ToolBar.
		/// </summary>
		cmtNone = 1,
		/// <summary>
		/// Specifies that the IE command will be placed in the Tools menu or ToolBar.
		/// </summary>
		cmtShowInToolsMenu = 2,
		/// <summary>
		/// Specifies that the IE command will be placed in the Help menu or ToolBar.
		/// </summary>
		cmtShowInHelpMenu = 3,
		/// <summary>
		/// Specifies that the IE command will be placed in the context menu.
		/// </summary>
		ShowInContextMenu = 4
	}

	/// <summary>
	/// Values of the ADXIECommandStyle enumeration specify the characteristics (style) of an IE command.
	/// </summary>
	[ComVisible(false)]
	public enum ADXIECommandStyle
	{
		/// <summary>
		/// Specifies that an IE command is a common button of the ADXIE ToolBar.
		/// </summary>
		csButton = 1,
		/// <summary>
		/// Specifies that an IE command is a toggle button of the ADXIE ToolBar.
		/// </summary>
		csToggleButton = 2,
		/// <summary>
		///  You can only configure this style at design time. Select the SubMenu.ClickType 
		///  property to determine how to handle a left-button click on the Whole Drop SubMenu icon.
		/// </summary>
		csWholeDropDown = 3,
		/// <summary>
		/// Specifies that an IE command is a drop-down button of the ADXIE ToolBar. 
		/// </summary>
		csDropDown = 4
	}

	/// <summary>
	/// Describes an IE command button.
	/// </summary>
	internal struct ADXIECommandInfo
	{
		public string tooltip;
		public int defaultImageIndex;
		public int normalImage;
		public int largeImage;
		public Win32.TBBUTTON btn;
	}

	/// <summary>
	/// Values of the ADXIECommandStateChangeConstants enumeration specify an IE command or action.
	/// </summary>
	[ComVisible(false)]
	public enum ADXIECommandStateChangeConstants
	{
		/// <summary>
		/// Specifies an update of IE commands for the specific window.
		/// </summary>
		cscUpdateCommands = -1,
		/// <summary>
		/// Specifies the Forward command (navigation).
		/// </summary>
		cscNavigateForward = 1,
		/// <summary>
		/// Specifies the Back command (navigation).
		/// </summary>
		cscNavigateBack = 2
	}

	/// <summary>
	/// Values of the ADXIEBuiltInMenus enumeration determine which IE menu is regarded as the built-in menu.
	/// </summary>
	[ComVisible(false)]
	public enum ADXIEBuiltInMenus
	{
		/// <summary>
		/// File Menu
		/// </summary>
		bmFile = 1,
		/// <summary>
		/// Edit Menu
		/// </summary>
		bmEdit = 2,
		/// <summary>
		/// View Menu
		/// </summary>
		bmView = 3,
		/// <summary>
		/// Tools Menu
		/// </summary>
		bmTools = 4,
		/// <summary>
		/// Help Menu
		/// </summary>
		bmHelp = 5
	}

	/// <summary>
	/// Values of the ADXIEDockPosition enumeration determine the docking position of a ADXIEDockableWindow object.
	/// </summary>
  [ComVisible(false)]
  [Flags]
  public enum ADXIEDockPosition
  {
      /// <summary>
      /// Specifies the vertical orientation of a Dockable Window.
      /// </summary>
      Vertical = 0x1,
      /// <summary>
      /// Specifies the horizontal orientation of a Dockable Window.
      /// </summary>
      Horizontal = 0x2
  }

	/// <summary>
	/// Values of the ADXIEHTMLSupportedEvents enumeration specify training ADXIE events in processed IE HTML documents.
	/// </summary>
	[ComVisible(false)]
	[Flags]
	public enum ADXIEHTMLSupportedEvents: long
	{
		/// <summary>
		/// Represents an empty value.
		/// </summary>
		seUnknown             = 0x0,
		/// <summary>
		/// Supports the IHTMLDocument2 OnHTMLEvent event.
		/// </summary>
		seDocument = 0x1,
		/// <summary>
		/// Supports the IHTMLWindow2 OnHTMLEvent event.
		/// </summary>
		seWindow           = 0x2,
		/// <summary>
		/// Supports the IHTMLDOMDocumentEvents_SupportUnsoliciteDownload OnHTMLEvent event.
		/// </summary>
		seAnchors            = 0x4,
		/// <summary>
		/// Supports the IHTMLAreaEvents OnHTMLEvent event.   
		/// </summary>
		seArea               = 0x8,
		/// <summary>
		/// Supports the IHTMLButtonElementEvents OnHTMLEvent event.   
		/// </summary>
		seButton   = 0x10,
		/// <summary>
		/// Supports the IHTMLTableRowEvents OnHTMLEvent event.   
		/// </summary>
		seTableRow = 0x20,
		/// <summary>
		/// Supports the IHTMLFramesetEvents OnHTMLEvent event.   
		/// </summary>
		seFrameSet = 0x40,
		/// <summary>
		/// Supports the IElementEvents OnHTMLEvent event.   
		/// </summary>
		seForm          = 0x80,
		/// <summary>
		/// Supports the IHTMLFrameElementEvents OnHTMLEvent event.   
		/// </summary>
		seFrame          = 0x100,
		/// <summary>
		/// Supports the IHTMLImageElementEvents OnHTMLEvent event.   
		/// </summary>
		seImage           = 0x200,
		/// <summary>
		/// Supports the IHTMLInputFileElementEvents OnHTMLEvent event.   
		/// </summary>
		seInputFile   = 0x400,
		/// <summary>
		/// Supports the IHTMLInputImageEvents OnHTMLEvent event.   
		/// </summary>
		seInputImage = 0x800,
		/// <summary>
		/// Supports the IHTMLInputTextElementEvents OnHTMLEvent event.   
		/// </summary>
		seInputText   = 0x1000,
		/// <summary>
		/// Supports the IHTMLLabelEvents OnHTMLEvent event.   
		/// </summary>
		seLabel                 = 0x2000,
		/// <summary>
		/// Supports the IHTMLLinkElementEvents OnHTMLEvent event.   
		/// </summary>
		seLink                  = 0x4000,
		/// <summary>
		/// Supports the IHTMLMapEvents OnHTMLEvent event.   
		/// </summary>
		seMap                   = 0x8000,
		/// <summary>
		/// Supports the IHTMLMarqueeEvents OnHTMLEvent event.   
		/// </summary>
		seMarquee             = 0x10000,
		/// <summary>
		/// Supports the IHTMLObjectElementEvents OnHTMLEvent event.   
		/// </summary>
		seObject              = 0x20000,
		/// <summary>
		/// Supports the IHTMLOptionButtonElementEvents OnHTMLEvent event.   
		/// </summary>
		seOptionButton   = 0x40000,
		/// <summary>
		/// Supports the IHTMLScriptEvents OnHTMLEvent event.   
		/// </summary>
		seScript               = 0x80000,
		/// <summary>
		/// Supports the IHTMLSelectElementEvents OnHTMLEvent event.   
		/// </summary>
		seSelect             = 0x100000,
		/// <summary>
		/// Supports the IHTMLStyleEvents OnHTMLEvent event.   
		/// </summary>
		seStyle                = 0x200000,
		/// <summary>
		/// Supports the IHTMLTableEvents OnHTMLEvent event.   
		/// </summary>
		seTable               = 0x400000,
		/// <summary>
		/// Supports the IHTMLTextAreaElementEvents OnHTMLEvent event.   
		/// </summary>
		seTextArea         = 0x800000,
		/// <summary>
		/// Supports the IDOMHTMLInputButtonElementEvents OnHTMLEvent event.   
		/// </summary>
		seInputButton   = 0x1000000,
		/// <summary>
		/// Supports the IDOMHTMLListElementEvents OnHTMLEvent event.   
		/// </summary>
		seList                = 0x2000000,
		/// <summary>
		/// Supports the IDOMHTMLOptionElementEvents OnHTMLEvent event.   
		/// </summary>
		seOption            = 0x4000000,
		/// <summary>
		/// Supports the IDOMHTMLParagraphElementEvents OnHTMLEvent event.   
		/// </summary>
		sePara                = 0x8000000,
		/// <summary>
		/// Supports the IDOMHTMLParamElementEvents OnHTMLEvent event.   
		/// </summary>
		seParam              = 0x10000000,
		/// <summary>
		/// Supports the IDOMHTMLPhraseElementEvents OnHTMLEvent event.   
		/// </summary>
		sePhrase            = 0x20000000,
		/// <summary>
		/// Supports the IDOMHTMLTitleElementEvents OnHTMLEvent event.   
		/// </summary>
		seTitle               = 0x40000000,
		/// <summary>
		/// Supports the IDOMHTMLTableCaptionElementEvents OnHTMLEvent event.   
		/// </summary>
		seTableCaption  = 0x80000000,
		/// <summary>
		/// Supports the IDOMHTMLTableCellElementEvents OnHTMLEvent event.   
		/// </summary>
		seTableCell       = 0x100000000,
		/// <summary>
		/// Supports the IDOMHTMLTableColElementEvents OnHTMLEvent event.   
		/// </summary>
		seTableCol        = 0x200000000,
		/// <summary>
		/// Supports the IDOMHTMLTableSectionElementEvents OnHTMLEvent event.   
		/// </summary>
		seTableSection = 0x400000000,
		/// <summary>
		/// Supports the IHTMLBodyElementEvents OnHTMLEvent event.   
		/// </summary>
		seBody                = 0x800000000,
		/// <summary>
		/// Supports the IDOMHTMLFieldSetElementEvents OnHTMLEvent event.   
		/// </summary>
		seFieldSet        = 0x1000000000,
		/// <summary>
		/// Supports the IDOMHTMLFontElementEvents OnHTMLEvent event.   
		/// </summary>
		seFont               = 0x2000000000,
		/// <summary>
		/// Supports the IHTMLEmbedEvents2 OnHTMLEvent event.   
		/// </summary>
		seEmbed             = 0x4000000000,
		/// <summary>
		/// Supports the IHTMLElement OnHTMLEvent event.   
		/// </summary>
		seBR                   = 0x8000000000,
		/// <summary>
		/// Supports the IHTMLBlockElement OnHTMLEvent event.   
		/// </summary>
		seBlock               = 0x10000000000
	}

	/// <summary>
	/// Values of the ADXIEMenuContexts enumeration specify from which context menus (kinds of IE popup/context menus) the ADXIE Add-in is to be called.
	/// </summary>
    [ComVisible(false)]
    [Flags]
    public enum ADXIEMenuContexts : byte
    {
		/// <summary>
		/// Any context menu
		/// </summary>
	    mcAll = 0x0,
		/// <summary>
		/// Regular context menu
		/// </summary>
	    mcDefault = 0x1,
		/// <summary>
		/// Context menu on an image
		/// </summary>
	    mcImages = 0x2,
		/// <summary>
		/// Context menu over a control
		/// </summary>
	    mcControls = 0x4,
		/// <summary>
		/// Context menu over a table
		/// </summary>
	    mcTables = 0x8,
		/// <summary>
		/// Context menu over a text selection
		/// </summary>
	    mcTextSelection = 0x10,
		/// <summary>
		/// Context menu on an anchor (link)
		/// </summary>
	    mcAnchor = 0x20
    }

	/// <summary>
	/// Values of the ADXIEExtendedMenuContexts enumeration specify from which context menus (kinds of IE popup/context menus) the ADXIE Add-in is to be called.
	/// </summary>
    [ComVisible(false)]
    [Flags]
    public enum ADXIEExtendedMenuContexts : long
    {
		/// <summary>
		/// Default value for any context menu
		/// </summary>
	    ecNone = 0x0,
        /// <summary>
        /// For internal use (a ADXIEMenuContexts)
        /// </summary>
	    ecAnchor = 0x4,
		/// <summary>
		/// The area contained in an image map
		/// </summary>
	    ecArea = 0x8,
		/// <summary>
		/// Represents both types of button controls  (&lt;BUTTON&gt; and &lt;INPUT TYPE=BUTTON&gt;)
		/// </summary>
	    ecButton = 0x10,
		/// <summary>
		/// Represents a row in a table or in any table section (header, footer, or body)
		/// </summary>
	    ecTableRow = 0x20,
		/// <summary>
		/// Represents a frame definition
		/// </summary>
	    ecFrameSet = 0x40,
		/// <summary>
		/// Represents a &lt;FORM&gt; HTML tag
		/// </summary>
	    ecForm = 0x80,
		/// <summary>
		/// Represents a frame inside a frame set
		/// </summary>
	    ecFrame = 0x100,
		/// <summary>
		/// Represents an HTML image
		/// </summary>
	    ecImage = 0x200,
		/// <summary>
		/// Represents an HTML file upload control
		/// </summary>
	    ecInputFile = 0x400,
		/// <summary>
		/// Represents an HTML image control
		/// </summary>
	    ecInputImage = 0x800,
		/// <summary>
		/// Represents an HTML text control
		/// </summary>
	    ecInputText = 0x1000,
		/// <summary>
		/// Represents an HTML label
		/// </summary>
	    ecLabel = 0x2000,
		/// <summary>
		/// Represents a hyperlink
		/// </summary>
	    ecLink = 0x4000,
		/// <summary>
		/// Holds information about an image map
		/// </summary>
	    ecMap = 0x8000,
		/// <summary>
		/// Represents a marquee or scrolling text banner
		/// </summary>
	    ecMarquee = 0x10000,
		/// <summary>
		/// Represents linked ActiveX object models
		/// </summary>
	    ecObject = 0x20000,
		/// <summary>
		/// Represents a radio button control
		/// </summary>
	    ecOptionButton = 0x40000,
		/// <summary>
		/// Represents an HTML script
		/// </summary>
	    ecScript = 0x80000,
		/// <summary>
		/// Represents an HTML selection list
		/// </summary>
	    ecSelect = 0x100000,
		/// <summary>
		/// Represents a single style sheet class definition
		/// </summary>
	    ecStyle = 0x200000,
		/// <summary>
		/// Represents an HTML table
		/// </summary>
	    ecTable = 0x400000,
		/// <summary>
		/// Represents a multiline text-input control
		/// </summary>
	    ecTextArea = 0x800000,
		/// <summary>
		/// Represents an HTML button control (&lt;BUTTON&gt; and &lt;INPUT TYPE=BUTTON&gt;)
		/// </summary>
	    ecInputButton = 0x1000000,
		/// <summary>
		/// Represents an ordered (&lt;OL&gt;) or unordered (&lt;UL&gt;) list
		/// </summary>
	    ecList = 0x2000000,
		/// <summary>
		/// Represents an HTML option button
		/// </summary>
	    ecOption = 0x4000000,
		/// <summary>
		/// Represents an HTML paragraph
		/// </summary>
	    ecPara = 0x8000000,
		/// <summary>
		/// Represents an HTML param object
		/// </summary>
	    ecParam = 0x10000000,
		/// <summary>
		/// Represents an HTML phrase object
		/// </summary>
	    ecPhrase = 0x20000000,
		/// <summary>
		/// Represents the HTML TITLE element
		/// </summary>
	    ecTitle = 0x40000000,
		/// <summary>
		/// Represents an HTML table caption
		/// </summary>
	    ecTableCaption = 0x80000000,
		/// <summary>
		/// Represents an HTML table cell
		/// </summary>
	    ecTableCell = 0x100000000,
		/// <summary>
		/// Represents a column or a group of columns in a table
		/// </summary>
	    ecTableCol = 0x200000000,
		/// <summary>
		/// Represents an HTML table section
		/// </summary>
	    ecTableSection = 0x400000000,
		/// <summary>
		/// Represents an HTML BODY
		/// </summary>
	    ecBody = 0x800000000,
		/// <summary>
		/// Represents a visual grouping of variables in a form
		/// </summary>
	    ecFieldSet = 0x1000000000,
		/// <summary>
		/// Represents an HTML FONT tag
		/// </summary>
	    ecFont = 0x2000000000,
		/// <summary>
		/// Represents an embedded object control
		/// </summary>
	    ecEmbed = 0x4000000000,
		/// <summary>
		/// Represents an HTML &lt;BR&gt;
		/// </summary>
	    ecBR = 0x8000000000,
		/// <summary>
		/// Represents an HTML block element
		/// </summary>
	    ecBlock = 0x10000000000
    }

	/// <summary>
	/// Values of the ADXIENativeWindowsFilter enumeration specify a native (non-.NET) event processing filter.
	/// </summary>
    [ComVisible(false)]
    public enum ADXIENativeWindowsFilter
    {
		/// <summary>
		/// Filters all native (non-.NET) events in the IE process
		/// </summary>
        nwfAll = 0x0,
		/// <summary>
		/// Filters only native (non-.NET) events caused by this instance of ADXIEAddin
		/// </summary>
        nwfProcess = 0x1,
		/// <summary>
		/// Filters only native (non-.NET) events caused by the IE main window
		/// </summary>
        nwfMainWindow = 0x2
    }

	/// <summary>
	/// Values of the ADXIENWMF enumeration specify a native (non-.NET) windows message flag.
	/// </summary>
    [ComVisible(false)]
    [Flags]
    public enum ADXIENWMF
    {
		/// <summary>
		/// Processes the Unloading flag
		/// </summary>
		nwfUnloading = 1,
		/// <summary>
		/// Processes events after the user initialized Internet Explorer
		/// </summary>
		nwfUserInited = 2,
		/// <summary>
		/// Processes events after the first user's initialization of Internet Explorer
		/// </summary>
		nwfFirstUserInited = 4,
		/// <summary>
		/// Processes the Override Key flag
		/// </summary>
		nwfOverrideKey = 8,
		/// <summary>
		/// Processes the Show Help flag
		/// </summary>
		nwfShowHelp = 16,
		/// <summary>
		/// Processes the Html Dialog flag
		/// </summary>
		nwfHtmlDialog = 32,
		/// <summary>
		/// Processes the From Proxy flag
		/// </summary>
		nwfFromProxy = 64
    }


}
