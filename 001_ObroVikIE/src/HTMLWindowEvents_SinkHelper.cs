/*
 * Receives the page window's events through IHTMLWindowEvents2 and hands each one to the
 * ADXIEHTMLEvents wrapper given to the constructor. Every handler runs inside a lock on the sink,
 * so the handlers of one sink never overlap. An exception thrown by the wrapper's code is not
 * returned to the browser. Instead it is wrapped as ADXIEExternalException and passed to
 * module.DoError. Event objects are released when the handler finishes, so the wrapper must not
 * keep them.
 */
namespace ObroVik.IE {
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Sink for the page window's events (IHTMLWindowEvents2). Each event is forwarded to the
    /// wrapper in the same way as HTMLDocumentEvents_SinkHelper forwards the document's events.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal class HTMLWindowEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLWindowEvents2 {
        /// <summary>
        /// Both arguments go to the base class; the sink keeps no fields of its own.
        /// </summary>
        internal HTMLWindowEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper)
            : base(module, wrapper) {
        }

        /// <summary>
        /// The IID of IHTMLWindowEvents2 in the "D" format: 32 hex digits in hyphen-separated
        /// groups, without braces.
        /// </summary>
        internal override string GetGuid() {
            return typeof(IHTMLWindowEvents2).GUID.ToString("D");
        }

        #region IHTMLWindowEvents2

        void IHTMLWindowEvents2.onload(object pEvtObj) {
            // Locking on the sink itself means that all window events of this sink, and any other
            // code that locks the same instance, run one at a time.
            lock (this) {
                try {
                    wrapper.OnLoad(pEvtObj);
                }
                catch (Exception e) {
                    // Wrapping marks the exception as coming from the extension's handler, with
                    // the original kept as InnerException, before the module reports it.
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally {
                    // The release sits in finally, so the wrapper is dropped whether or not the
                    // handler threw. After return the object may no longer be usable, so a handler
                    // must copy what it needs from it during the call. A null event object is
                    // skipped.
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        void IHTMLWindowEvents2.onunload(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnUnload(pEvtObj);
                }
                catch (Exception e) {
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        bool IHTMLWindowEvents2.onhelp(object pEvtObj) {
            lock (this) {
                try {
                    // The handler cancels by setting Cancel, and the event's result is the
                    // negation, so args left untouched give true.
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnHelp(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    // A handler that throws makes the result false, the same as a cancel.
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        void IHTMLWindowEvents2.onfocus(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnFocus(pEvtObj);
                }
                catch (Exception e) {
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        void IHTMLWindowEvents2.onblur(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnBlur(pEvtObj);
                }
                catch (Exception e) {
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// A script error carries its description, URL and line in place of an event object, so
        /// there is nothing to release.
        /// </summary>
        void IHTMLWindowEvents2.onerror(string description, string url, int line) {
            // Script errors share the sink's lock with the other events, so this handler is never
            // entered while another window event of this sink is running.
            lock (this) {
                try {
                    wrapper.OnError(description, url, line);
                }
                catch (Exception e) {
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
            }
        }

        void IHTMLWindowEvents2.onresize(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnResize(pEvtObj);
                }
                catch (Exception e) {
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        void IHTMLWindowEvents2.onscroll(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnScroll(pEvtObj);
                }
                catch (Exception e) {
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        void IHTMLWindowEvents2.onbeforeunload(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnBeforeUnload(pEvtObj);
                }
                catch (Exception e) {
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        void IHTMLWindowEvents2.onbeforeprint(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnBeforePrint(pEvtObj);
                }
                catch (Exception e) {
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        void IHTMLWindowEvents2.onafterprint(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnAfterPrint(pEvtObj);
                }
                catch (Exception e) {
                    module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        #endregion
    }
}
