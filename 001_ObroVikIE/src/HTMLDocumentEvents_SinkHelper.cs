/*
 * Receives HTML document events from COM through IHTMLDocumentEvents2 and forwards each one to the
 * wrapper object, using the module for error reporting. Each handler follows one pattern. It locks
 * this instance, calls the matching wrapper method with the raw event object, and sends any
 * exception to module.DoError after ADXIEExternalException.Wrap. In a finally block it releases
 * the event object's runtime callable wrapper. Cancelable events also build a fresh
 * OBDELIXCancelEventArgs and return the opposite of its Cancel flag. GetGuid reports the interface
 * identifier of the event interface this sink implements.
 */
namespace ObroVik.IE {
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// With ClassInterfaceType.None no class interface is generated, so COM callers reach this
    /// object only through the interfaces it lists, here IHTMLDocumentEvents2.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal class HTMLDocumentEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLDocumentEvents2 {
        /// <summary>
        /// Hands the module and the wrapper to the base class. Every handler below reads module and
        /// wrapper from there, so both must be usable before the first event arrives.
        /// </summary>
        internal HTMLDocumentEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper)
            : base(module, wrapper) {
        }

        /// <summary>
        /// Returns the IID of IHTMLDocumentEvents2 in the "D" format: 32 hex digits in hyphenated
        /// groups of 8-4-4-4-12, without braces. The base class can use this string to tell which
        /// event interface the sink serves.
        /// </summary>
        internal override string GetGuid() {
            return typeof(IHTMLDocumentEvents2).GUID.ToString("D");
        }

        #region IHTMLDocumentEvents2

        /// <summary>
        /// Template for every bool handler in this class. The caller gets true when the wrapper
        /// leaves Cancel unset and false when it sets Cancel. The caller also gets false when
        /// anything throws, so a failing handler and a cancelling handler look the same to the
        /// caller.
        /// </summary>
        bool IHTMLDocumentEvents2.onhelp(object pEvtObj) {
            // All handlers lock the same object, so events delivered on different threads never
            // run the wrapper concurrently for this sink. Monitor locks are re-entrant, so an
            // event raised on the same thread inside a wrapper handler enters again without
            // deadlock.
            lock (this) {
                try {
                    // A new args object per call keeps a Cancel value set during one event from
                    // carrying over into the next.
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    // The wrapper sees pEvtObj while it is still live. The finally block releases
                    // it only after this call returns, so the wrapper must not keep the reference
                    // for later use.
                    wrapper.OnHelp(pEvtObj, args);
                    // Worked case: the wrapper sets args.Cancel = true, this expression yields
                    // false, and that false is what COM receives.
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    // The exception is wrapped and reported instead of being allowed to cross back
                    // into COM, where an unhandled managed exception would become a failed HRESULT
                    // for the caller.
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    // Runs on success, on cancel and after an exception alike, and after the
                    // return value is already computed. The null check is needed because
                    // Marshal.ReleaseComObject throws ArgumentNullException for null. Releasing
                    // here drops this sink's hold on the event object promptly instead of waiting
                    // for garbage collection.
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Cancelable like onhelp: the wrapper's Cancel decides whether true or false goes back for
        /// a click.
        /// </summary>
        bool IHTMLDocumentEvents2.onclick(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnClick(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Same cancel-to-bool translation as onclick, applied to double clicks.
        /// </summary>
        bool IHTMLDocumentEvents2.ondblclick(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnDblClick(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Template for every void handler. The interface gives these events no return value, so
        /// the wrapper method takes no args object and cannot report cancellation through this
        /// sink. Errors are still reported and the event object is still released.
        /// </summary>
        void IHTMLDocumentEvents2.onkeydown(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnKeyDown(pEvtObj);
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
        /// Key release follows the void pattern; only keypress below can be cancelled through this
        /// sink.
        /// </summary>
        void IHTMLDocumentEvents2.onkeyup(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnKeyUp(pEvtObj);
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
        /// Unlike keydown and keyup, this member returns bool, so it is the one keyboard event
        /// whose result the wrapper can veto via Cancel.
        /// </summary>
        bool IHTMLDocumentEvents2.onkeypress(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnKeyPress(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// The button and movement events that follow are all void: the wrapper is only notified,
        /// and nothing it does changes what this method returns.
        /// </summary>
        void IHTMLDocumentEvents2.onmousedown(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnMouseDown(pEvtObj);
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
        /// Mouse movement can fire many times in a row. Each call takes the lock and releases its
        /// own event object, so objects do not pile up between calls.
        /// </summary>
        void IHTMLDocumentEvents2.onmousemove(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnMouseMove(pEvtObj);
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
        /// Pairs with onmousedown; both go through the same lock, so the wrapper sees them one at a
        /// time.
        /// </summary>
        void IHTMLDocumentEvents2.onmouseup(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnMouseUp(pEvtObj);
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
        /// Void notification with the shared error and release handling.
        /// </summary>
        void IHTMLDocumentEvents2.onmouseout(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnMouseOut(pEvtObj);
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
        /// Same as onmouseout; no result flows back to the caller.
        /// </summary>
        void IHTMLDocumentEvents2.onmouseover(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnMouseOver(pEvtObj);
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
        /// Ready-state changes are void here. The wrapper must read any state it needs from pEvtObj
        /// before returning, because the object is released right after.
        /// </summary>
        void IHTMLDocumentEvents2.onreadystatechange(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnReadyStateChange(pEvtObj);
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
        /// Cancelable: setting Cancel in the wrapper makes this return false for the pending
        /// update. An exception gives the same false.
        /// </summary>
        bool IHTMLDocumentEvents2.onbeforeupdate(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnBeforeUpdate(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// The matching after-update event is void, so only onbeforeupdate can report a veto.
        /// </summary>
        void IHTMLDocumentEvents2.onafterupdate(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnAfterUpdate(pEvtObj);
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
        /// Cancelable row exit; onrowenter below is void and cannot be vetoed through this sink.
        /// </summary>
        bool IHTMLDocumentEvents2.onrowexit(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnRowExit(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Void notification with the shared lock, error and release handling.
        /// </summary>
        void IHTMLDocumentEvents2.onrowenter(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnRowEnter(pEvtObj);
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
        /// Cancelable: the wrapper sets Cancel to have false returned for the drag start.
        /// </summary>
        bool IHTMLDocumentEvents2.ondragstart(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnDragStart(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Cancelable selection start, using the same translation from Cancel to the returned bool
        /// as ondragstart.
        /// </summary>
        bool IHTMLDocumentEvents2.onselectstart(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnSelectStart(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Cancelable despite being an error-path event; a wrapper exception here also yields
        /// false.
        /// </summary>
        bool IHTMLDocumentEvents2.onerrorupdate(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnErrorUpdate(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Cancelable: false goes back when the wrapper sets Cancel or when the wrapper throws.
        /// </summary>
        bool IHTMLDocumentEvents2.oncontextmenu(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnContextMenu(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Cancelable stop notification using the shared cancel pattern.
        /// </summary>
        bool IHTMLDocumentEvents2.onstop(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnStop(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// The row, cell, property and dataset events from here on are void and only notify the
        /// wrapper.
        /// </summary>
        void IHTMLDocumentEvents2.onrowsdelete(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnRowsDelete(pEvtObj);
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
        /// Void notification; the wrapper cannot influence the insert through this sink.
        /// </summary>
        void IHTMLDocumentEvents2.onrowsinserted(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnRowsInserted(pEvtObj);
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
        /// Void notification with the shared lock, error reporting and release.
        /// </summary>
        void IHTMLDocumentEvents2.oncellchange(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnCellChange(pEvtObj);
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
        /// Property changes can arrive in bursts. Each call is serialized by the lock and releases
        /// its own event object.
        /// </summary>
        void IHTMLDocumentEvents2.onpropertychange(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnPropertyChange(pEvtObj);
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
        /// Void; the dataset-changed, data-available and dataset-complete events all reach the
        /// wrapper unchanged.
        /// </summary>
        void IHTMLDocumentEvents2.ondatasetchanged(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnDatasetChanged(pEvtObj);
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
        /// Void notification with the shared error and release handling.
        /// </summary>
        void IHTMLDocumentEvents2.ondataavailable(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnDataAvailable(pEvtObj);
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
        /// Void notification; released in finally like all the others.
        /// </summary>
        void IHTMLDocumentEvents2.ondatasetcomplete(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnDatasetComplete(pEvtObj);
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
        /// Void in this interface, so the wrapper cannot block focus for editing here even though
        /// the name suggests a before-event.
        /// </summary>
        void IHTMLDocumentEvents2.onbeforeeditfocus(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnBeforeEditFocus(pEvtObj);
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
        /// Void selection-change notification; compare onselectstart, which is cancelable.
        /// </summary>
        void IHTMLDocumentEvents2.onselectionchange(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnSelectionChange(pEvtObj);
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
        /// Cancelable: the wrapper's Cancel flag is inverted into the returned bool.
        /// </summary>
        bool IHTMLDocumentEvents2.oncontrolselect(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnControlSelect(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Cancelable: the wheel event returns false when the wrapper sets Cancel or throws.
        /// </summary>
        bool IHTMLDocumentEvents2.onmousewheel(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnMouseWheel(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Focus-in and focus-out are void, while the before-activate pair below is cancelable.
        /// </summary>
        void IHTMLDocumentEvents2.onfocusin(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnFocusIn(pEvtObj);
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
        /// Void notification with the shared lock, error and release handling.
        /// </summary>
        void IHTMLDocumentEvents2.onfocusout(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnFocusOut(pEvtObj);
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
        /// The activation events themselves are void; vetoing goes through onbeforeactivate.
        /// </summary>
        void IHTMLDocumentEvents2.onactivate(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnActivate(pEvtObj);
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
        /// Void counterpart to onbeforedeactivate.
        /// </summary>
        void IHTMLDocumentEvents2.ondeactivate(object pEvtObj) {
            lock (this) {
                try {
                    wrapper.OnDeactivate(pEvtObj);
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
        /// Cancelable: the wrapper sets Cancel to have false returned before activation takes
        /// effect.
        /// </summary>
        bool IHTMLDocumentEvents2.onbeforeactivate(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnBeforeActivate(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        /// <summary>
        /// Last handler in the class and cancelable like onbeforeactivate. As everywhere above, an
        /// exception reports through module.DoError and returns false.
        /// </summary>
        bool IHTMLDocumentEvents2.onbeforedeactivate(object pEvtObj) {
            lock (this) {
                try {
                    OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                    wrapper.OnBeforeDeactivate(pEvtObj, args);
                    return (!args.Cancel);
                }
                catch (Exception e) {
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                    return false;
                }
                finally {
                    if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
                }
            }
        }

        #endregion

    }
}
