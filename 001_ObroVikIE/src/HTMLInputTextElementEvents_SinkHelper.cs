/*
 * Receives the input-text element's event callbacks and forwards each one to the same-named
 * handler on the wrapper, passing the inherited htmlElemObj as the source element. Handlers come
 * in two shapes. Notification events return nothing and only forward the call. Cancellable events
 * build a fresh OBDELIXCancelEventArgs, let the wrapper set Cancel, and hand the inverted flag
 * back as the bool result. Every handler catches any exception, wraps it with
 * ADXIEExternalException.Wrap and passes it to module.DoError, so no exception leaves a handler.
 * The module, wrapper and htmlElemObj fields are inherited from ADXIEHTMLEvents_BaseLogic and
 * shared by every handler on an instance.
 */
namespace ObroVik.IE
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// With ClassInterfaceType.None, COM does not generate a class interface for this type, so
    /// callers reach it only through the interfaces it implements, here
    /// IHTMLInputTextElementEvents. The members are explicit interface implementations, so they
    /// cannot be called through a plain HTMLInputTextElementEvents_SinkHelper reference; callers
    /// must go through the interface. The constructor passes module and wrapper straight to the
    /// base class, and each handler below reads them from there.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal class HTMLInputTextElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLInputTextElementEvents
    {
        // Methods
        internal HTMLInputTextElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper)
        {
        }

        /// <summary>
        /// Overrides the base member to report which event interface this sink implements. The
        /// value comes from the interface type itself, so it follows IHTMLInputTextElementEvents
        /// and not this class.
        /// </summary>
        internal override string GetGuid()
        {
            // The "D" format gives 32 hex digits in 8-4-4-4-12 groups, separated by hyphens and
            // without braces, for example xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx. A different format
            // specifier would produce a different string for the same GUID.
            return typeof(IHTMLInputTextElementEvents).GUID.ToString("D");
        }

        /// <summary>
        /// This is the first of the notification-only handlers. It returns void and builds no args
        /// object, so nothing the wrapper does here can change the browser's handling of the event.
        /// </summary>
        void IHTMLInputTextElementEvents.onactivate()
        {
            try
            {
                // The same inherited htmlElemObj is passed for every event on this instance, so
                // wrapper handlers tell elements apart by this argument and not by which event
                // fired.
                wrapper.OnActivate(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                // The catch takes every Exception type. After DoError returns, the method returns
                // normally, so a failing wrapper handler is reported through the module and the
                // exception never reaches the interface caller.
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        void IHTMLInputTextElementEvents.onafterupdate()
        {
            try
            {
                wrapper.OnAfterUpdate(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        void IHTMLInputTextElementEvents.onblur()
        {
            try
            {
                wrapper.OnBlur(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// This is the first of the cancellable handlers; they all follow the same three steps.
        /// They create the args object, let the wrapper set Cancel, and return the inverted value.
        /// The try covers both the args construction and the wrapper call.
        /// </summary>
        bool IHTMLInputTextElementEvents.onbeforeactivate()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                // The wrapper receives the args object by reference and signals cancellation only
                // by setting Cancel on it. Reading Cancel happens after this call returns, so
                // changes made later are not seen.
                wrapper.OnBeforeActivate(this.htmlElemObj, args);
                // Cancel is inverted because the browser reads a true return as "carry on with the
                // default action". A fresh OBDELIXCancelEventArgs is built for each event, so a Cancel
                // set on one event never carries over to the next.
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                // The exception is reported first; control then falls through to the final return,
                // not back into the try.
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            // This is reached only when the try threw. Returning false gives the same result as a
            // handler that set Cancel. For example, if OnBeforeActivate throws after setting
            // Cancel to false, the return inside the try never runs, and the caller still gets
            // false.
            return false;
        }

        /// <summary>
        /// This is cancellable. A false result comes from Cancel being true or from an exception in
        /// OnBeforeCopy.
        /// </summary>
        bool IHTMLInputTextElementEvents.onbeforecopy()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnBeforeCopy(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It has the same shape as onbeforecopy but forwards to OnBeforeCut.
        /// </summary>
        bool IHTMLInputTextElementEvents.onbeforecut()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnBeforeCut(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// This pairs with onbeforeactivate. Both are cancellable, unlike the void onactivate and
        /// ondeactivate notifications.
        /// </summary>
        bool IHTMLInputTextElementEvents.onbeforedeactivate()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnBeforeDeactivate(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// Despite the "before" in its name, this handler is void and passes no args object, so the
        /// wrapper has no way to cancel edit focus through this sink.
        /// </summary>
        void IHTMLInputTextElementEvents.onbeforeeditfocus()
        {
            try
            {
                wrapper.OnBeforeEditFocus(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// This is cancellable and forwards to OnBeforePaste. The later onpaste handler is
        /// cancellable too, each with its own args object.
        /// </summary>
        bool IHTMLInputTextElementEvents.onbeforepaste()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnBeforePaste(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// The bool result follows the same rule as the other cancellable handlers: true unless
        /// Cancel was set or the wrapper threw.
        /// </summary>
        bool IHTMLInputTextElementEvents.onbeforeupdate()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnBeforeUpdate(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// onchange is declared bool by the interface, so it goes through the cancellable path even
        /// though it reports a change that has already been made.
        /// </summary>
        bool IHTMLInputTextElementEvents.onchange()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnChange(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// Each click builds a new args object, so a Cancel set on one click does not affect the
        /// next.
        /// </summary>
        bool IHTMLInputTextElementEvents.onclick()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnClick(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// This is cancellable. When Cancel is true, the return value is false.
        /// </summary>
        bool IHTMLInputTextElementEvents.oncontextmenu()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnContextMenu(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It forwards to OnControlSelect with a fresh args object and returns !Cancel.
        /// </summary>
        bool IHTMLInputTextElementEvents.oncontrolselect()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnControlSelect(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It follows the same cancellable pattern as onbeforecopy, with a separate args instance.
        /// </summary>
        bool IHTMLInputTextElementEvents.oncopy()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnCopy(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// This is cancellable and forwards to OnCut.
        /// </summary>
        bool IHTMLInputTextElementEvents.oncut()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnCut(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is cancellable. A double click reaches the wrapper through this handler and not
        /// through onclick.
        /// </summary>
        bool IHTMLInputTextElementEvents.ondblclick()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnDblClick(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// This is void. Unlike onbeforedeactivate, it passes no args object, so the wrapper cannot
        /// cancel anything here.
        /// </summary>
        void IHTMLInputTextElementEvents.ondeactivate()
        {
            try
            {
                wrapper.OnDeactivate(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// ondrag is cancellable, while ondragend further down is void. Only the drag and drag-over
        /// style callbacks carry an args object here.
        /// </summary>
        bool IHTMLInputTextElementEvents.ondrag()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnDrag(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// This is a notification only. The wrapper gets the element and nothing else.
        /// </summary>
        void IHTMLInputTextElementEvents.ondataavailable()
        {
            try
            {
                wrapper.OnDataAvailable(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnDatasetChanged. Exceptions are reported through the module
        /// as in every other handler.
        /// </summary>
        void IHTMLInputTextElementEvents.ondatasetchanged()
        {
            try
            {
                wrapper.OnDatasetChanged(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnDatasetComplete.
        /// </summary>
        void IHTMLInputTextElementEvents.ondatasetcomplete()
        {
            try
            {
                wrapper.OnDatasetComplete(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// This is void, so the end of a drag is reported to the wrapper but cannot be cancelled
        /// through this sink.
        /// </summary>
        void IHTMLInputTextElementEvents.ondragend()
        {
            try
            {
                wrapper.OnDragEnd(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// This is cancellable. It is the same shape as ondragover, each with its own args object
        /// per call.
        /// </summary>
        bool IHTMLInputTextElementEvents.ondragenter()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnDragEnter(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is void. Of the drag callbacks, ondragleave and ondragend are the only ones without
        /// an args object.
        /// </summary>
        void IHTMLInputTextElementEvents.ondragleave()
        {
            try
            {
                wrapper.OnDragLeave(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// This is cancellable. It may be called many times during one drag, and each call gets a
        /// fresh OBDELIXCancelEventArgs, so Cancel must be set again on every call where it is
        /// wanted.
        /// </summary>
        bool IHTMLInputTextElementEvents.ondragover()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnDragOver(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is cancellable and forwards to OnDragStart.
        /// </summary>
        bool IHTMLInputTextElementEvents.ondragstart()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnDragStart(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is cancellable. A false result comes from Cancel or from an exception in OnDrop.
        /// </summary>
        bool IHTMLInputTextElementEvents.ondrop()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnDrop(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is cancellable and forwards to OnErrorUpdate. It is separate from the void onerror
        /// handler near the end.
        /// </summary>
        bool IHTMLInputTextElementEvents.onerrorupdate()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnErrorUpdate(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is void and forwards to OnFilterChange.
        /// </summary>
        void IHTMLInputTextElementEvents.onfilterchange()
        {
            try
            {
                wrapper.OnFilterChange(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// onfocus, onfocusin and onfocusout are all void and forward to their own wrapper methods,
        /// with no cancellation.
        /// </summary>
        void IHTMLInputTextElementEvents.onfocus()
        {
            try
            {
                wrapper.OnFocus(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnFocusIn.
        /// </summary>
        void IHTMLInputTextElementEvents.onfocusin()
        {
            try
            {
                wrapper.OnFocusIn(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnFocusOut.
        /// </summary>
        void IHTMLInputTextElementEvents.onfocusout()
        {
            try
            {
                wrapper.OnFocusOut(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is cancellable and forwards to OnHelp with a fresh args object.
        /// </summary>
        bool IHTMLInputTextElementEvents.onhelp()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnHelp(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// Of the three key callbacks, only onkeypress is cancellable here; onkeydown and onkeyup
        /// are void.
        /// </summary>
        void IHTMLInputTextElementEvents.onkeydown()
        {
            try
            {
                wrapper.OnKeyDown(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// This is the one cancellable key handler. Setting Cancel in OnKeyPress makes this return
        /// false.
        /// </summary>
        bool IHTMLInputTextElementEvents.onkeypress()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnKeyPress(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is void and forwards to OnKeyUp.
        /// </summary>
        void IHTMLInputTextElementEvents.onkeyup()
        {
            try
            {
                wrapper.OnKeyUp(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnLayoutComplete.
        /// </summary>
        void IHTMLInputTextElementEvents.onlayoutcomplete()
        {
            try
            {
                wrapper.OnLayoutComplete(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnLoad with the inherited element object.
        /// </summary>
        void IHTMLInputTextElementEvents.onload()
        {
            try
            {
                wrapper.OnLoad(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnLoseCapture.
        /// </summary>
        void IHTMLInputTextElementEvents.onlosecapture()
        {
            try
            {
                wrapper.OnLoseCapture(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// The mouse enter, leave, move, out and over handlers are all void notifications.
        /// </summary>
        void IHTMLInputTextElementEvents.onmouseenter()
        {
            try
            {
                wrapper.OnMouseEnter(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnMouseLeave.
        /// </summary>
        void IHTMLInputTextElementEvents.onmouseleave()
        {
            try
            {
                wrapper.OnMouseLeave(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void. It may fire often, and each call runs the same try/catch around OnMouseMove.
        /// </summary>
        void IHTMLInputTextElementEvents.onmousemove()
        {
            try
            {
                wrapper.OnMouseMove(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnMouseOut.
        /// </summary>
        void IHTMLInputTextElementEvents.onmouseout()
        {
            try
            {
                wrapper.OnMouseOut(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnMouseOver.
        /// </summary>
        void IHTMLInputTextElementEvents.onmouseover()
        {
            try
            {
                wrapper.OnMouseOver(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// This is the only mouse callback here that returns bool; it carries an args object and
        /// returns !Cancel.
        /// </summary>
        bool IHTMLInputTextElementEvents.onmousewheel()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnMouseWheel(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is void, while onmovestart below is cancellable.
        /// </summary>
        void IHTMLInputTextElementEvents.onmoveend()
        {
            try
            {
                wrapper.OnMoveEnd(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is cancellable and forwards to OnMoveStart.
        /// </summary>
        bool IHTMLInputTextElementEvents.onmovestart()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnMoveStart(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is cancellable and forwards to OnPaste.
        /// </summary>
        bool IHTMLInputTextElementEvents.onpaste()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnPaste(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is void and forwards to OnPropertyChange.
        /// </summary>
        void IHTMLInputTextElementEvents.onpropertychange()
        {
            try
            {
                wrapper.OnPropertyChange(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnReadyStateChange.
        /// </summary>
        void IHTMLInputTextElementEvents.onreadystatechange()
        {
            try
            {
                wrapper.OnReadyStateChange(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// onresizeend and onresize are void, while onresizestart is cancellable.
        /// </summary>
        void IHTMLInputTextElementEvents.onresizeend()
        {
            try
            {
                wrapper.OnResizeEnd(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is cancellable and forwards to OnResizeStart.
        /// </summary>
        bool IHTMLInputTextElementEvents.onresizestart()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnResizeStart(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is void and forwards to OnResize.
        /// </summary>
        void IHTMLInputTextElementEvents.onresize()
        {
            try
            {
                wrapper.OnResize(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnRowsInserted.
        /// </summary>
        void IHTMLInputTextElementEvents.onrowsinserted()
        {
            try
            {
                wrapper.OnRowsInserted(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is cancellable, unlike the void onselect handler at the end of the class.
        /// </summary>
        bool IHTMLInputTextElementEvents.onselectstart()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnSelectStart(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// It is void and forwards to OnScroll.
        /// </summary>
        void IHTMLInputTextElementEvents.onscroll()
        {
            try
            {
                wrapper.OnScroll(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnAbort.
        /// </summary>
        void IHTMLInputTextElementEvents.onabort()
        {
            try
            {
                wrapper.OnAbort(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnCellChange.
        /// </summary>
        void IHTMLInputTextElementEvents.oncellchange()
        {
            try
            {
                wrapper.OnCellChange(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnMove, separate from onmovestart and onmoveend.
        /// </summary>
        void IHTMLInputTextElementEvents.onmove()
        {
            try
            {
                wrapper.OnMove(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnPage.
        /// </summary>
        void IHTMLInputTextElementEvents.onpage()
        {
            try
            {
                wrapper.OnPage(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnRowEnter.
        /// </summary>
        void IHTMLInputTextElementEvents.onrowenter()
        {
            try
            {
                wrapper.OnRowEnter(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnRowsDelete.
        /// </summary>
        void IHTMLInputTextElementEvents.onrowsdelete()
        {
            try
            {
                wrapper.OnRowsDelete(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// This is the only cancellable row callback here; onrowenter, onrowsinserted and
        /// onrowsdelete are void.
        /// </summary>
        bool IHTMLInputTextElementEvents.onrowexit()
        {
            try
            {
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                wrapper.OnRowExit(this.htmlElemObj, args);
                return (!args.Cancel);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
            return false;
        }

        /// <summary>
        /// The interface member onerror forwards to OnElementError, not OnError, so search for that
        /// name when tracing this event in the wrapper.
        /// </summary>
        void IHTMLInputTextElementEvents.onerror()
        {
            try
            {
                wrapper.OnElementError(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnMouseDown.
        /// </summary>
        void IHTMLInputTextElementEvents.onmousedown()
        {
            try
            {
                wrapper.OnMouseDown(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnMouseUp.
        /// </summary>
        void IHTMLInputTextElementEvents.onmouseup()
        {
            try
            {
                wrapper.OnMouseUp(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }

        /// <summary>
        /// It is void and forwards to OnSelect. It is distinct from the cancellable onselectstart.
        /// </summary>
        void IHTMLInputTextElementEvents.onselect()
        {
            try
            {
                wrapper.OnSelect(this.htmlElemObj);
            }
            catch (Exception exception)
            {
                module.DoError(this, ADXIEExternalException.Wrap(exception));
            }
        }
    }
}
