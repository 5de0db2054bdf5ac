/*
 * Exposes the events of a connected HTML document as ordinary .NET events on a designer component.
 * A private nested subclass of ADXIEHTMLEvents acts as the sink: each of its overrides calls the
 * matching internal DoOn method, which raises the public event of the same name with this
 * component as sender whenever a handler is attached. SetModule has to run first, because it
 * stores the module and builds the sink; until then Connect, Disconnect and Dispose find no sink
 * and skip it. Connect and Disconnect hand any exception to the module's DoError instead of
 * letting it escape directly. An unload notification disconnects the sink in a finally block once
 * its handlers return or throw.
 */
using System;
using Accessibility;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Runtime.InteropServices;
using Microsoft.Win32;

#pragma warning disable 1591

namespace ObroVik.IE
{
  /// <summary>
  /// The bitmap comes from the resource named beside this type and is shown by the designer.
  /// ComVisible(false) keeps the class out of COM type export, and ToolboxItem(false) keeps it off
  /// the toolbox. DesignTimeVisible(true) still lets an instance appear in a designer's component
  /// tray.
  /// </summary>
  [ToolboxBitmap(typeof(ADXIEHTMLDocEvents), "HtmlEvents.bmp")]
  [ComVisible(false)]
  [ToolboxItem(false)]
  [DesignTimeVisible(true)]
  public sealed class ADXIEHTMLDocEvents : System.ComponentModel.Component
  {
    #region Private declarations
    /// <summary>
    /// Set on the first disposing call, so the sink is released at most once however many times
    /// Dispose runs.
    /// </summary>
    private bool disposed;
    /// <summary>
    /// Created by InitializeComponent, so both constructors leave it non-null.
    /// </summary>
    private System.ComponentModel.Container components = null;

    /// <summary>
    /// Module handed in by SetModule. It receives exceptions from Connect and Disconnect through
    /// DoError, and it is passed to the sink's base constructor.
    /// </summary>
    private ADXIEModule module;

    /// <summary>
    /// Sink that receives document notifications and forwards them to this component. It is null
    /// until SetModule runs, which is why Connect, Disconnect and Dispose each test it before use.
    /// </summary>
    private ADXIEHTMLDocEvents.IEHTMLEventsInternal events;

    /// <summary>
    /// Passed to the sink on every Connect. The value is read only when Connect runs, so changing
    /// SupportedEvents affects later connections, not one already made.
    /// </summary>
    private ADXIEHTMLSupportedEvents supportedEvents = ADXIEHTMLSupportedEvents.seDocument;
    /// <summary>
    /// Backing field for AlwaysConnected. Its initializer matches DefaultValue(true) on the
    /// property, so the designer treats an untouched component as holding the default and does not
    /// serialize the value.
    /// </summary>
    private bool alwaysConnected = true;
    #endregion

    #region Constructors and destructors
    /// <summary>
    /// Adding this to the container ties their lifetimes: disposing the container also disposes
    /// this component. A null container throws here, before InitializeComponent runs.
    /// </summary>
    public ADXIEHTMLDocEvents(System.ComponentModel.IContainer container)
    {
      ///
      /// Required for Windows.Forms Class Composition Designer support
      ///
      container.Add(this);
      InitializeComponent();
    }
    //
    public ADXIEHTMLDocEvents()
    {
      ///
      /// This call is required by the Component Designer.
      ///
      InitializeComponent();
    }
    //
    protected override void Dispose(bool disposing) 
    {
      // The disposing flag is false when the call comes from a finalizer, so the managed sink is
      // released only on an explicit Dispose. The disposed flag stops a later call from disposing
      // the sink a second time.
      if(disposing && !disposed)
      {
        // Set before the sink is disposed, so a re-entrant Dispose reached during the sink's own
        // disposal finds the work already done.
        disposed = true;
        // If SetModule never ran there is no sink, and this block only marks the component as
        // disposed.
        if (this.events != null)
          this.events.Dispose();
      };
      // Runs on every call, repeat calls included, so the base Component always gets its own
      // cleanup, such as leaving the container it was added to.
      base.Dispose(disposing);
    }
    #endregion

    #region Component Designer generated code
    /// <summary>
    /// Only creates the components container, and both constructors call it.
    /// </summary>
    private void InitializeComponent()
    {
      components = new System.ComponentModel.Container();
    }
    #endregion

    #region Event handler declarations
    /// <summary>
    /// Events typed ADXIEHTMLEventObject_EventHandler receive this component as sender and the raw
    /// event object from the sink. Each is raised through the DoOn method of the same name below,
    /// and only when a handler is attached.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnLoad;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnUnload;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnHelp;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnFocus;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnBlur;
    /// <summary>
    /// Unlike the other events, OnError carries the description, URL and line number as separate
    /// values rather than an event object, and DoOnError passes them on unchanged.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLError_EventHandler OnError;
    /// <summary>
    /// OnElementError only observes, while OnObjectError below takes cancel arguments. The sink
    /// forwards both from overrides placed near the end of the nested class.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnElementError;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnObjectError;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnResize;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnScroll;
    /// <summary>
    /// Although it comes before an unload, this event uses the observing handler type, so handlers
    /// receive no cancel arguments through it.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnBeforeUnload;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnBeforePrint;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnAfterPrint;
    /// <summary>
    /// Events typed ADXIEHTMLEventObjectEx_EventHandler take a OBDELIXCancelEventArgs that
    /// handlers can use to cancel the page action. Those typed ADXIEHTMLEventObject_EventHandler
    /// only observe.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnClick;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnDblClick;
    /// <summary>
    /// Of the three key events, only OnKeyPress takes cancel arguments. OnKeyDown and OnKeyUp only
    /// observe.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnKeyDown;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnKeyUp;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnKeyPress;
    /// <summary>
    /// Every mouse button, movement and hover event here only observes. OnMouseWheel, declared
    /// further down, is the only mouse event with cancel arguments.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnMouseDown;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnMouseMove;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnMouseUp;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnMouseOut;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnMouseOver;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnReadyStateChange;
    /// <summary>
    /// Of the update and row events, OnBeforeUpdate, OnRowExit and OnErrorUpdate take cancel
    /// arguments. The remaining row, cell and dataset events only observe.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnBeforeUpdate;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnAfterUpdate;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnRowExit;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnRowEnter;
    /// <summary>
    /// The drag events are split. OnDragStart, OnDrag, OnDragEnter, OnDragOver and OnDrop take
    /// cancel arguments, while OnDragEnd and OnDragLeave only observe.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnDragStart;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnSelectStart;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnErrorUpdate;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnContextMenu;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnStop;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnRowsDelete;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnRowsInserted;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnCellChange;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnPropertyChange;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnDatasetChanged;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnDataAvailable;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnDatasetComplete;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnBeforeEditFocus;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnSelectionChange;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnControlSelect;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnMouseWheel;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnFocusIn;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnFocusOut;
    /// <summary>
    /// OnBeforeActivate and OnBeforeDeactivate take cancel arguments. OnActivate, OnDeactivate,
    /// OnFocusIn and OnFocusOut only observe.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnActivate;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnDeactivate;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnBeforeActivate;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnBeforeDeactivate;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnFilterChange;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnLoseCapture;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnDrag;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnDragEnd;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnDragEnter;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnDragOver;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnDragLeave;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnDrop;
    /// <summary>
    /// All six clipboard events take cancel arguments: the Before forms and OnCut, OnCopy and
    /// OnPaste themselves.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnBeforeCut;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnCut;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnBeforeCopy;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnCopy;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnBeforePaste;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnPaste;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnLayoutComplete;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnPage;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnMouseEnter;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnMouseLeave;
    /// <summary>
    /// OnMoveStart and OnResizeStart take cancel arguments. OnMove, OnMoveEnd, OnResizeEnd and the
    /// earlier OnResize only observe.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnMove;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnMoveStart;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnMoveEnd;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnResizeStart;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnResizeEnd;
    /// <summary>
    /// OnSubmit, OnReset and OnChange take cancel arguments, while OnAbort, OnSelect and OnChanged
    /// only observe.
    /// </summary>
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnSubmit;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnReset;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnAbort;
    [Description("")]
    public event ADXIEHTMLEventObjectEx_EventHandler OnChange;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnSelect;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnChanged;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnBounce;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnStart;
    [Description("")]
    public event ADXIEHTMLEventObject_EventHandler OnFinish;
    #endregion

    #region Public properties
    /// <summary>
    /// The property only stores and returns the flag. Keep DefaultValue(true) in step with the
    /// field initializer, or the designer will serialize or reset the value wrongly.
    /// </summary>
    [DefaultValue(true)]
    [Browsable(true)]
    public bool AlwaysConnected
    {
      set
      {
        this.alwaysConnected = value;
      }
      get
      {
        return this.alwaysConnected;
      }
    }
    //
    [DefaultValue(ADXIEHTMLSupportedEvents.seDocument)]
    [Browsable(true)]
    [Editor(typeof(ADXIESupportedEventsEditor), typeof(System.Drawing.Design.UITypeEditor))]
    [TypeConverter(typeof(ADXIEEventsSetConvertor))]
    public ADXIEHTMLSupportedEvents SupportedEvents
    {
      // The designer edits this value through the UITypeEditor and converter named in the
      // attributes above. The getter and setter apply no checks, so any value of the enum type,
      // including one that is not a named member, is stored as given.
      get{return supportedEvents;}
      set{supportedEvents = value;}
    }
    #endregion

    #region Internal routines
    /// <summary>
    /// Binds the sink to the given document object using the current SupportedEvents. Before
    /// SetModule it does nothing at all. Any exception from ConnectTo is routed to the module's
    /// DoError instead of propagating directly to the caller.
    /// </summary>
    internal void Connect(object docObj)
    {
      if (this.events != null)
      {
        try
        {
          // docObj is passed on unchecked, so whatever ConnectTo throws for an unsuitable object
          // ends up in the catch below.
          this.events.ConnectTo(docObj, this.supportedEvents);
        }
        catch(System.Exception e)
        {
          // Passes this component as the source, together with the exception, so the module
          // receives both.
          this.module.DoError(this, e);
        }
      }
    }
    //
    internal void Disconnect()
    {
      // Like Connect, this does nothing without a sink and sends failures to DoError. The sink's
      // OnUnload override calls it after unload handlers finish.
      if (this.events != null)
      {
        try
        {
          // Any exception here is caught below, so a caller such as the unload path is not
          // interrupted by a failed disconnect.
          this.events.Disconnect();
        }
        catch(System.Exception e)
        {
          this.module.DoError(this, e);
        }
      }
    }
    //
    internal void DoOnLoad(object pEvtObj)
    {
      // Every DoOn method follows this pattern. With no handler attached the call has no effect.
      // Otherwise each attached handler runs in subscription order with this component as sender,
      // and an exception from one handler stops the rest and propagates to the caller.
      if (this.OnLoad != null)
        this.OnLoad(this, pEvtObj);
    }
    //
    internal void DoOnUnload(object pEvtObj)
    {
      if (this.OnUnload != null)
        this.OnUnload(this, pEvtObj);
    }
    //
    internal void DoOnHelp(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      // The first method with cancel arguments: e is handed to the handlers exactly as the sink
      // supplied it, with no creation, reset or inspection here.
      if (this.OnHelp != null)
        this.OnHelp(this, pEvtObj, e);
    }
    //
    internal void DoOnFocus(object pEvtObj)
    {
      if (this.OnFocus != null)
        this.OnFocus(this, pEvtObj);
    }
    //
    internal void DoOnBlur(object pEvtObj)
    {
      if (this.OnBlur != null)
        this.OnBlur(this, pEvtObj);
    }
    //
    internal void DoOnError(string description, string url, int line)
    {
      // Forwards the three values unchanged. The line number is whatever the sink supplied, with
      // no range check.
      if (this.OnError != null)
        this.OnError(this, description, url, line);
    }
    //
    internal void DoOnElementError(object pEvtObj)
    {
      if (this.OnElementError != null)
        this.OnElementError(this, pEvtObj);
    }
    //
    internal void DoOnObjectError(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnObjectError != null)
        this.OnObjectError(this, pEvtObj, e);
    }
    //
    internal void DoOnResize(object pEvtObj)
    {
      if (this.OnResize != null)
        this.OnResize(this, pEvtObj);
    }
    //
    internal void DoOnScroll(object pEvtObj)
    {
      if (this.OnScroll != null)
        this.OnScroll(this, pEvtObj);
    }
    //
    internal void DoOnBeforeUnload(object pEvtObj)
    {
      // Raising this event leaves the sink connected; only the unload path disconnects it.
      if (this.OnBeforeUnload != null)
        this.OnBeforeUnload(this, pEvtObj);
    }
    //
    internal void DoOnBeforePrint(object pEvtObj)
    {
      if (this.OnBeforePrint != null)
        this.OnBeforePrint(this, pEvtObj);
    }
    //
    internal void DoOnAfterPrint(object pEvtObj)
    {
      if (this.OnAfterPrint != null)
        this.OnAfterPrint(this, pEvtObj);
    }
    //
    internal void DoOnClick(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      // Path of a click notification: the sink's OnClick override calls this method with the event
      // object and e, and this method calls each OnClick handler with this component prepended as
      // sender.
      if (this.OnClick != null)
        this.OnClick(this, pEvtObj, e);
    }
    //
    internal void DoOnDblClick(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnDblClick != null)
        this.OnDblClick(this, pEvtObj, e);
    }
    //
    internal void DoOnKeyDown(object pEvtObj)
    {
      if (this.OnKeyDown != null)
        this.OnKeyDown(this, pEvtObj);
    }
    //
    internal void DoOnKeyUp(object pEvtObj)
    {
      if (this.OnKeyUp != null)
        this.OnKeyUp(this, pEvtObj);
    }
    //
    internal void DoOnKeyPress(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnKeyPress != null)
        this.OnKeyPress(this, pEvtObj, e);
    }
    //
    internal void DoOnMouseDown(object pEvtObj)
    {
      // pEvtObj stays typed as object throughout, so handlers must cast it themselves before
      // reading details such as mouse position.
      if (this.OnMouseDown != null)
        this.OnMouseDown(this, pEvtObj);
    }
    //
    internal void DoOnMouseMove(object pEvtObj)
    {
      if (this.OnMouseMove != null)
        this.OnMouseMove(this, pEvtObj);
    }
    //
    internal void DoOnMouseUp(object pEvtObj)
    {
      if (this.OnMouseUp != null)
        this.OnMouseUp(this, pEvtObj);
    }
    //
    internal void DoOnMouseOut(object pEvtObj)
    {
      if (this.OnMouseOut != null)
        this.OnMouseOut(this, pEvtObj);
    }
    //
    internal void DoOnMouseOver(object pEvtObj)
    {
      if (this.OnMouseOver != null)
        this.OnMouseOver(this, pEvtObj);
    }
    //
    internal void DoOnReadyStateChange(object pEvtObj)
    {
      if (this.OnReadyStateChange != null)
        this.OnReadyStateChange(this, pEvtObj);
    }
    //
    internal void DoOnBeforeUpdate(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnBeforeUpdate != null)
        this.OnBeforeUpdate(this, pEvtObj, e);
    }
    //
    internal void DoOnAfterUpdate(object pEvtObj)
    {
      if (this.OnAfterUpdate != null)
        this.OnAfterUpdate(this, pEvtObj);
    }
    //
    internal void DoOnRowExit(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnRowExit != null)
        this.OnRowExit(this, pEvtObj, e);
    }
    //
    internal void DoOnRowEnter(object pEvtObj)
    {
      if (this.OnRowEnter != null)
        this.OnRowEnter(this, pEvtObj);
    }
    //
    internal void DoOnDragStart(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnDragStart != null)
        this.OnDragStart(this, pEvtObj, e);
    }
    //
    internal void DoOnSelectStart(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnSelectStart != null)
        this.OnSelectStart(this, pEvtObj, e);
    }
    //
    internal void DoOnErrorUpdate(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnErrorUpdate != null)
        this.OnErrorUpdate(this, pEvtObj, e);
    }
    //
    internal void DoOnContextMenu(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnContextMenu != null)
        this.OnContextMenu(this, pEvtObj, e);
    }
    //
    internal void DoOnStop(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnStop != null)
        this.OnStop(this, pEvtObj, e);
    }
    //
    internal void DoOnRowsDelete(object pEvtObj)
    {
      // The observe-only DoOn methods from here through OnDatasetComplete differ only in which
      // event they raise.
      if (this.OnRowsDelete != null)
        this.OnRowsDelete(this, pEvtObj);
    }
    //
    internal void DoOnRowsInserted(object pEvtObj)
    {
      if (this.OnRowsInserted != null)
        this.OnRowsInserted(this, pEvtObj);
    }
    //
    internal void DoOnCellChange(object pEvtObj)
    {
      if (this.OnCellChange != null)
        this.OnCellChange(this, pEvtObj);
    }
    //
    internal void DoOnPropertyChange(object pEvtObj)
    {
      if (this.OnPropertyChange != null)
        this.OnPropertyChange(this, pEvtObj);
    }
    //
    internal void DoOnDatasetChanged(object pEvtObj)
    {
      if (this.OnDatasetChanged != null)
        this.OnDatasetChanged(this, pEvtObj);
    }
    //
    internal void DoOnDataAvailable(object pEvtObj)
    {
      if (this.OnDataAvailable != null)
        this.OnDataAvailable(this, pEvtObj);
    }
    //
    internal void DoOnDatasetComplete(object pEvtObj)
    {
      if (this.OnDatasetComplete != null)
        this.OnDatasetComplete(this, pEvtObj);
    }
    //
    internal void DoOnBeforeEditFocus(object pEvtObj)
    {
      if (this.OnBeforeEditFocus != null)
        this.OnBeforeEditFocus(this, pEvtObj);
    }
    //
    internal void DoOnSelectionChange(object pEvtObj)
    {
      if (this.OnSelectionChange != null)
        this.OnSelectionChange(this, pEvtObj);
    }
    //
    internal void DoOnControlSelect(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnControlSelect != null)
        this.OnControlSelect(this, pEvtObj, e);
    }
    //
    internal void DoOnMouseWheel(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      // OnMouseWheel is the only mouse event with cancel arguments, and e passes through untouched
      // here.
      if (this.OnMouseWheel != null)
        this.OnMouseWheel(this, pEvtObj, e);
    }
    //
    internal void DoOnFocusIn(object pEvtObj)
    {
      if (this.OnFocusIn != null)
        this.OnFocusIn(this, pEvtObj);
    }
    //
    internal void DoOnFocusOut(object pEvtObj)
    {
      if (this.OnFocusOut != null)
        this.OnFocusOut(this, pEvtObj);
    }
    //
    internal void DoOnActivate(object pEvtObj)
    {
      if (this.OnActivate != null)
        this.OnActivate(this, pEvtObj);
    }
    //
    internal void DoOnDeactivate(object pEvtObj)
    {
      if (this.OnDeactivate != null)
        this.OnDeactivate(this, pEvtObj);
    }
    //
    internal void DoOnBeforeActivate(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnBeforeActivate != null)
        this.OnBeforeActivate(this, pEvtObj, e);
    }
    //
    internal void DoOnBeforeDeactivate(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnBeforeDeactivate != null)
        this.OnBeforeDeactivate(this, pEvtObj, e);
    }
    //
    internal void DoOnFilterChange(object pEvtObj)
    {
      if (this.OnFilterChange != null)
        this.OnFilterChange(this, pEvtObj);
    }
    //
    internal void DoOnLoseCapture(object pEvtObj)
    {
      if (this.OnLoseCapture != null)
        this.OnLoseCapture(this, pEvtObj);
    }
    //
    internal void DoOnDrag(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnDrag != null)
        this.OnDrag(this, pEvtObj, e);
    }
    //
    internal void DoOnDragEnd(object pEvtObj)
    {
      if (this.OnDragEnd != null)
        this.OnDragEnd(this, pEvtObj);
    }
    //
    internal void DoOnDragEnter(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnDragEnter != null)
        this.OnDragEnter(this, pEvtObj, e);
    }
    //
    internal void DoOnDragOver(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnDragOver != null)
        this.OnDragOver(this, pEvtObj, e);
    }
    //
    internal void DoOnDragLeave(object pEvtObj)
    {
      if (this.OnDragLeave != null)
        this.OnDragLeave(this, pEvtObj);
    }
    //
    internal void DoOnDrop(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      // OnDrop receives e like the earlier drag events that take cancel arguments. OnDragLeave,
      // just above, does not.
      if (this.OnDrop != null)
        this.OnDrop(this, pEvtObj, e);
    }
    //
    internal void DoOnBeforeCut(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnBeforeCut != null)
        this.OnBeforeCut(this, pEvtObj, e);
    }
    //
    internal void DoOnCut(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnCut != null)
        this.OnCut(this, pEvtObj, e);
    }
    //
    internal void DoOnBeforeCopy(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnBeforeCopy != null)
        this.OnBeforeCopy(this, pEvtObj, e);
    }
    //
    internal void DoOnCopy(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnCopy != null)
        this.OnCopy(this, pEvtObj, e);
    }
    //
    internal void DoOnBeforePaste(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnBeforePaste != null)
        this.OnBeforePaste(this, pEvtObj, e);
    }
    //
    internal void DoOnPaste(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnPaste != null)
        this.OnPaste(this, pEvtObj, e);
    }
    //
    internal void DoOnLayoutComplete(object pEvtObj)
    {
      if (this.OnLayoutComplete != null)
        this.OnLayoutComplete(this, pEvtObj);
    }
    //
    internal void DoOnPage(object pEvtObj)
    {
      if (this.OnPage != null)
        this.OnPage(this, pEvtObj);
    }
    //
    internal void DoOnMouseEnter(object pEvtObj)
    {
      if (this.OnMouseEnter != null)
        this.OnMouseEnter(this, pEvtObj);
    }
    //
    internal void DoOnMouseLeave(object pEvtObj)
    {
      if (this.OnMouseLeave != null)
        this.OnMouseLeave(this, pEvtObj);
    }
    //
    internal void DoOnMove(object pEvtObj)
    {
      if (this.OnMove != null)
        this.OnMove(this, pEvtObj);
    }
    //
    internal void DoOnMoveStart(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnMoveStart != null)
        this.OnMoveStart(this, pEvtObj, e);
    }
    //
    internal void DoOnMoveEnd(object pEvtObj)
    {
      if (this.OnMoveEnd != null)
        this.OnMoveEnd(this, pEvtObj);
    }
    //
    internal void DoOnResizeStart(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnResizeStart != null)
        this.OnResizeStart(this, pEvtObj, e);
    }
    //
    internal void DoOnResizeEnd(object pEvtObj)
    {
      if (this.OnResizeEnd != null)
        this.OnResizeEnd(this, pEvtObj);
    }
    //
    internal void DoOnSubmit(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      // OnSubmit and OnReset below both pass e straight to their handlers.
      if (this.OnSubmit != null)
        this.OnSubmit(this, pEvtObj, e);
    }
    //
    internal void DoOnReset(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnReset != null)
        this.OnReset(this, pEvtObj, e);
    }
    //
    internal void DoOnAbort(object pEvtObj)
    {
      if (this.OnAbort != null)
        this.OnAbort(this, pEvtObj);
    }
    //
    internal void DoOnChange(object pEvtObj, OBDELIXCancelEventArgs e)
    {
      if (this.OnChange != null)
        this.OnChange(this, pEvtObj, e);
    }
    //
    internal void DoOnSelect(object pEvtObj)
    {
      if (this.OnSelect != null)
        this.OnSelect(this, pEvtObj);
    }
    //
    internal void DoOnChanged(object pEvtObj)
    {
      if (this.OnChanged != null)
        this.OnChanged(this, pEvtObj);
    }
    //
    internal void DoOnBounce(object pEvtObj)
    {
      if (this.OnBounce != null)
        this.OnBounce(this, pEvtObj);
    }
    //
    internal void DoOnStart(object pEvtObj)
    {
      if (this.OnStart != null)
        this.OnStart(this, pEvtObj);
    }
    //
    internal void DoOnFinish(object pEvtObj)
    {
      // The last of the DoOn methods. Adding an event means adding a public event, a DoOn method
      // here and a forwarding override in the nested class, keeping all three in step.
      if (this.OnFinish != null)
        this.OnFinish(this, pEvtObj);
    }
    //
    internal void SetModule(ADXIEModule module)
    {
      // Stores the module used for DoError and for the sink's base constructor. This must run
      // before Connect, which otherwise finds no sink and does nothing.
      this.module = module;
      // Each call builds a fresh sink bound to the module and to this component, replacing the
      // reference, so the next Connect uses the newest sink.
      events = new IEHTMLEventsInternal(this.module, this);
    }
    #endregion

    /// <summary>
    /// Sink subclass that turns each base-class override into a call on the owning component. Apart
    /// from the owner it keeps no state of its own, so all decisions about raising events rest with
    /// the owner's DoOn methods and its attached handlers.
    /// </summary>
    private class IEHTMLEventsInternal : ADXIEHTMLEvents
    {
      /// <summary>
      /// Set once in the constructor. Every override dereferences it without a null check, so it
      /// must point to a live component.
      /// </summary>
      private ADXIEHTMLDocEvents owner;

      /// <summary>
      /// module goes to the base constructor, and owner is the component that created this sink in
      /// SetModule.
      /// </summary>
      public IEHTMLEventsInternal(ADXIEModule module, ADXIEHTMLDocEvents owner) : base(module)
      {
        this.owner = owner;
      }

      /// <summary>
      /// Forwards straight to the owner and, unlike OnUnload, does nothing to the connection.
      /// </summary>
      public override void OnLoad(object pEvtObj)
      {
        this.owner.DoOnLoad(pEvtObj);
      }

      /// <summary>
      /// The finally block disconnects the sink even if an unload handler throws. A handler's
      /// exception still propagates after Disconnect, while an exception from Disconnect itself
      /// goes to the module's DoError.
      /// </summary>
      public override void OnUnload(object pEvtObj)
      {
        try
        {
          this.owner.DoOnUnload(pEvtObj);
        }
        finally
        {
          // Runs only after every unload handler has finished, so handlers still see a connected
          // sink while they run.
          this.owner.Disconnect();
        }
      }

      /// <summary>
      /// e is forwarded exactly as received, so the owner's handlers act on what the caller of this
      /// override passed in.
      /// </summary>
      public override void OnHelp(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnHelp(pEvtObj, e);
      }

      public override void OnFocus(object pEvtObj)
      {
        this.owner.DoOnFocus(pEvtObj);
      }

      public override void OnBlur(object pEvtObj)
      {
        this.owner.DoOnBlur(pEvtObj);
      }

      /// <summary>
      /// The only override whose parameters are plain values rather than an event object, and they
      /// pass through untouched.
      /// </summary>
      public override void OnError(string description, string url, int line)
      {
        this.owner.DoOnError(description, url, line);
      }

      public override void OnResize(object pEvtObj)
      {
        this.owner.DoOnResize(pEvtObj);
      }

      public override void OnScroll(object pEvtObj)
      {
        this.owner.DoOnScroll(pEvtObj);
      }

      /// <summary>
      /// Forwards without cancel arguments, so the owner's handlers cannot cancel this notification
      /// through this path.
      /// </summary>
      public override void OnBeforeUnload(object pEvtObj)
      {
        this.owner.DoOnBeforeUnload(pEvtObj);
      }

      public override void OnBeforePrint(object pEvtObj)
      {
        this.owner.DoOnBeforePrint(pEvtObj);
      }

      public override void OnAfterPrint(object pEvtObj)
      {
        this.owner.DoOnAfterPrint(pEvtObj);
      }

      /// <summary>
      /// No filtering happens here. Whether this override is reached at all depends on what the
      /// base class connected for the SupportedEvents given to ConnectTo.
      /// </summary>
      public override void OnClick(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnClick(pEvtObj, e);
      }

      public override void OnDblClick(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnDblClick(pEvtObj, e);
      }

      public override void OnKeyDown(object pEvtObj)
      {
        this.owner.DoOnKeyDown(pEvtObj);
      }

      public override void OnKeyUp(object pEvtObj)
      {
        this.owner.DoOnKeyUp(pEvtObj);
      }

      public override void OnKeyPress(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnKeyPress(pEvtObj, e);
      }

      public override void OnMouseDown(object pEvtObj)
      {
        this.owner.DoOnMouseDown(pEvtObj);
      }

      public override void OnMouseMove(object pEvtObj)
      {
        this.owner.DoOnMouseMove(pEvtObj);
      }

      public override void OnMouseUp(object pEvtObj)
      {
        this.owner.DoOnMouseUp(pEvtObj);
      }

      public override void OnMouseOut(object pEvtObj)
      {
        this.owner.DoOnMouseOut(pEvtObj);
      }

      public override void OnMouseOver(object pEvtObj)
      {
        this.owner.DoOnMouseOver(pEvtObj);
      }

      public override void OnReadyStateChange(object pEvtObj)
      {
        this.owner.DoOnReadyStateChange(pEvtObj);
      }

      public override void OnBeforeUpdate(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnBeforeUpdate(pEvtObj, e);
      }

      public override void OnAfterUpdate(object pEvtObj)
      {
        this.owner.DoOnAfterUpdate(pEvtObj);
      }

      public override void OnRowExit(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnRowExit(pEvtObj, e);
      }

      public override void OnRowEnter(object pEvtObj)
      {
        this.owner.DoOnRowEnter(pEvtObj);
      }

      /// <summary>
      /// The drag overrides pass e on where the base signature supplies one and omit it where it
      /// does not, matching the owner's event types.
      /// </summary>
      public override void OnDragStart(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnDragStart(pEvtObj, e);
      }

      public override void OnSelectStart(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnSelectStart(pEvtObj, e);
      }

      public override void OnErrorUpdate(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnErrorUpdate(pEvtObj, e);
      }

      public override void OnContextMenu(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnContextMenu(pEvtObj, e);
      }

      public override void OnStop(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnStop(pEvtObj, e);
      }

      public override void OnRowsDelete(object pEvtObj)
      {
        this.owner.DoOnRowsDelete(pEvtObj);
      }

      public override void OnRowsInserted(object pEvtObj)
      {
        this.owner.DoOnRowsInserted(pEvtObj);
      }

      public override void OnCellChange(object pEvtObj)
      {
        this.owner.DoOnCellChange(pEvtObj);
      }

      public override void OnPropertyChange(object pEvtObj)
      {
        this.owner.DoOnPropertyChange(pEvtObj);
      }

      public override void OnDatasetChanged(object pEvtObj)
      {
        this.owner.DoOnDatasetChanged(pEvtObj);
      }

      public override void OnDataAvailable(object pEvtObj)
      {
        this.owner.DoOnDataAvailable(pEvtObj);
      }

      public override void OnDatasetComplete(object pEvtObj)
      {
        this.owner.DoOnDatasetComplete(pEvtObj);
      }

      public override void OnBeforeEditFocus(object pEvtObj)
      {
        this.owner.DoOnBeforeEditFocus(pEvtObj);
      }

      public override void OnSelectionChange(object pEvtObj)
      {
        this.owner.DoOnSelectionChange(pEvtObj);
      }

      /// <summary>
      /// OnControlSelect forwards its cancel arguments like the other overrides that take e.
      /// </summary>
      public override void OnControlSelect(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnControlSelect(pEvtObj, e);
      }

      public override void OnMouseWheel(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnMouseWheel(pEvtObj, e);
      }

      /// <summary>
      /// OnFocusIn and OnFocusOut forward only the event object, matching their observe-only events
      /// on the owner.
      /// </summary>
      public override void OnFocusIn(object pEvtObj)
      {
        this.owner.DoOnFocusIn(pEvtObj);
      }

      public override void OnFocusOut(object pEvtObj)
      {
        this.owner.DoOnFocusOut(pEvtObj);
      }

      public override void OnActivate(object pEvtObj)
      {
        this.owner.DoOnActivate(pEvtObj);
      }

      public override void OnDeactivate(object pEvtObj)
      {
        this.owner.DoOnDeactivate(pEvtObj);
      }

      public override void OnBeforeActivate(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnBeforeActivate(pEvtObj, e);
      }

      public override void OnBeforeDeactivate(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnBeforeDeactivate(pEvtObj, e);
      }

      public override void OnFilterChange(object pEvtObj)
      {
        this.owner.DoOnFilterChange(pEvtObj);
      }

      public override void OnLoseCapture(object pEvtObj)
      {
        this.owner.DoOnLoseCapture(pEvtObj);
      }

      public override void OnDrag(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnDrag(pEvtObj, e);
      }

      public override void OnDragEnd(object pEvtObj)
      {
        this.owner.DoOnDragEnd(pEvtObj);
      }

      public override void OnDragEnter(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnDragEnter(pEvtObj, e);
      }

      public override void OnDragOver(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnDragOver(pEvtObj, e);
      }

      public override void OnDragLeave(object pEvtObj)
      {
        this.owner.DoOnDragLeave(pEvtObj);
      }

      public override void OnDrop(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnDrop(pEvtObj, e);
      }

      public override void OnBeforeCut(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnBeforeCut(pEvtObj, e);
      }

      public override void OnCut(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnCut(pEvtObj, e);
      }

      public override void OnBeforeCopy(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnBeforeCopy(pEvtObj, e);
      }

      public override void OnCopy(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnCopy(pEvtObj, e);
      }

      public override void OnBeforePaste(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnBeforePaste(pEvtObj, e);
      }

      public override void OnPaste(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnPaste(pEvtObj, e);
      }

      public override void OnLayoutComplete(object pEvtObj)
      {
        this.owner.DoOnLayoutComplete(pEvtObj);
      }

      public override void OnPage(object pEvtObj)
      {
        this.owner.DoOnPage(pEvtObj);
      }

      public override void OnMouseEnter(object pEvtObj)
      {
        this.owner.DoOnMouseEnter(pEvtObj);
      }

      public override void OnMouseLeave(object pEvtObj)
      {
        this.owner.DoOnMouseLeave(pEvtObj);
      }

      public override void OnMove(object pEvtObj)
      {
        this.owner.DoOnMove(pEvtObj);
      }

      public override void OnMoveStart(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnMoveStart(pEvtObj, e);
      }

      public override void OnMoveEnd(object pEvtObj)
      {
        this.owner.DoOnMoveEnd(pEvtObj);
      }

      public override void OnResizeStart(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnResizeStart(pEvtObj, e);
      }

      public override void OnResizeEnd(object pEvtObj)
      {
        this.owner.DoOnResizeEnd(pEvtObj);
      }

      /// <summary>
      /// OnElementError and OnObjectError sit here rather than beside OnError. Their position among
      /// the overrides has no effect on dispatch.
      /// </summary>
      public override void OnElementError(object pEvtObj)
      {
        this.owner.DoOnElementError(pEvtObj);
      }

      /// <summary>
      /// Only the object error carries cancel arguments; the element error above forwards the event
      /// object alone.
      /// </summary>
      public override void OnObjectError(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnObjectError(pEvtObj, e);
      }

      /// <summary>
      /// OnSubmit and OnReset pass e to the owner unchanged, like every other override that takes
      /// one.
      /// </summary>
      public override void OnSubmit(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnSubmit(pEvtObj, e);
      }

      public override void OnReset(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnReset(pEvtObj, e);
      }

      public override void OnAbort(object pEvtObj)
      {
        this.owner.DoOnAbort(pEvtObj);
      }

      public override void OnChange(object pEvtObj, OBDELIXCancelEventArgs e)
      {
        this.owner.DoOnChange(pEvtObj, e);
      }

      public override void OnSelect(object pEvtObj)
      {
        this.owner.DoOnSelect(pEvtObj);
      }

      public override void OnChanged(object pEvtObj)
      {
        this.owner.DoOnChanged(pEvtObj);
      }

      public override void OnBounce(object pEvtObj)
      {
        this.owner.DoOnBounce(pEvtObj);
      }

      public override void OnStart(object pEvtObj)
      {
        this.owner.DoOnStart(pEvtObj);
      }

      /// <summary>
      /// The last forwarder. Every override in this class is a single owner call, except OnUnload,
      /// which also disconnects.
      /// </summary>
      public override void OnFinish(object pEvtObj)
      {
        this.owner.DoOnFinish(pEvtObj);
      }
    }
  }
}
