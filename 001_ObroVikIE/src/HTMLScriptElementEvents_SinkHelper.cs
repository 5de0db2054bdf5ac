/*
 * Receives the script element's HTML events from the browser through the COM interface
 * IHTMLScriptEvents2 and hands each one to a wrapper object, with shared plumbing from
 * ADXIEHTMLEvents_BaseLogic. Every handler runs the same three steps: call the matching wrapper
 * method, send any exception to the module's error reporting instead of letting it reach the
 * browser, and release the event object in a finally block. Handlers declared bool build a fresh
 * cancel-args object for the wrapper and return the inverse of its Cancel flag. Void handlers only
 * notify the wrapper. The module and wrapper come from the constructor and are shared by every
 * handler.
 */
using System;
using System.Runtime.InteropServices; //ClassInterfaceType
using mshtml;
using SHDocVw;

namespace ObroVik.IE
{
	/// <summary>
	/// ClassInterfaceType.None stops a class interface from being generated, so COM callers reach
	/// this object only through interfaces it implements, such as IHTMLScriptEvents2.
	/// </summary>
	[ClassInterface( ClassInterfaceType.None )]
	internal class HTMLScriptElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, mshtml.IHTMLScriptEvents2
	{
		//constructors
		internal HTMLScriptElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper)
		{
		}

		//Internal methods
        internal override string GetGuid()
        {
            // Returns the interface id of IHTMLScriptEvents2 as a string in "D" format: 32 hex
            // digits in hyphen-separated groups, with no braces. Because it is read from the
            // imported interface type, it changes only if that interop type changes.
            return typeof(mshtml.IHTMLScriptEvents2).GUID.ToString("D");
        }
        #region API methods
        /// <summary>
        /// Cancelable pattern: the browser gets a bool back, so the wrapper can veto the event
        /// through the Cancel flag. Any exception turns into a false return.
        /// </summary>
        bool IHTMLScriptEvents2.onhelp(object pEvtObj)
        {
            // Everything that can throw sits inside this try, including building the args and the
            // wrapper call. No exception can cross back into the browser's COM call.
            try
            {
                // A new args object is built for each event, so a Cancel value set during one
                // event can never carry over to the next.
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                // The raw event object goes to the wrapper as-is. The wrapper must finish using it
                // before returning, because the finally block releases it right after.
                wrapper.OnHelp(pEvtObj, e);
                // Inverts the flag for the browser. If the wrapper sets Cancel to true, this
                // returns false; if it leaves Cancel alone, the result follows from the flag's
                // starting value. The finally block still runs before the value reaches the
                // caller.
                return !e.Cancel;
            }
            catch (Exception e)
            {
                // The exception is wrapped and handed to the module with this sink as the sender.
                // It is not rethrown, so control falls through to the false return below.
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                // The null check matters because Marshal.ReleaseComObject throws
                // ArgumentNullException on null. That throw, coming from a finally block, would
                // replace the normal return.
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            // Reached only when the try block threw, so a failing handler makes the browser see
            // false, the same as an explicit cancel.
            return false;
        }
        /// <summary>
        /// Click follows the cancelable pattern. The wrapper's OnClick gets the event object plus
        /// args, and setting Cancel to true makes this return false.
        /// </summary>
        bool IHTMLScriptEvents2.onclick(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                // If OnClick throws after setting Cancel, the return below is skipped, and the
                // catch path also yields false.
                wrapper.OnClick(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                // Releasing here drops this sink's hold on the event's runtime-callable wrapper.
                // Any later use of pEvtObj from managed code, such as a copy kept by the wrapper,
                // would find a released object.
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Double-click gets the cancelable treatment, like a single click. The browser fires each
        /// as its own call into this sink.
        /// </summary>
        bool IHTMLScriptEvents2.ondblclick(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnDblClick(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Keypress can be cancelled, unlike keydown and keyup below. The bool or void signature is
        /// fixed by the imported interface, not chosen here.
        /// </summary>
        bool IHTMLScriptEvents2.onkeypress(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnKeyPress(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            // As in every bool handler, this fallback false runs only after the catch block has
            // reported the error.
            return false;
        }
        /// <summary>
        /// Void pattern: the wrapper is told about keydown, but the browser gets no verdict, so
        /// nothing the wrapper does with the call can cancel it.
        /// </summary>
        void IHTMLScriptEvents2.onkeydown(object pEvtObj)
        {
            try
            {
                wrapper.OnKeyDown(pEvtObj);
            }
            catch (Exception e)
            {
                // In a void handler the catch is the only exit for failures. The error is reported
                // and swallowed, so the browser sees a normal return.
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                // Release still happens when OnKeyDown throws, because the finally block runs
                // after the catch has reported the error.
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Keyup is notification-only, so no args object is created and the wrapper's OnKeyUp takes
        /// just the event object.
        /// </summary>
        void IHTMLScriptEvents2.onkeyup(object pEvtObj)
        {
            try
            {
                wrapper.OnKeyUp(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Mouseout and the mouse handlers after it are void, so no cancel path exists for pointer
        /// movement in this sink.
        /// </summary>
        void IHTMLScriptEvents2.onmouseout(object pEvtObj)
        {
            try
            {
                wrapper.OnMouseOut(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Mouseover reaches the wrapper's OnMouseOver with the event object, which is released
        /// after the call returns or throws.
        /// </summary>
        void IHTMLScriptEvents2.onmouseover(object pEvtObj)
        {
            try
            {
                wrapper.OnMouseOver(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Mousemove can fire many times in a row. Each call creates and releases its own event
        /// object, so nothing accumulates across calls.
        /// </summary>
        void IHTMLScriptEvents2.onmousemove(object pEvtObj)
        {
            try
            {
                wrapper.OnMouseMove(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Mousedown has no cancel args. A wrapper that wants to stop a click must use the
        /// cancelable onclick handler instead.
        /// </summary>
        void IHTMLScriptEvents2.onmousedown(object pEvtObj)
        {
            try
            {
                wrapper.OnMouseDown(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Mouseup is void, and an exception from OnMouseUp is reported through DoError with this
        /// sink as the sender.
        /// </summary>
        void IHTMLScriptEvents2.onmouseup(object pEvtObj)
        {
            try
            {
                wrapper.OnMouseUp(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Selectstart is cancelable: setting Cancel in OnSelectStart makes this return false, and
        /// the caller receives that result.
        /// </summary>
        bool IHTMLScriptEvents2.onselectstart(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnSelectStart(pEvtObj, e);
                // For example, if the wrapper leaves Cancel false, this returns true. If it sets
                // Cancel true, this returns false.
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Filterchange is void and forwarded as-is. An error here never affects the element's
        /// state as seen by the browser, because nothing is returned.
        /// </summary>
        void IHTMLScriptEvents2.onfilterchange(object pEvtObj)
        {
            try
            {
                wrapper.OnFilterChange(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Dragstart can be vetoed. An exception in OnDragStart also returns false, so a failing
        /// handler behaves the same as a cancel.
        /// </summary>
        bool IHTMLScriptEvents2.ondragstart(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnDragStart(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Beforeupdate is cancelable: the wrapper's OnBeforeUpdate decides whether true or false
        /// goes back to the browser.
        /// </summary>
        bool IHTMLScriptEvents2.onbeforeupdate(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnBeforeUpdate(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Afterupdate is void, so it only informs the wrapper after the fact.
        /// </summary>
        void IHTMLScriptEvents2.onafterupdate(object pEvtObj)
        {
            try
            {
                wrapper.OnAfterUpdate(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Errorupdate is cancelable. Its result is the inverse of Cancel, or false if
        /// OnErrorUpdate throws.
        /// </summary>
        bool IHTMLScriptEvents2.onerrorupdate(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnErrorUpdate(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Rowexit is cancelable with the same veto path, while its partner rowenter below is void.
        /// </summary>
        bool IHTMLScriptEvents2.onrowexit(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnRowExit(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Rowenter is void and forwarded to OnRowEnter. A failure is reported and the event object
        /// is still released.
        /// </summary>
        void IHTMLScriptEvents2.onrowenter(object pEvtObj)
        {
            try
            {
                wrapper.OnRowEnter(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Datasetchanged, dataavailable and datasetcomplete are void notifications, each forwarded
        /// to the wrapper method with the matching name.
        /// </summary>
        void IHTMLScriptEvents2.ondatasetchanged(object pEvtObj)
        {
            try
            {
                wrapper.OnDatasetChanged(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Dataavailable passes its event object to OnDataAvailable. The object becomes invalid
        /// once this method's finally block has run.
        /// </summary>
        void IHTMLScriptEvents2.ondataavailable(object pEvtObj)
        {
            try
            {
                wrapper.OnDataAvailable(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Datasetcomplete is void. Errors are wrapped with ADXIEExternalException.Wrap before they
        /// reach the module.
        /// </summary>
        void IHTMLScriptEvents2.ondatasetcomplete(object pEvtObj)
        {
            try
            {
                wrapper.OnDatasetComplete(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Losecapture is void and forwarded to OnLoseCapture.
        /// </summary>
        void IHTMLScriptEvents2.onlosecapture(object pEvtObj)
        {
            try
            {
                wrapper.OnLoseCapture(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Propertychange is void. The changed property, if the wrapper needs it, has to be read
        /// from pEvtObj during OnPropertyChange, before it is released.
        /// </summary>
        void IHTMLScriptEvents2.onpropertychange(object pEvtObj)
        {
            try
            {
                wrapper.OnPropertyChange(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Scroll is void and cannot be cancelled here.
        /// </summary>
        void IHTMLScriptEvents2.onscroll(object pEvtObj)
        {
            try
            {
                wrapper.OnScroll(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Focus is notification-only. Cancelable focus changes arrive through onbeforeactivate and
        /// onbeforedeactivate further down.
        /// </summary>
        void IHTMLScriptEvents2.onfocus(object pEvtObj)
        {
            try
            {
                wrapper.OnFocus(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Blur is void. Its wrapper call and release follow the shared void pattern.
        /// </summary>
        void IHTMLScriptEvents2.onblur(object pEvtObj)
        {
            try
            {
                wrapper.OnBlur(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Resize is void, while the cancelable resizestart appears later.
        /// </summary>
        void IHTMLScriptEvents2.onresize(object pEvtObj)
        {
            try
            {
                wrapper.OnResize(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Drag is cancelable: setting Cancel in OnDrag during a drag makes this return false for
        /// that call.
        /// </summary>
        bool IHTMLScriptEvents2.ondrag(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnDrag(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Dragend is void and only notifies OnDragEnd.
        /// </summary>
        void IHTMLScriptEvents2.ondragend(object pEvtObj)
        {
            try
            {
                wrapper.OnDragEnd(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Dragenter is cancelable. The result is the inverse of the Cancel flag, or false when
        /// OnDragEnter throws.
        /// </summary>
        bool IHTMLScriptEvents2.ondragenter(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnDragEnter(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Dragover is cancelable. Each call makes its own args, so a Cancel set during one
        /// dragover does not affect the next.
        /// </summary>
        bool IHTMLScriptEvents2.ondragover(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnDragOver(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Dragleave is void, so leaving a drop target only notifies the wrapper.
        /// </summary>
        void IHTMLScriptEvents2.ondragleave(object pEvtObj)
        {
            try
            {
                wrapper.OnDragLeave(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Drop is cancelable through OnDrop's Cancel flag.
        /// </summary>
        bool IHTMLScriptEvents2.ondrop(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnDrop(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Beforecut is cancelable, like the before-copy and before-paste handlers that follow,
        /// each with its own OBDELIXCancelEventArgs.
        /// </summary>
        bool IHTMLScriptEvents2.onbeforecut(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnBeforeCut(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Cut is cancelable. Returning false here reflects a Cancel set by OnCut or a thrown
        /// exception.
        /// </summary>
        bool IHTMLScriptEvents2.oncut(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnCut(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Beforecopy returns the inverse of Cancel, as set by OnBeforeCopy.
        /// </summary>
        bool IHTMLScriptEvents2.onbeforecopy(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnBeforeCopy(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Copy is cancelable. An exception is reported through module.DoError, and the result is
        /// false.
        /// </summary>
        bool IHTMLScriptEvents2.oncopy(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnCopy(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Beforepaste is cancelable. The args object lives only for this call.
        /// </summary>
        bool IHTMLScriptEvents2.onbeforepaste(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnBeforePaste(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Paste is cancelable, with the veto decided by OnPaste.
        /// </summary>
        bool IHTMLScriptEvents2.onpaste(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnPaste(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Contextmenu is cancelable: setting Cancel in OnContextMenu makes this return false for
        /// the right-click event.
        /// </summary>
        bool IHTMLScriptEvents2.oncontextmenu(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnContextMenu(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Rowsdelete, rowsinserted and cellchange are void data notifications forwarded
        /// one-to-one.
        /// </summary>
        void IHTMLScriptEvents2.onrowsdelete(object pEvtObj)
        {
            try
            {
                wrapper.OnRowsDelete(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        void IHTMLScriptEvents2.onrowsinserted(object pEvtObj)
        {
            try
            {
                wrapper.OnRowsInserted(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Cellchange is void and forwarded to OnCellChange.
        /// </summary>
        void IHTMLScriptEvents2.oncellchange(object pEvtObj)
        {
            try
            {
                wrapper.OnCellChange(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Readystatechange is void. Any state the wrapper reads must come from pEvtObj during the
        /// call.
        /// </summary>
        void IHTMLScriptEvents2.onreadystatechange(object pEvtObj)
        {
            try
            {
                wrapper.OnReadyStateChange(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Layoutcomplete is void and forwarded to OnLayoutComplete.
        /// </summary>
        void IHTMLScriptEvents2.onlayoutcomplete(object pEvtObj)
        {
            try
            {
                wrapper.OnLayoutComplete(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Page is void and forwarded to OnPage.
        /// </summary>
        void IHTMLScriptEvents2.onpage(object pEvtObj)
        {
            try
            {
                wrapper.OnPage(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Mouseenter and mouseleave are void, like the other mouse notifications.
        /// </summary>
        void IHTMLScriptEvents2.onmouseenter(object pEvtObj)
        {
            try
            {
                wrapper.OnMouseEnter(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        void IHTMLScriptEvents2.onmouseleave(object pEvtObj)
        {
            try
            {
                wrapper.OnMouseLeave(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Activate and deactivate are void, while their before-variants further down can cancel
        /// the change.
        /// </summary>
        void IHTMLScriptEvents2.onactivate(object pEvtObj)
        {
            try
            {
                wrapper.OnActivate(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        void IHTMLScriptEvents2.ondeactivate(object pEvtObj)
        {
            try
            {
                wrapper.OnDeactivate(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Beforedeactivate is cancelable: when OnBeforeDeactivate sets Cancel, this returns false.
        /// </summary>
        bool IHTMLScriptEvents2.onbeforedeactivate(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnBeforeDeactivate(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Beforeactivate is cancelable in the same way, through OnBeforeActivate.
        /// </summary>
        bool IHTMLScriptEvents2.onbeforeactivate(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnBeforeActivate(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Focusin and focusout are void notifications.
        /// </summary>
        void IHTMLScriptEvents2.onfocusin(object pEvtObj)
        {
            try
            {
                wrapper.OnFocusIn(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        void IHTMLScriptEvents2.onfocusout(object pEvtObj)
        {
            try
            {
                wrapper.OnFocusOut(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Move is void. Its cancelable start is onmovestart below.
        /// </summary>
        void IHTMLScriptEvents2.onmove(object pEvtObj)
        {
            try
            {
                wrapper.OnMove(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Controlselect is cancelable. An exception in OnControlSelect also yields false.
        /// </summary>
        bool IHTMLScriptEvents2.oncontrolselect(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnControlSelect(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Movestart is cancelable. Onmoveend, which follows, is void.
        /// </summary>
        bool IHTMLScriptEvents2.onmovestart(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnMoveStart(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        void IHTMLScriptEvents2.onmoveend(object pEvtObj)
        {
            try
            {
                wrapper.OnMoveEnd(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Resizestart can be vetoed through OnResizeStart's Cancel flag.
        /// </summary>
        bool IHTMLScriptEvents2.onresizestart(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnResizeStart(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// Resizeend is void and forwarded to OnResizeEnd.
        /// </summary>
        void IHTMLScriptEvents2.onresizeend(object pEvtObj)
        {
            try
            {
                wrapper.OnResizeEnd(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        /// <summary>
        /// Mousewheel is the only cancelable mouse event here. A fresh args object is made for each
        /// wheel notch the browser reports.
        /// </summary>
        bool IHTMLScriptEvents2.onmousewheel(object pEvtObj)
        {
            try
            {
                OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
                wrapper.OnMouseWheel(pEvtObj, e);
                return !e.Cancel;
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }

            return false;
        }
        /// <summary>
        /// The interface's onerror is routed to the wrapper's OnElementError, not a method named
        /// OnError. Like the other void handlers, it reports its own failures through DoError and
        /// releases the event object.
        /// </summary>
        void IHTMLScriptEvents2.onerror(object pEvtObj)
        {
            try
            {
                wrapper.OnElementError(pEvtObj);
            }
            catch (Exception e)
            {
                module.DoError(this, ADXIEExternalException.Wrap(e));
            }
            finally
            {
                if (pEvtObj != null)
                    Marshal.ReleaseComObject(pEvtObj);
            }
        }
        #endregion
	}
}
