namespace ObroVik.IE {
#region using

using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Drawing;
using System.Design;
using System.Reflection;

#endregion

  /// <summary>
  /// Base class for an add-in's page event handler. It attaches sink helpers to one document, its
  /// window and its elements, and routes their events to the On... methods that a subclass
  /// overrides. Most handlers are abstract; the element-only ones and OnElementError and
  /// OnObjectError are virtual no-ops, so a subclass overrides them only when it needs them.
  /// </summary>
  [ComVisible(false)]
  public abstract class ADXIEHTMLEvents : System.IDisposable {
      /// <summary>
      /// Set on the first call to Free, so that Dispose, the finalizer, or both can run and the
      /// teardown still happens only once.
      /// </summary>
      private bool disposed = false;
      private ADXIEModule module = null;

      // SinkHelpers
      private HTMLWindowEvents_SinkHelper window = null;
      private HTMLDocumentEvents_SinkHelper document = null;
      /// <summary>
      /// These GCHandles pin the window and document sink helpers for this object's lifetime. Free
      /// releases them before it disposes the helpers.
      /// </summary>
      private GCHandle windowHandle;
      private GCHandle documentHandle;

      /// <summary>
      /// Holds one sink helper per element kind, keyed by the names used in ConnectTo, such as
      /// "Anchor" or "Form". Every element of that kind on the page shares the same helper.
      /// </summary>
      private SortedList<string, ADXIEHTMLEvents_BaseLogic> helpers = null;
      /// <summary>
      /// Uses exactly the same keys as helpers, and every Add to one list is paired with an Add to
      /// the other. Because both lists are sorted by key, the same index names the same kind in
      /// both, and Free depends on that pairing.
      /// </summary>
      private SortedList<string, GCHandle> handles = null;

      // IHTMLWindow & IHTMLDocument
      private object htmlDocument = null;
      /// <summary>
      /// Records whether the document sink accepted htmlDocument. Disconnect releases htmlDocument
      /// itself only when this is false.
      /// </summary>
      private bool isDocConnected = false;

      /// <summary>
      /// Throws if module is null. The window and document helpers are created and pinned here, up
      /// front; element helpers are created lazily in ConnectTo, on the first matching element.
      /// </summary>
      public ADXIEHTMLEvents(ADXIEModule module) {
        if (module == null)
          throw new ApplicationException("The reference is not set to an instance of the ADXIEModule class.");
        this.module = module;
        this.window = new HTMLWindowEvents_SinkHelper(this.module, this);
        this.windowHandle = GCHandle.Alloc(this.window);
        this.document = new HTMLDocumentEvents_SinkHelper(this.module, this);
        this.documentHandle = GCHandle.Alloc(this.document);
        this.helpers = new SortedList<string, ADXIEHTMLEvents_BaseLogic>();
        this.handles = new SortedList<string, GCHandle>();
      }
      /// <summary>
      /// Runs only if Dispose was never called, since Dispose suppresses finalization. The disposed
      /// flag stops a second teardown.
      /// </summary>
      ~ADXIEHTMLEvents() {
        this.Dispose();
      }
      public void Dispose() {
        this.Free();
        System.GC.SuppressFinalize(this);
      }
      /// <summary>
      /// The order matters. Sinks are disconnected first so that no event reaches a helper after
      /// its handle is freed and it is disposed. Then the window and document helpers are freed,
      /// and then the element helpers.
      /// </summary>
      private void Free() {
        if (!this.disposed) {
          this.disposed = true;
          this.Disconnect();
          if (this.window != null) {
            if (this.windowHandle.IsAllocated)
              this.windowHandle.Free();
            this.window.Dispose();
          }
          if (this.document != null) {
            if (this.documentHandle.IsAllocated)
              this.documentHandle.Free();
            this.document.Dispose();
          }
          if ((helpers != null) && (handles != null)) {
            // Walks both lists by the same index. This is correct only while helpers and handles
            // hold the same keys, as the paired Adds in ConnectTo keep them.
            for (int i = 0; i < this.helpers.Count; i++) {
              this.handles.Values[i].Free();
              this.helpers.Values[i].Dispose();
            }
            // Both lists are emptied so that a later pass over them finds no freed handles or
            // disposed helpers.
            this.helpers.Clear();
            this.handles.Clear();
          }
        }
      }
        
      // read-only properties
      public ADXIEModule Module {
        get { return this.module; }
      }

      /// <summary>
      /// Attaches to pDisp, which must implement IHTMLDocument2; any other object throws. targets
      /// selects which sinks are attached: document, window, and each element kind. Any earlier
      /// connection is dropped first, so calling this again moves the object to the new page.
      /// </summary>
      public void ConnectTo(object pDisp, ADXIEHTMLSupportedEvents targets) {
        // Drops every sink from a previous page before htmlDocument is replaced. Without this, old
        // connections would stay live and the old document might not be released.
        this.Disconnect();

        #region htmlDocument assigning ...
        if (pDisp is IHTMLDocument2)
        {
          IntPtr pDispUnknown = IntPtr.Zero;
          try
          {
            // GetIUnknownForObject adds a reference to the pointer, and the finally block balances
            // it with Release, even if the next call throws.
            pDispUnknown = Marshal.GetIUnknownForObject(pDisp);
            // GetUniqueObjectForIUnknown yields a new runtime wrapper that the caller of pDisp
            // does not share. So when Disconnect calls ReleaseComObject on htmlDocument, it
            // releases only this object's wrapper and leaves the caller's own wrapper intact.
            htmlDocument = Marshal.GetUniqueObjectForIUnknown(pDispUnknown);
          }
          finally
          {
            if (pDispUnknown != IntPtr.Zero)
              Marshal.Release(pDispUnknown);
          }
        }
        else
          throw new System.ApplicationException("No such interface supported.");
        #endregion

        if (htmlDocument != null)
        {
          #region Document events
          // The result is kept so that Disconnect knows whether the document sink or this class is
          // responsible for htmlDocument.
          if ((targets & ADXIEHTMLSupportedEvents.seDocument) == ADXIEHTMLSupportedEvents.seDocument)
            this.isDocConnected = this.document.ConnectTo(htmlDocument);
          #endregion

          #region Window events
          if ((targets & ADXIEHTMLSupportedEvents.seWindow) == ADXIEHTMLSupportedEvents.seWindow)
          {
            object pTmp = null;
            try
            {
              // parentWindow is read late-bound. Any failure is swallowed and leaves pTmp null, so
              // window events are then skipped silently instead of failing the whole connect.
              pTmp = htmlDocument.GetType().InvokeMember("parentWindow", BindingFlags.GetProperty, null, htmlDocument, new Object[] {});
            }
            catch
            {}
            if (pTmp != null)
              window.ConnectTo(pTmp);
          }
          #endregion

          #region Element events

          #region Getting all elements
          // Shifting right by two drops the two lowest flag bits. If any higher bit is set, at
          // least one element kind was requested and the document's "all" collection is walked;
          // otherwise the walk is skipped entirely.
          if (((long)targets >> 2) != 0)
          {

            IEnumerator pEnumerator = null;
            object pTmpAll = null;
            try
            {
              // "all" is read late-bound and enumerated through its GetEnumerator member. If the
              // result is not an IEnumerator, no element is connected, but the collection is still
              // released in the finally block.
              pTmpAll = htmlDocument.GetType().InvokeMember("all", BindingFlags.GetProperty, null, htmlDocument, new Object[] {});
              pEnumerator = pTmpAll.GetType().InvokeMember("GetEnumerator", BindingFlags.InvokeMethod, null, pTmpAll, new Object[] { }) as IEnumerator;
              if (pEnumerator != null)
              {
                bool bConnected;
                object pTmpItem = null;

                // Visits every element of the page once. Elements added to the page after this
                // pass are not connected.
                while (pEnumerator.MoveNext())
                {
                  // Reset for each element, so the finally block below releases every element that
                  // no helper took, including kinds whose flag is not in targets and kinds not
                  // listed here.
                  bConnected = false;
                  pTmpItem = pEnumerator.Current;
                  try
                  {
                    // The chain of interface tests runs in a fixed order, and the first match
                    // wins. An element that implements several of these interfaces is handled only
                    // under the earliest one, so reordering the branches changes which sink it
                    // gets.
                    if (pTmpItem != null)
                    {
                      if (pTmpItem is IHTMLAnchorElement)
                      {
                        if ((targets & ADXIEHTMLSupportedEvents.seAnchors) == ADXIEHTMLSupportedEvents.seAnchors)
                        {
                          // This pattern repeats for every element kind. The helper for the key is
                          // reused if it exists; otherwise it is created, stored, and pinned with
                          // a GCHandle under the same key in both lists. ConnectTo then adds this
                          // element to that helper, and its result decides whether the element
                          // wrapper is kept or released.
                          ADXIEHTMLEvents_BaseLogic connectForm = null;
                          if (helpers.ContainsKey("Anchor"))
                              connectForm = helpers["Anchor"];
                            else
                            {
                              connectForm = new HTMLAnchorEvents_SinkHelper(this.module, this);
                              helpers.Add("Anchor", connectForm);
                              handles.Add("Anchor", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLAreaElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seArea) == ADXIEHTMLSupportedEvents.seArea)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Area"))
                              connectForm = helpers["Area"];
                            else
                            {
                              connectForm = new HTMLAreaElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Area", connectForm);
                              handles.Add("Area", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLButtonElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seButton) == ADXIEHTMLSupportedEvents.seButton)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Button"))
                              connectForm = helpers["Button"];
                            else
                            {
                              connectForm = new HTMLButtonEvents_SinkHelper(this.module, this);
                              helpers.Add("Button", connectForm);
                              handles.Add("Button", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLFrameElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seFrame) == ADXIEHTMLSupportedEvents.seFrame)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Frame"))
                              connectForm = helpers["Frame"];
                            else
                            {
                              // Frame, FrameSet, TableRow and Embed use the same helper type but
                              // separate keys, so each of them gets its own helper instance.
                              connectForm = new HTMLControlElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Frame", connectForm);
                              handles.Add("Frame", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLFrameSetElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seFrameSet) == ADXIEHTMLSupportedEvents.seFrameSet)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("FrameSet"))
                              connectForm = helpers["FrameSet"];
                            else
                            {
                              connectForm = new HTMLControlElementEvents_SinkHelper(this.module, this);
                              helpers.Add("FrameSet", connectForm);
                              handles.Add("FrameSet", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLFormElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seForm) == ADXIEHTMLSupportedEvents.seForm)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Form"))
                              connectForm = helpers["Form"];
                            else
                            {
                              connectForm = new HTMLFormElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Form", connectForm);
                              handles.Add("Form", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLImgElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seImage) == ADXIEHTMLSupportedEvents.seImage)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Img"))
                              connectForm = helpers["Img"];
                            else
                            {
                              connectForm = new HTMLImgElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Img", connectForm);
                              handles.Add("Img", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLInputButtonElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seInputButton) == ADXIEHTMLSupportedEvents.seInputButton)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("InputButton"))
                              connectForm = helpers["InputButton"];
                            else
                            {
                              // Input buttons share the helper type used for Button elements, but
                              // not the instance, because the key is different.
                              connectForm = new HTMLButtonEvents_SinkHelper(this.module, this);
                              helpers.Add("InputButton", connectForm);
                              handles.Add("InputButton", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLInputFileElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seInputFile) == ADXIEHTMLSupportedEvents.seInputFile)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("InputFile"))
                              connectForm = helpers["InputFile"];
                            else
                            {
                              connectForm = new HTMLInputFileElementEvents_SinkHelper(this.module, this);
                              helpers.Add("InputFile", connectForm);
                              handles.Add("InputFile", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLInputImage) {
                          if ((targets & ADXIEHTMLSupportedEvents.seInputImage) == ADXIEHTMLSupportedEvents.seInputImage)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("InputImage"))
                              connectForm = helpers["InputImage"];
                            else
                            {
                              connectForm = new HTMLInputImageEvents_SinkHelper(this.module, this);
                              helpers.Add("InputImage", connectForm);
                              handles.Add("InputImage", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLInputTextElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seInputText) == ADXIEHTMLSupportedEvents.seInputText)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("InputText"))
                              connectForm = helpers["InputText"];
                            else
                            {
                              connectForm = new HTMLInputTextElementEvents_SinkHelper(this.module, this);
                              helpers.Add("InputText", connectForm);
                              handles.Add("InputText", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLLabelElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seLabel) == ADXIEHTMLSupportedEvents.seLabel)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Label"))
                              connectForm = helpers["Label"];
                            else
                            {
                              connectForm = new HTMLLabelEvents_SinkHelper(this.module, this);
                              helpers.Add("Label", connectForm);
                              handles.Add("Label", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLLinkElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seLink) == ADXIEHTMLSupportedEvents.seLink)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Link"))
                              connectForm = helpers["Link"];
                            else
                            {
                              connectForm = new HTMLLinkElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Link", connectForm);
                              handles.Add("Link", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLListElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seList) == ADXIEHTMLSupportedEvents.seList)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("List"))
                              connectForm = helpers["List"];
                            else
                            {
                              // Several kinds with no dedicated helper fall back to the generic
                              // element helper, each under its own key. These are List, Option,
                              // Para, Param, Phrase, TableCol, Title, TableSection, Font, Block
                              // and BR.
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("List", connectForm);
                              handles.Add("List", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLMapElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seMap) == ADXIEHTMLSupportedEvents.seMap)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Map"))
                              connectForm = helpers["Map"];
                            else
                            {
                              connectForm = new HTMLMapElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Map", connectForm);
                              handles.Add("Map", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLMarqueeElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seMarquee) == ADXIEHTMLSupportedEvents.seMarquee)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Marquee"))
                              connectForm = helpers["Marquee"];
                            else
                            {
                              connectForm = new HTMLMarqueeElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Marquee", connectForm);
                              handles.Add("Marquee", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLObjectElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seObject) == ADXIEHTMLSupportedEvents.seObject)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Object"))
                              connectForm = helpers["Object"];
                            else
                            {
                              connectForm = new HTMLObjectElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Object", connectForm);
                              handles.Add("Object", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLOptionButtonElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seOptionButton) == ADXIEHTMLSupportedEvents.seOptionButton)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("OptionButton"))
                              connectForm = helpers["OptionButton"];
                            else
                            {
                              connectForm = new HTMLOptionButtonElementEvents_SinkHelper(this.module, this);
                              helpers.Add("OptionButton", connectForm);
                              handles.Add("OptionButton", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLOptionElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seOption) == ADXIEHTMLSupportedEvents.seOption)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Option"))
                              connectForm = helpers["Option"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Option", connectForm);
                              handles.Add("Option", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLParaElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.sePara) == ADXIEHTMLSupportedEvents.sePara)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Para"))
                              connectForm = helpers["Para"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Para", connectForm);
                              handles.Add("Para", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLParamElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seParam) == ADXIEHTMLSupportedEvents.seParam)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Param"))
                              connectForm = helpers["Param"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Param", connectForm);
                              handles.Add("Param", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLPhraseElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.sePhrase) == ADXIEHTMLSupportedEvents.sePhrase)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Phrase"))
                              connectForm = helpers["Phrase"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Phrase", connectForm);
                              handles.Add("Phrase", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLScriptElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seScript) == ADXIEHTMLSupportedEvents.seScript)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Script"))
                              connectForm = helpers["Script"];
                            else
                            {
                              connectForm = new HTMLScriptElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Script", connectForm);
                              handles.Add("Script", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLSelectElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seSelect) == ADXIEHTMLSupportedEvents.seSelect)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Select"))
                              connectForm = helpers["Select"];
                            else
                            {
                              connectForm = new HTMLSelectElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Select", connectForm);
                              handles.Add("Select", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLStyleElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seStyle) == ADXIEHTMLSupportedEvents.seStyle)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Style"))
                              connectForm = helpers["Style"];
                            else
                            {
                              connectForm = new HTMLStyleElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Style", connectForm);
                              handles.Add("Style", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLTable) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTable) == ADXIEHTMLSupportedEvents.seTable)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Table"))
                              connectForm = helpers["Table"];
                            else
                            {
                              connectForm = new HTMLTableEvents_SinkHelper(this.module, this);
                              helpers.Add("Table", connectForm);
                              handles.Add("Table", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLTableCaption) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableCaption) == ADXIEHTMLSupportedEvents.seTableCaption)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("TableCaption"))
                              connectForm = helpers["TableCaption"];
                            else
                            {
                              // TableCaption, TableCell, Body and FieldSet use the text-container
                              // helper type, each under its own key.
                              connectForm = new HTMLTextContainerEvents_SinkHelper(this.module, this);
                              helpers.Add("TableCaption", connectForm);
                              handles.Add("TableCaption", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLTableCell) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableCell) == ADXIEHTMLSupportedEvents.seTableCell)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("TableCell"))
                              connectForm = helpers["TableCell"];
                            else
                            {
                              connectForm = new HTMLTextContainerEvents_SinkHelper(this.module, this);
                              helpers.Add("TableCell", connectForm);
                              handles.Add("TableCell", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLTableCol) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableCol) == ADXIEHTMLSupportedEvents.seTableCol)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("TableCol"))
                              connectForm = helpers["TableCol"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("TableCol", connectForm);
                              handles.Add("TableCol", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLTextAreaElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTextArea) == ADXIEHTMLSupportedEvents.seTextArea)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("TextArea"))
                              connectForm = helpers["TextArea"];
                            else
                            {
                              // TextArea uses the same helper type as input text, so the two raise
                              // the same set of events.
                              connectForm = new HTMLInputTextElementEvents_SinkHelper(this.module, this);
                              helpers.Add("TextArea", connectForm);
                              handles.Add("TextArea", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLTitleElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTitle) == ADXIEHTMLSupportedEvents.seTitle)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Title"))
                              connectForm = helpers["Title"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Title", connectForm);
                              handles.Add("Title", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLTableRow) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableRow) == ADXIEHTMLSupportedEvents.seTableRow)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("TableRow"))
                              connectForm = helpers["TableRow"];
                            else
                            {
                              connectForm = new HTMLControlElementEvents_SinkHelper(this.module, this);
                              helpers.Add("TableRow", connectForm);
                              handles.Add("TableRow", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLTableSection) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableSection) == ADXIEHTMLSupportedEvents.seTableSection)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("TableSection"))
                              connectForm = helpers["TableSection"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("TableSection", connectForm);
                              handles.Add("TableSection", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLBodyElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seBody) == ADXIEHTMLSupportedEvents.seBody)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Body"))
                              connectForm = helpers["Body"];
                            else
                            {
                              connectForm = new HTMLTextContainerEvents_SinkHelper(this.module, this);
                              helpers.Add("Body", connectForm);
                              handles.Add("Body", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLFieldSetElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seFieldSet) == ADXIEHTMLSupportedEvents.seFieldSet)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("FieldSet"))
                              connectForm = helpers["FieldSet"];
                            else
                            {
                              connectForm = new HTMLTextContainerEvents_SinkHelper(this.module, this);
                              helpers.Add("FieldSet", connectForm);
                              handles.Add("FieldSet", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLFontElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seFont) == ADXIEHTMLSupportedEvents.seFont)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Font"))
                              connectForm = helpers["Font"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Font", connectForm);
                              handles.Add("Font", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLEmbedElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seEmbed) == ADXIEHTMLSupportedEvents.seEmbed)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Embed"))
                              connectForm = helpers["Embed"];
                            else
                            {
                              connectForm = new HTMLControlElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Embed", connectForm);
                              handles.Add("Embed", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLBlockElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seBlock) == ADXIEHTMLSupportedEvents.seBlock)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("Block"))
                              connectForm = helpers["Block"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Block", connectForm);
                              handles.Add("Block", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        } else if (pTmpItem is IHTMLBRElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seBR) == ADXIEHTMLSupportedEvents.seBR)
                          {
                            ADXIEHTMLEvents_BaseLogic connectForm = null;
                            if (helpers.ContainsKey("BR"))
                              connectForm = helpers["BR"];
                            else
                            {
                              connectForm = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("BR", connectForm);
                              handles.Add("BR", GCHandle.Alloc(connectForm));
                            }
                            bConnected = connectForm.ConnectTo(pTmpItem);
                          }
                        }
                      }
                    }
                    finally {
                      // An element that a helper accepted stays referenced by that helper. Every
                      // other element is released right away, so no wrapper is left open for
                      // elements that were skipped or whose connect failed.
                      if ((pTmpItem != null) && (!bConnected))
                        Marshal.ReleaseComObject(pTmpItem);
                    }
                  }
                }
              }
              finally {
                // The enumerator's underlying COM enumeration object is read by reflection from a
                // non-public field. If that field is not present, this step is skipped; if reading
                // or releasing the value fails, the error is swallowed.
                if (pEnumerator != null) {
                  Type enumType = pEnumerator.GetType();
                  FieldInfo pEnumVariantObj = enumType.GetField("m_pEnumVariantObj", BindingFlags.Instance | BindingFlags.NonPublic);
                  if (pEnumVariantObj != null) {
                    try {
                      object pEnumVariantObjValue = pEnumVariantObj.GetValue(pEnumerator);
                      Marshal.ReleaseComObject(pEnumVariantObjValue);
                    }
                    catch {}
                  }
                }
                // Released only after the walk has finished, because the enumerator reads from
                // this collection.
                if (pTmpAll != null)
                  Marshal.ReleaseComObject(pTmpAll);
              }
            }
          #endregion

          #endregion
        }
      }
      /// <summary>
      /// Detaches the window, document and element sinks, but keeps the helper objects and their
      /// handles so a later ConnectTo can reuse them. This is safe to call when nothing is
      /// connected.
      /// </summary>
      public void Disconnect() {
        if (window != null)
          window.RemoveConnection();
        if (document != null)
          document.RemoveConnection();
        for (int i = 0; i < this.helpers.Count; i++)
          this.helpers.Values[i].RemoveConnection();
        // htmlDocument is released here only when the document sink did not accept it. After it is
        // released, the field is set to null so a second call does nothing.
        if (!this.isDocConnected)
        {
          if (htmlDocument != null)
          {
            Marshal.ReleaseComObject(htmlDocument);
            htmlDocument = null;
          }
        }
      }

      #region Methods ...
      // HTMLWindowEvents
      public abstract void OnLoad(object pEvtObj);
      public abstract void OnUnload(object pEvtObj);
      /// <summary>
      /// Handlers that take OBDELIXCancelEventArgs are given the chance to cancel the page's
      /// default action for that event.
      /// </summary>
      public abstract void OnHelp(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnFocus(object pEvtObj);
      public abstract void OnBlur(object pEvtObj);
      /// <summary>
      /// Receives the script error details (description, URL and line number) in place of an event
      /// object.
      /// </summary>
      public abstract void OnError(string description, string url, int line);
      public abstract void OnResize(object pEvtObj);
      public abstract void OnScroll(object pEvtObj);
      public abstract void OnBeforeUnload(object pEvtObj);
      public abstract void OnBeforePrint(object pEvtObj);
      public abstract void OnAfterPrint(object pEvtObj);

      // HTMLDocumentEvents
      public abstract void OnClick(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnDblClick(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnKeyDown(object pEvtObj);
      public abstract void OnKeyUp(object pEvtObj);
      public abstract void OnKeyPress(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnMouseDown(object pEvtObj);
      public abstract void OnMouseMove(object pEvtObj);
      public abstract void OnMouseUp(object pEvtObj);
      public abstract void OnMouseOut(object pEvtObj);
      public abstract void OnMouseOver(object pEvtObj);
      public abstract void OnReadyStateChange(object pEvtObj);
      public abstract void OnBeforeUpdate(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnAfterUpdate(object pEvtObj);
      public abstract void OnRowExit(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnRowEnter(object pEvtObj);
      public abstract void OnDragStart(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnSelectStart(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnErrorUpdate(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnContextMenu(object pEvtObj, OBDELIXCancelEventArgs e);
      /// <summary>
      /// Has an empty default, so a subclass needs to override this only when it wants element or
      /// object error events.
      /// </summary>
      public virtual void OnElementError(object pEvtObj) {}
      public virtual void OnObjectError(object pEvtObj, OBDELIXCancelEventArgs e) {}
      public abstract void OnStop(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnRowsDelete(object pEvtObj);
      public abstract void OnRowsInserted(object pEvtObj);
      public abstract void OnCellChange(object pEvtObj);
      public abstract void OnPropertyChange(object pEvtObj);
      public abstract void OnDatasetChanged(object pEvtObj);
      public abstract void OnDataAvailable(object pEvtObj);
      public abstract void OnDatasetComplete(object pEvtObj);
      public abstract void OnBeforeEditFocus(object pEvtObj); 
      public abstract void OnSelectionChange(object pEvtObj);
      public abstract void OnControlSelect(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnMouseWheel(object pEvtObj, OBDELIXCancelEventArgs e);     
      public abstract void OnFocusIn(object pEvtObj);      
      public abstract void OnFocusOut(object pEvtObj);
      public abstract void OnActivate(object pEvtObj);
      public abstract void OnDeactivate(object pEvtObj); 
      public abstract void OnBeforeActivate(object pEvtObj, OBDELIXCancelEventArgs e); 
      public abstract void OnBeforeDeactivate(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnFilterChange(object pEvtObj);  
      public abstract void OnLoseCapture(object pEvtObj);
      public abstract void OnDrag(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnDragEnd(object pEvtObj);
      public abstract void OnDragEnter(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnDragOver(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnDragLeave(object pEvtObj);
      public abstract void OnDrop(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnBeforeCut(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnCut(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnBeforeCopy(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnCopy(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnBeforePaste(object pEvtObj, OBDELIXCancelEventArgs e); 
      public abstract void OnPaste(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnLayoutComplete(object pEvtObj);
      public abstract void OnPage(object pEvtObj);
      public abstract void OnMouseEnter(object pEvtObj);
      public abstract void OnMouseLeave(object pEvtObj);    
      public abstract void OnMove(object pEvtObj);
      public abstract void OnMoveStart(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnMoveEnd(object pEvtObj);
      public abstract void OnResizeStart(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnResizeEnd(object pEvtObj);

      // HTMLElementEvents
      public virtual void OnSubmit(object pEvtObj, OBDELIXCancelEventArgs e) {}
      public virtual void OnReset(object pEvtObj, OBDELIXCancelEventArgs e) {}
      public virtual void OnAbort(object pEvtObj) {}
      public virtual void OnChange(object pEvtObj, OBDELIXCancelEventArgs e) {}
      public virtual void OnSelect(object pEvtObj) {}
      public virtual void OnChanged(object pEvtObj) {}
      public virtual void OnBounce(object pEvtObj) {}
      public virtual void OnStart(object pEvtObj) {}
      public virtual void OnFinish(object pEvtObj) {}
      #endregion
  }
}
