/*
 * Connects managed handlers to the events of a COM HTML document, its parent window and its
 * individual elements, and routes those events to the abstract and virtual handler methods a
 * subclass provides. The constructor creates one window sink and one document sink and pins each
 * with a GCHandle. ConnectTo always disconnects first, builds a private wrapper for the document,
 * and then connects whichever sinks the targets flags ask for. Element sinks are created lazily,
 * one per element category, and kept in two sorted lists under the same key. Disconnect drops
 * every connection but keeps the sinks for reuse; Dispose or the finalizer frees and disposes them
 * once.
 */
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
  /// ComVisible(false) keeps this type out of COM type export. Concrete subclasses implement the
  /// handlers declared below, and the sink helpers call those handlers through the reference they
  /// receive in the constructor.
  /// </summary>
  [ComVisible(false)]
  public abstract class ADXIEHTMLEvents : System.IDisposable {
      /// <summary>
      /// Set at the very start of Free and never cleared, so the cleanup body runs at most once,
      /// however many times Dispose is called.
      /// </summary>
      private bool disposed = false;
      /// <summary>
      /// Handed to every sink helper this class creates. The constructor rejects null and nothing
      /// reassigns the field, so it stays non-null for the object's lifetime.
      /// </summary>
      private ADXIEModule module = null;

      // SinkHelpers
      private HTMLWindowEvents_SinkHelper window = null;
      /// <summary>
      /// The window and document sinks are created once in the constructor and live until Free
      /// disposes them. Each ConnectTo call reconnects these same instances instead of making new
      /// ones.
      /// </summary>
      private HTMLDocumentEvents_SinkHelper document = null;
      /// <summary>
      /// Normal GCHandles that root the two fixed sinks. They are freed in Free just before their
      /// sinks are disposed.
      /// </summary>
      private GCHandle windowHandle;
      private GCHandle documentHandle;

      /// <summary>
      /// Element-category sinks keyed by names such as "Anchor" or "Form". Only categories actually
      /// met during a ConnectTo walk get an entry, and entries survive Disconnect so later walks
      /// reuse them.
      /// </summary>
      private SortedList<string, ADXIEHTMLEvents_BaseLogic> helpers = null;
      /// <summary>
      /// Holds one GCHandle per helper, always added together with it under the identical key.
      /// Because both lists sort by the same keys, index i in one matches index i in the other, and
      /// Free relies on that.
      /// </summary>
      private SortedList<string, GCHandle> handles = null;

      // IHTMLWindow & IHTMLDocument
      private object htmlDocument = null;
      /// <summary>
      /// Holds the result of the document sink's ConnectTo. Disconnect releases htmlDocument only
      /// while this is false, so a connected document sink keeps the wrapper it was handed.
      /// </summary>
      private bool isDocConnected = false;

      /// <summary>
      /// Builds every fixed part of the object: the two sinks, their pinning handles and the empty
      /// element lists. No connection is made here; ConnectTo must be called for any events to
      /// arrive.
      /// </summary>
      public ADXIEHTMLEvents(ADXIEModule module) {
        // A null module fails fast, before any sink or GCHandle is allocated, so no cleanup is
        // needed on this path.
        if (module == null)
          throw new ApplicationException("The reference is not set to an instance of the ADXIEModule class.");
        this.module = module;
        // Each sink gets both the module and this object, so events it receives can be forwarded
        // to the handler methods declared below.
        this.window = new HTMLWindowEvents_SinkHelper(this.module, this);
        this.windowHandle = GCHandle.Alloc(this.window);
        this.document = new HTMLDocumentEvents_SinkHelper(this.module, this);
        this.documentHandle = GCHandle.Alloc(this.document);
        // The element lists start empty and fill only inside ConnectTo, so Free's loop and
        // Disconnect's loop run zero times until the first element sink is created.
        this.helpers = new SortedList<string, ADXIEHTMLEvents_BaseLogic>();
        this.handles = new SortedList<string, GCHandle>();
      }
      /// <summary>
      /// Runs the same cleanup as Dispose when the owner never called it. After an explicit
      /// Dispose, SuppressFinalize keeps this from running.
      /// </summary>
      ~ADXIEHTMLEvents() {
        this.Dispose();
      }
      /// <summary>
      /// Cleans up first and only then suppresses finalization. A second call does nothing, because
      /// Free checks the disposed flag.
      /// </summary>
      public void Dispose() {
        this.Free();
        System.GC.SuppressFinalize(this);
      }
      /// <summary>
      /// Tears down in a fixed order. It sets the flag, removes every connection, then frees each
      /// pinning handle before disposing the sink it pins, for the two fixed sinks and then for
      /// every element sink.
      /// </summary>
      private void Free() {
        if (!this.disposed) {
          // Setting the flag before any teardown means a reentrant or repeated call skips the
          // whole body even if a later step throws.
          this.disposed = true;
          // Disconnect runs before any handle is freed, so every sink has its connection removed
          // while it is still rooted and not yet disposed.
          this.Disconnect();
          if (this.window != null) {
            // IsAllocated guards against freeing a handle twice, because GCHandle.Free on an
            // unallocated handle throws InvalidOperationException.
            if (this.windowHandle.IsAllocated)
              this.windowHandle.Free();
            this.window.Dispose();
          }
          if (this.document != null) {
            if (this.documentHandle.IsAllocated)
              this.documentHandle.Free();
            this.document.Dispose();
          }
          // Walks both lists by the same index. For example, with keys "Anchor" and "Form", index
          // 0 is the Anchor sink and its handle, and index 1 is the Form pair. After the walk both
          // lists are cleared.
          if ((helpers != null) && (handles != null)) {
            for (int i = 0; i < this.helpers.Count; i++) {
              this.handles.Values[i].Free();
              this.helpers.Values[i].Dispose();
            }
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
      /// Attaches sinks to one HTML document. pDisp must implement IHTMLDocument2, and targets is a
      /// flag set that picks document events, window events and which element categories to hook.
      /// Any earlier connection is dropped first, so calling it again for a new page replaces the
      /// old hookup.
      /// </summary>
      public void ConnectTo(object pDisp, ADXIEHTMLSupportedEvents targets) {
        // Disconnecting first removes all connections made by the previous call. It also releases
        // the previous document wrapper when the document sink did not keep it.
        this.Disconnect();

        #region htmlDocument assigning ...
        // The interface check happens after Disconnect, so an unsupported argument still leaves
        // this object fully disconnected when the exception is thrown.
        if (pDisp is IHTMLDocument2)
        {
          // Starting at IntPtr.Zero lets the finally block tell whether a reference was actually
          // obtained before releasing it.
          IntPtr pDispUnknown = IntPtr.Zero;
          try
          {
            // GetIUnknownForObject returns an IUnknown pointer with its reference count raised.
            // The Release in the finally block balances that, whether or not the next line throws.
            pDispUnknown = Marshal.GetIUnknownForObject(pDisp);
            // GetUniqueObjectForIUnknown creates a new runtime callable wrapper, separate from the
            // caller's pDisp. That lets this class later call ReleaseComObject on htmlDocument
            // without invalidating the caller's own wrapper.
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

        // Every step below works on the private wrapper. If it came back null, nothing is
        // connected and the method simply returns.
        if (htmlDocument != null)
        {
          #region Document events
          // The bitwise test is true only when the seDocument bit is set in targets. Any other
          // combination of flags leaves document events unconnected and isDocConnected unchanged.
          if ((targets & ADXIEHTMLSupportedEvents.seDocument) == ADXIEHTMLSupportedEvents.seDocument)
            this.isDocConnected = this.document.ConnectTo(htmlDocument);
          #endregion

          #region Window events
          if ((targets & ADXIEHTMLSupportedEvents.seWindow) == ADXIEHTMLSupportedEvents.seWindow)
          {
            // Declared outside the try so that a failed late-bound read leaves it null.
            object parentWindow = null;
            try
            {
              // parentWindow is read late-bound. Any failure is swallowed and leaves it null, so
              // window events are then skipped silently instead of failing the whole connect.
              parentWindow = htmlDocument.GetType().InvokeMember("parentWindow", BindingFlags.GetProperty, null, htmlDocument, new Object[] {});
            }
            catch
            {}
            // When parentWindow could not be read, window events are skipped and the connect
            // continues with element events.
            if (parentWindow != null)
              window.ConnectTo(parentWindow);
          }
          #endregion

          #region Element events

          #region Getting all elements
          // Shifting right by two drops the two lowest flag bits, so element enumeration runs only
          // when some higher bit is set. For example, targets of 3 gives 0 and the walk is
          // skipped, while targets of 4 gives 1 and it runs.
          if (((long)targets >> 2) != 0)
          {

            // Both are declared before the try so the finally block can release whatever was
            // obtained, even if a later step throws.
            IEnumerator pEnumerator = null;
            object allElements = null;
            try
            {
              // The element collection is read late-bound. There is no catch here, so a failure
              // propagates out of ConnectTo after the finally block, while the document and window
              // connections made above stay in place.
              allElements = htmlDocument.GetType().InvokeMember("all", BindingFlags.GetProperty, null, htmlDocument, new Object[] {});
              // GetEnumerator is also invoked late-bound. If the result is not an IEnumerator, the
              // as cast yields null, the loop is skipped, and the finally block still releases
              // allElements.
              pEnumerator = allElements.GetType().InvokeMember("GetEnumerator", BindingFlags.InvokeMethod, null, allElements, new Object[] { }) as IEnumerator;
              if (pEnumerator != null)
              {
                // bConnected records whether a sink took ownership of the current element. The
                // finally block decides from it whether to release the element's wrapper.
                bool bConnected;
                object element = null;

                while (pEnumerator.MoveNext())
                {
                  // Reset for every element, so a value left over from the previous iteration can
                  // never stop this element's wrapper from being released.
                  bConnected = false;
                  element = pEnumerator.Current;
                  try
                  {
                    // Null entries from the enumerator are skipped, and the finally block also
                    // ignores them.
                    if (element != null)
                    {
                      // The interface checks form one else-if chain, so only the first interface
                      // an element implements is tested. If that category's flag is off, no later
                      // branch is tried and the element is released unhooked.
                      if (element is IHTMLAnchorElement)
                      {
                        // Each branch also requires its own flag. An element of an unrequested
                        // category falls through with bConnected false and is released in the
                        // finally block.
                        if ((targets & ADXIEHTMLSupportedEvents.seAnchors) == ADXIEHTMLSupportedEvents.seAnchors)
                        {
                          ADXIEHTMLEvents_BaseLogic elementSink = null;
                          // The first element of a category creates its sink. Every later element
                          // of the same category in this or a later ConnectTo call is handed to
                          // that same instance.
                          if (helpers.ContainsKey("Anchor"))
                              elementSink = helpers["Anchor"];
                            else
                            {
                              // A new sink is pinned with a GCHandle and stored under the same key
                              // in both lists, which keeps the index pairing that Free depends on.
                              elementSink = new HTMLAnchorEvents_SinkHelper(this.module, this);
                              helpers.Add("Anchor", elementSink);
                              handles.Add("Anchor", GCHandle.Alloc(elementSink));
                            }
                            // A true result means the sink keeps the element's wrapper, so the
                            // finally block must not release it. A false result lets the finally
                            // block release it.
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLAreaElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seArea) == ADXIEHTMLSupportedEvents.seArea)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Area"))
                              elementSink = helpers["Area"];
                            else
                            {
                              // Area elements get their own sink type under the "Area" key. The
                              // lazy create-or-reuse steps match the anchor branch.
                              elementSink = new HTMLAreaElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Area", elementSink);
                              handles.Add("Area", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLButtonElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seButton) == ADXIEHTMLSupportedEvents.seButton)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Button"))
                              elementSink = helpers["Button"];
                            else
                            {
                              // Button elements use the button sink type. Input buttons further
                              // down use the same type but under their own key, so the two
                              // categories never share an instance.
                              elementSink = new HTMLButtonEvents_SinkHelper(this.module, this);
                              helpers.Add("Button", elementSink);
                              handles.Add("Button", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLFrameElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seFrame) == ADXIEHTMLSupportedEvents.seFrame)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Frame"))
                              elementSink = helpers["Frame"];
                            else
                            {
                              // Frame, FrameSet, TableRow and Embed all use the control-element
                              // sink type, but each key creates its own instance. Connections for
                              // one category therefore stay separate from the others.
                              elementSink = new HTMLControlElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Frame", elementSink);
                              handles.Add("Frame", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLFrameSetElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seFrameSet) == ADXIEHTMLSupportedEvents.seFrameSet)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("FrameSet"))
                              elementSink = helpers["FrameSet"];
                            else
                            {
                              // FrameSet reuses the control-element sink type from the Frame
                              // branch, but the "FrameSet" key gets a separate instance.
                              elementSink = new HTMLControlElementEvents_SinkHelper(this.module, this);
                              helpers.Add("FrameSet", elementSink);
                              handles.Add("FrameSet", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLFormElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seForm) == ADXIEHTMLSupportedEvents.seForm)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Form"))
                              elementSink = helpers["Form"];
                            else
                            {
                              // Forms have a dedicated sink type under the "Form" key.
                              elementSink = new HTMLFormElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Form", elementSink);
                              handles.Add("Form", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLImgElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seImage) == ADXIEHTMLSupportedEvents.seImage)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Img"))
                              elementSink = helpers["Img"];
                            else
                            {
                              elementSink = new HTMLImgElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Img", elementSink);
                              handles.Add("Img", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLInputButtonElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seInputButton) == ADXIEHTMLSupportedEvents.seInputButton)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("InputButton"))
                              elementSink = helpers["InputButton"];
                            else
                            {
                              // Input buttons are handled by the same sink type as Button
                              // elements, but under the "InputButton" key with a separate
                              // instance.
                              elementSink = new HTMLButtonEvents_SinkHelper(this.module, this);
                              helpers.Add("InputButton", elementSink);
                              handles.Add("InputButton", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLInputFileElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seInputFile) == ADXIEHTMLSupportedEvents.seInputFile)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("InputFile"))
                              elementSink = helpers["InputFile"];
                            else
                            {
                              elementSink = new HTMLInputFileElementEvents_SinkHelper(this.module, this);
                              helpers.Add("InputFile", elementSink);
                              handles.Add("InputFile", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLInputImage) {
                          if ((targets & ADXIEHTMLSupportedEvents.seInputImage) == ADXIEHTMLSupportedEvents.seInputImage)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("InputImage"))
                              elementSink = helpers["InputImage"];
                            else
                            {
                              elementSink = new HTMLInputImageEvents_SinkHelper(this.module, this);
                              helpers.Add("InputImage", elementSink);
                              handles.Add("InputImage", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLInputTextElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seInputText) == ADXIEHTMLSupportedEvents.seInputText)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("InputText"))
                              elementSink = helpers["InputText"];
                            else
                            {
                              // Text inputs use the input-text sink type. TextArea elements
                              // further down share that type under their own key.
                              elementSink = new HTMLInputTextElementEvents_SinkHelper(this.module, this);
                              helpers.Add("InputText", elementSink);
                              handles.Add("InputText", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLLabelElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seLabel) == ADXIEHTMLSupportedEvents.seLabel)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Label"))
                              elementSink = helpers["Label"];
                            else
                            {
                              elementSink = new HTMLLabelEvents_SinkHelper(this.module, this);
                              helpers.Add("Label", elementSink);
                              handles.Add("Label", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLLinkElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seLink) == ADXIEHTMLSupportedEvents.seLink)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Link"))
                              elementSink = helpers["Link"];
                            else
                            {
                              elementSink = new HTMLLinkElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Link", elementSink);
                              handles.Add("Link", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLListElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seList) == ADXIEHTMLSupportedEvents.seList)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("List"))
                              elementSink = helpers["List"];
                            else
                            {
                              // List, Option, Para, Param, Phrase, TableCol, Title, TableSection,
                              // Font, Block and BR all use the general element sink type, each
                              // under its own key and instance.
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("List", elementSink);
                              handles.Add("List", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLMapElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seMap) == ADXIEHTMLSupportedEvents.seMap)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Map"))
                              elementSink = helpers["Map"];
                            else
                            {
                              elementSink = new HTMLMapElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Map", elementSink);
                              handles.Add("Map", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLMarqueeElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seMarquee) == ADXIEHTMLSupportedEvents.seMarquee)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Marquee"))
                              elementSink = helpers["Marquee"];
                            else
                            {
                              elementSink = new HTMLMarqueeElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Marquee", elementSink);
                              handles.Add("Marquee", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLObjectElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seObject) == ADXIEHTMLSupportedEvents.seObject)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Object"))
                              elementSink = helpers["Object"];
                            else
                            {
                              elementSink = new HTMLObjectElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Object", elementSink);
                              handles.Add("Object", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLOptionButtonElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seOptionButton) == ADXIEHTMLSupportedEvents.seOptionButton)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("OptionButton"))
                              elementSink = helpers["OptionButton"];
                            else
                            {
                              elementSink = new HTMLOptionButtonElementEvents_SinkHelper(this.module, this);
                              helpers.Add("OptionButton", elementSink);
                              handles.Add("OptionButton", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLOptionElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seOption) == ADXIEHTMLSupportedEvents.seOption)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Option"))
                              elementSink = helpers["Option"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Option", elementSink);
                              handles.Add("Option", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLParaElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.sePara) == ADXIEHTMLSupportedEvents.sePara)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Para"))
                              elementSink = helpers["Para"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Para", elementSink);
                              handles.Add("Para", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLParamElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seParam) == ADXIEHTMLSupportedEvents.seParam)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Param"))
                              elementSink = helpers["Param"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Param", elementSink);
                              handles.Add("Param", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLPhraseElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.sePhrase) == ADXIEHTMLSupportedEvents.sePhrase)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Phrase"))
                              elementSink = helpers["Phrase"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Phrase", elementSink);
                              handles.Add("Phrase", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLScriptElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seScript) == ADXIEHTMLSupportedEvents.seScript)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Script"))
                              elementSink = helpers["Script"];
                            else
                            {
                              elementSink = new HTMLScriptElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Script", elementSink);
                              handles.Add("Script", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLSelectElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seSelect) == ADXIEHTMLSupportedEvents.seSelect)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Select"))
                              elementSink = helpers["Select"];
                            else
                            {
                              elementSink = new HTMLSelectElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Select", elementSink);
                              handles.Add("Select", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLStyleElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seStyle) == ADXIEHTMLSupportedEvents.seStyle)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Style"))
                              elementSink = helpers["Style"];
                            else
                            {
                              elementSink = new HTMLStyleElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Style", elementSink);
                              handles.Add("Style", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLTable) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTable) == ADXIEHTMLSupportedEvents.seTable)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Table"))
                              elementSink = helpers["Table"];
                            else
                            {
                              elementSink = new HTMLTableEvents_SinkHelper(this.module, this);
                              helpers.Add("Table", elementSink);
                              handles.Add("Table", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLTableCaption) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableCaption) == ADXIEHTMLSupportedEvents.seTableCaption)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("TableCaption"))
                              elementSink = helpers["TableCaption"];
                            else
                            {
                              // TableCaption, TableCell, Body and FieldSet use the text-container
                              // sink type, each keyed separately.
                              elementSink = new HTMLTextContainerEvents_SinkHelper(this.module, this);
                              helpers.Add("TableCaption", elementSink);
                              handles.Add("TableCaption", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLTableCell) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableCell) == ADXIEHTMLSupportedEvents.seTableCell)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("TableCell"))
                              elementSink = helpers["TableCell"];
                            else
                            {
                              elementSink = new HTMLTextContainerEvents_SinkHelper(this.module, this);
                              helpers.Add("TableCell", elementSink);
                              handles.Add("TableCell", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLTableCol) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableCol) == ADXIEHTMLSupportedEvents.seTableCol)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("TableCol"))
                              elementSink = helpers["TableCol"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("TableCol", elementSink);
                              handles.Add("TableCol", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLTextAreaElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTextArea) == ADXIEHTMLSupportedEvents.seTextArea)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("TextArea"))
                              elementSink = helpers["TextArea"];
                            else
                            {
                              // TextArea elements use the input-text sink type under the
                              // "TextArea" key, separate from the instance used for text inputs.
                              elementSink = new HTMLInputTextElementEvents_SinkHelper(this.module, this);
                              helpers.Add("TextArea", elementSink);
                              handles.Add("TextArea", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLTitleElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTitle) == ADXIEHTMLSupportedEvents.seTitle)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Title"))
                              elementSink = helpers["Title"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Title", elementSink);
                              handles.Add("Title", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLTableRow) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableRow) == ADXIEHTMLSupportedEvents.seTableRow)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("TableRow"))
                              elementSink = helpers["TableRow"];
                            else
                            {
                              // Table rows use the control-element sink type, which differs from
                              // the general element sink used for table sections and columns.
                              elementSink = new HTMLControlElementEvents_SinkHelper(this.module, this);
                              helpers.Add("TableRow", elementSink);
                              handles.Add("TableRow", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLTableSection) {
                          if ((targets & ADXIEHTMLSupportedEvents.seTableSection) == ADXIEHTMLSupportedEvents.seTableSection)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("TableSection"))
                              elementSink = helpers["TableSection"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("TableSection", elementSink);
                              handles.Add("TableSection", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLBodyElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seBody) == ADXIEHTMLSupportedEvents.seBody)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Body"))
                              elementSink = helpers["Body"];
                            else
                            {
                              elementSink = new HTMLTextContainerEvents_SinkHelper(this.module, this);
                              helpers.Add("Body", elementSink);
                              handles.Add("Body", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLFieldSetElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seFieldSet) == ADXIEHTMLSupportedEvents.seFieldSet)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("FieldSet"))
                              elementSink = helpers["FieldSet"];
                            else
                            {
                              elementSink = new HTMLTextContainerEvents_SinkHelper(this.module, this);
                              helpers.Add("FieldSet", elementSink);
                              handles.Add("FieldSet", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLFontElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seFont) == ADXIEHTMLSupportedEvents.seFont)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Font"))
                              elementSink = helpers["Font"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Font", elementSink);
                              handles.Add("Font", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLEmbedElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seEmbed) == ADXIEHTMLSupportedEvents.seEmbed)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Embed"))
                              elementSink = helpers["Embed"];
                            else
                            {
                              elementSink = new HTMLControlElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Embed", elementSink);
                              handles.Add("Embed", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLBlockElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seBlock) == ADXIEHTMLSupportedEvents.seBlock)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("Block"))
                              elementSink = helpers["Block"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("Block", elementSink);
                              handles.Add("Block", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        } else if (element is IHTMLBRElement) {
                          if ((targets & ADXIEHTMLSupportedEvents.seBR) == ADXIEHTMLSupportedEvents.seBR)
                          {
                            ADXIEHTMLEvents_BaseLogic elementSink = null;
                            if (helpers.ContainsKey("BR"))
                              elementSink = helpers["BR"];
                            else
                            {
                              elementSink = new HTMLElementEvents_SinkHelper(this.module, this);
                              helpers.Add("BR", elementSink);
                              handles.Add("BR", GCHandle.Alloc(elementSink));
                            }
                            bConnected = elementSink.ConnectTo(element);
                          }
                        }
                      }
                    }
                    finally {
                      // Releases the wrapper of every element that no sink kept. That covers
                      // elements of unhandled interfaces, unrequested categories and failed
                      // connects, and it runs even if a branch throws.
                      if ((element != null) && (!bConnected))
                        Marshal.ReleaseComObject(element);
                    }
                  }
                }
              }
              finally {
                // The enumerator returned for the collection holds a COM enumerator in a
                // non-public instance field, read here by name through reflection. If the runtime
                // type has no such field, GetField returns null and nothing is released.
                if (pEnumerator != null) {
                  FieldInfo enumVariantField = pEnumerator.GetType().GetField("m_pEnumVariantObj", BindingFlags.Instance | BindingFlags.NonPublic);
                  if (enumVariantField != null) {
                    try {
                      // A failed release is swallowed, so trouble freeing the enumerator never
                      // hides an exception from the loop or stops allElements from being released.
                      Marshal.ReleaseComObject(enumVariantField.GetValue(pEnumerator));
                    }
                    catch {}
                  }
                }
                // The collection wrapper is released last, after the enumerator built from it.
                if (allElements != null)
                  Marshal.ReleaseComObject(allElements);
              }
            }
          #endregion

          #endregion
        }
      }
      /// <summary>
      /// Removes the connections of both fixed sinks and of every element sink, but keeps all sink
      /// objects and their handles so the next ConnectTo can reuse them. Only Free empties the
      /// lists. It is safe to call before any ConnectTo, because the lists start empty.
      /// </summary>
      public void Disconnect() {
        if (window != null)
          window.RemoveConnection();
        if (document != null)
          document.RemoveConnection();
        // The helpers list is created in the constructor and never set to null, so it needs no
        // null check here.
        for (int i = 0; i < this.helpers.Count; i++)
          this.helpers.Values[i].RemoveConnection();
        // The document wrapper is released only when the document sink did not report a
        // connection. Otherwise the reference stays in htmlDocument.
        if (!this.isDocConnected)
        {
          if (htmlDocument != null)
          {
            Marshal.ReleaseComObject(htmlDocument);
            // Clearing the field after release stops a later Disconnect from releasing the same
            // wrapper twice.
            htmlDocument = null;
          }
        }
      }

      #region Methods ...
      // HTMLWindowEvents
      public abstract void OnLoad(object pEvtObj);
      /// <summary>
      /// The window-level handlers are abstract, so every concrete subclass must implement each
      /// one. They are invoked through the window sink once ConnectTo has connected it.
      /// </summary>
      public abstract void OnUnload(object pEvtObj);
      /// <summary>
      /// Handlers that take OBDELIXCancelEventArgs are given the chance to cancel the page's
      /// default action for that event.
      /// </summary>
      public abstract void OnHelp(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnFocus(object pEvtObj);
      public abstract void OnBlur(object pEvtObj);
      /// <summary>
      /// The error handler gets the description, url and line as separate arguments rather than an
      /// event object.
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
      /// <summary>
      /// Like OnKeyDown, OnKeyUp and the mouse movement handlers take no cancel argument. A
      /// subclass can observe these events but cannot cancel them through this signature.
      /// </summary>
      public abstract void OnKeyDown(object pEvtObj);
      public abstract void OnKeyUp(object pEvtObj);
      public abstract void OnKeyPress(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnMouseDown(object pEvtObj);
      public abstract void OnMouseMove(object pEvtObj);
      public abstract void OnMouseUp(object pEvtObj);
      public abstract void OnMouseOut(object pEvtObj);
      public abstract void OnMouseOver(object pEvtObj);
      /// <summary>
      /// The document handlers below that take a cancel argument are the ones a subclass can use to
      /// suppress the page's default action.
      /// </summary>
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
      /// OnElementError and OnObjectError have empty virtual bodies, so unlike the surrounding
      /// abstract handlers a subclass need not override them.
      /// </summary>
      public virtual void OnElementError(object pEvtObj) {}
      public virtual void OnObjectError(object pEvtObj, OBDELIXCancelEventArgs e) {}
      /// <summary>
      /// OnStop carries a cancel argument, while the row and data handlers that follow receive only
      /// the event object.
      /// </summary>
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
      /// <summary>
      /// Mouse-wheel handling takes a cancel argument, while focus-in and focus-out only notify.
      /// </summary>
      public abstract void OnMouseWheel(object pEvtObj, OBDELIXCancelEventArgs e);     
      public abstract void OnFocusIn(object pEvtObj);      
      public abstract void OnFocusOut(object pEvtObj);
      public abstract void OnActivate(object pEvtObj);
      public abstract void OnDeactivate(object pEvtObj); 
      public abstract void OnBeforeActivate(object pEvtObj, OBDELIXCancelEventArgs e); 
      public abstract void OnBeforeDeactivate(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnFilterChange(object pEvtObj);  
      public abstract void OnLoseCapture(object pEvtObj);
      /// <summary>
      /// In the drag family, OnDrag, OnDragEnter, OnDragOver and OnDrop can be cancelled; OnDragEnd
      /// and OnDragLeave only notify.
      /// </summary>
      public abstract void OnDrag(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnDragEnd(object pEvtObj);
      public abstract void OnDragEnter(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnDragOver(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnDragLeave(object pEvtObj);
      public abstract void OnDrop(object pEvtObj, OBDELIXCancelEventArgs e);
      /// <summary>
      /// Each clipboard operation has a before-handler and a main handler, and both take a cancel
      /// argument.
      /// </summary>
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
      /// <summary>
      /// Move and resize each have a cancellable start handler and notify-only progress and end
      /// handlers.
      /// </summary>
      public abstract void OnMoveStart(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnMoveEnd(object pEvtObj);
      public abstract void OnResizeStart(object pEvtObj, OBDELIXCancelEventArgs e);
      public abstract void OnResizeEnd(object pEvtObj);

      // HTMLElementEvents
      public virtual void OnSubmit(object pEvtObj, OBDELIXCancelEventArgs e) {}
      /// <summary>
      /// The element-specific handlers all have empty virtual bodies. A subclass overrides only
      /// those it needs, and an event with no override is handled as a no-op.
      /// </summary>
      public virtual void OnReset(object pEvtObj, OBDELIXCancelEventArgs e) {}
      public virtual void OnAbort(object pEvtObj) {}
      /// <summary>
      /// OnChange takes a cancel argument, while OnSelect, OnChanged and the handlers after it
      /// receive only the event object.
      /// </summary>
      public virtual void OnChange(object pEvtObj, OBDELIXCancelEventArgs e) {}
      public virtual void OnSelect(object pEvtObj) {}
      public virtual void OnChanged(object pEvtObj) {}
      public virtual void OnBounce(object pEvtObj) {}
      public virtual void OnStart(object pEvtObj) {}
      /// <summary>
      /// OnBounce, OnStart and OnFinish close the list and follow the same empty virtual pattern,
      /// so they need no override unless the subclass handles them.
      /// </summary>
      public virtual void OnFinish(object pEvtObj) {}
      #endregion
  }
}
