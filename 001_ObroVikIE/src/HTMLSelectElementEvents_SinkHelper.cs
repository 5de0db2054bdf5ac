/*
 * Receives select-element event callbacks from the browser's HTML document model through COM and
 * relays each one to a wrapper object, with one handler per member of IHTMLSelectElementEvents2.
 * Every handler has the same shape. It calls the matching wrapper method, reports any exception to
 * the module through DoError instead of rethrowing it, and releases the event object in a finally
 * block. Handlers that return bool create a fresh OBDELIXCancelEventArgs per call and turn its
 * Cancel flag into the return value. The void handlers pass only the event object. GetGuid
 * supplies the identifier of the interface this sink implements.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
    /// <summary>
    /// With ClassInterfaceType.None no class interface is generated for COM, so callers reach this
    /// object only through the interfaces it implements, here the event sink interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal class HTMLSelectElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLSelectElementEvents2
    {
        /// <summary>
        /// Both arguments go unchanged to the base constructor, and the class declares no fields of
        /// its own, so every handler below works only with the module and wrapper members it
        /// inherits.
        /// </summary>
        internal HTMLSelectElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper)
            : base(module, wrapper)
        {
        }
        
        /// <summary>
        /// Type.GUID yields the identifier declared on the interface type, and the "D" format
        /// writes it as 32 hex digits in 8-4-4-4-12 groups joined by hyphens with no braces;
        /// anything comparing this string must use the same format.
        /// </summary>
        internal override string GetGuid()
        {
            return typeof(IHTMLSelectElementEvents2).GUID.ToString("D");
        }

        /// <summary>
        /// Implemented explicitly, so this handler can be called only through an
        /// IHTMLSelectElementEvents2 reference, not as a public member of the class.
        /// </summary>
        bool IHTMLSelectElementEvents2.onhelp(object pEvtObj)
        {
            try
            {
                // A new args object per call keeps a Cancel set during one event from carrying
                // over into the next.
                OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
                this.wrapper.OnHelp(pEvtObj, args);
                // The browser reads true as "continue with the default action". A fresh
                // OBDELIXCancelEventArgs is passed in, so the result is false only when a subscriber
                // sets Cancel.
                return !args.Cancel;
            }
            catch (Exception ex)
            {
                // The wrapped exception goes to DoError and is not rethrown here; the finally runs
                // next, and control then reaches the return false below instead of the return
                // inside try.
                this.module.DoError(this, ADXIEExternalException.Wrap(ex));
            }
            finally
            {
                // Marshal.ReleaseComObject rejects a null argument, so a callback delivered
                // without an event object must skip the release.
                if (pEvtObj != null)
                {
                    // This drops a reference held by the runtime callable wrapper after the
                    // wrapper call has finished, so subscribers must be done with pEvtObj inside
                    // their handler; a reference kept for later may point at a released COM
                    // object.
                    Marshal.ReleaseComObject(pEvtObj);
                }
            }
            // Reached only after an exception, so a failing subscriber yields false, which cancels
            // the default action even though nobody set Cancel.
            return false;
        }
		/// <summary>
		/// Same cancellable shape as onhelp: the click's default action goes ahead unless a
		/// subscriber sets Cancel or the wrapper call throws.
		/// </summary>
		bool IHTMLSelectElementEvents2.onclick(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnClick(pEvtObj, args);
				// The return sits inside try, but the finally still runs first, so the event
				// object is released before control goes back to the caller.
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Same pattern for double-click: a subscriber that sets Cancel makes this return false,
		/// and one that leaves it untouched makes it return true.
		/// </summary>
		bool IHTMLSelectElementEvents2.ondblclick(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnDblClick(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Key presses can be cancelled here, unlike key down and key up below, which return
		/// nothing.
		/// </summary>
		bool IHTMLSelectElementEvents2.onkeypress(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnKeyPress(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// A void handler: no args object is built, so subscribers get only the event object and
		/// have no return value through which to cancel.
		/// </summary>
		void IHTMLSelectElementEvents2.onkeydown(object pEvtObj)
		{
			try
			{
				this.wrapper.OnKeyDown(pEvtObj);
			}
			catch (Exception ex)
			{
				// The error is reported and then swallowed; with no return value, nothing tells
				// the COM caller that the subscriber failed.
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Pairs with onkeydown and uses the same void shape.
		/// </summary>
		void IHTMLSelectElementEvents2.onkeyup(object pEvtObj)
		{
			try
			{
				this.wrapper.OnKeyUp(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Mouse out, over, move, down and up are all void handlers that only notify the wrapper.
		/// </summary>
		void IHTMLSelectElementEvents2.onmouseout(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseOut(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onmouseover(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseOver(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onmousemove(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseMove(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Mouse down cannot be cancelled through this sink; only the event object reaches the
		/// wrapper.
		/// </summary>
		void IHTMLSelectElementEvents2.onmousedown(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseDown(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onmouseup(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseUp(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Selection start is one of the cancellable events, so a subscriber can turn the return
		/// value to false by setting Cancel.
		/// </summary>
		bool IHTMLSelectElementEvents2.onselectstart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				// OnSelectStart receives both the event object and the args, and must set Cancel
				// on that same instance for the return below to see it.
				this.wrapper.OnSelectStart(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Filter change carries no cancel argument and is forwarded unchanged.
		/// </summary>
		void IHTMLSelectElementEvents2.onfilterchange(object pEvtObj)
		{
			try
			{
				this.wrapper.OnFilterChange(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Drag start is cancellable; with ondrag, ondragenter, ondragover and ondrop it forms the
		/// cancellable group of drag handlers, while ondragend and ondragleave are void.
		/// </summary>
		bool IHTMLSelectElementEvents2.ondragstart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnDragStart(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Before update and error update return the Cancel outcome, while after update below is
		/// void.
		/// </summary>
		bool IHTMLSelectElementEvents2.onbeforeupdate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeUpdate(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Void like the other notification handlers, so subscribers cannot influence the caller's
		/// result here.
		/// </summary>
		void IHTMLSelectElementEvents2.onafterupdate(object pEvtObj)
		{
			try
			{
				this.wrapper.OnAfterUpdate(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Error update uses the cancellable shape, so an exception in the subscriber also makes it
		/// return false.
		/// </summary>
		bool IHTMLSelectElementEvents2.onerrorupdate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnErrorUpdate(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Row exit is cancellable, while row enter below is void.
		/// </summary>
		bool IHTMLSelectElementEvents2.onrowexit(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnRowExit(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Row enter, dataset changed, data available and dataset complete are all void and differ
		/// only in the wrapper method they call.
		/// </summary>
		void IHTMLSelectElementEvents2.onrowenter(object pEvtObj)
		{
			try
			{
				this.wrapper.OnRowEnter(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.ondatasetchanged(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDatasetChanged(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.ondataavailable(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDataAvailable(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.ondatasetcomplete(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDatasetComplete(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Lose capture, property change, scroll, focus, blur and resize all use the void shape.
		/// </summary>
		void IHTMLSelectElementEvents2.onlosecapture(object pEvtObj)
		{
			try
			{
				this.wrapper.OnLoseCapture(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onpropertychange(object pEvtObj)
		{
			try
			{
				this.wrapper.OnPropertyChange(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onscroll(object pEvtObj)
		{
			try
			{
				this.wrapper.OnScroll(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Focus and blur are plain notifications here; the cancellable activation handlers appear
		/// further down as onbeforeactivate and onbeforedeactivate.
		/// </summary>
		void IHTMLSelectElementEvents2.onfocus(object pEvtObj)
		{
			try
			{
				this.wrapper.OnFocus(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onblur(object pEvtObj)
		{
			try
			{
				this.wrapper.OnBlur(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onresize(object pEvtObj)
		{
			try
			{
				this.wrapper.OnResize(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Same cancellable shape as ondragstart.
		/// </summary>
		bool IHTMLSelectElementEvents2.ondrag(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnDrag(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Drag end only notifies; subscribers cannot cancel it through this sink.
		/// </summary>
		void IHTMLSelectElementEvents2.ondragend(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDragEnd(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Drag enter and drag over both return the Cancel outcome, so a subscriber setting Cancel
		/// makes each return false.
		/// </summary>
		bool IHTMLSelectElementEvents2.ondragenter(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnDragEnter(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		bool IHTMLSelectElementEvents2.ondragover(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnDragOver(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Drag leave is void, unlike its neighbours drag enter and drag over.
		/// </summary>
		void IHTMLSelectElementEvents2.ondragleave(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDragLeave(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Drop is cancellable, like the other drag handlers above except drag end and drag leave.
		/// </summary>
		bool IHTMLSelectElementEvents2.ondrop(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnDrop(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Cut, copy and paste each come as a before-event plus the event itself, and all six
		/// handlers use the cancellable shape.
		/// </summary>
		bool IHTMLSelectElementEvents2.onbeforecut(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeCut(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		bool IHTMLSelectElementEvents2.oncut(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnCut(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		bool IHTMLSelectElementEvents2.onbeforecopy(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeCopy(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		bool IHTMLSelectElementEvents2.oncopy(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnCopy(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		bool IHTMLSelectElementEvents2.onbeforepaste(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforePaste(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// A throwing paste subscriber gives false, the same result as setting Cancel, since both
		/// paths end in a false return.
		/// </summary>
		bool IHTMLSelectElementEvents2.onpaste(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnPaste(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Context menu is cancellable; a subscriber that sets Cancel makes this return false.
		/// </summary>
		bool IHTMLSelectElementEvents2.oncontextmenu(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnContextMenu(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Rows delete, rows inserted and cell change are void notifications.
		/// </summary>
		void IHTMLSelectElementEvents2.onrowsdelete(object pEvtObj)
		{
			try
			{
				this.wrapper.OnRowsDelete(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onrowsinserted(object pEvtObj)
		{
			try
			{
				this.wrapper.OnRowsInserted(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.oncellchange(object pEvtObj)
		{
			try
			{
				this.wrapper.OnCellChange(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Ready state change, layout complete and page are void as well.
		/// </summary>
		void IHTMLSelectElementEvents2.onreadystatechange(object pEvtObj)
		{
			try
			{
				this.wrapper.OnReadyStateChange(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onlayoutcomplete(object pEvtObj)
		{
			try
			{
				this.wrapper.OnLayoutComplete(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onpage(object pEvtObj)
		{
			try
			{
				this.wrapper.OnPage(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Mouse enter and mouse leave are void, matching the other onmouse handlers above.
		/// </summary>
		void IHTMLSelectElementEvents2.onmouseenter(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseEnter(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onmouseleave(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseLeave(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Activate and deactivate are void, while their before-events below can be cancelled.
		/// </summary>
		void IHTMLSelectElementEvents2.onactivate(object pEvtObj)
		{
			try
			{
				this.wrapper.OnActivate(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.ondeactivate(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDeactivate(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Returns false when a subscriber sets Cancel or the wrapper call throws, and true
		/// otherwise.
		/// </summary>
		bool IHTMLSelectElementEvents2.onbeforedeactivate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeDeactivate(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		bool IHTMLSelectElementEvents2.onbeforeactivate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeActivate(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Focus in and focus out are void notifications.
		/// </summary>
		void IHTMLSelectElementEvents2.onfocusin(object pEvtObj)
		{
			try
			{
				this.wrapper.OnFocusIn(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		void IHTMLSelectElementEvents2.onfocusout(object pEvtObj)
		{
			try
			{
				this.wrapper.OnFocusOut(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Move is void, move start below is cancellable, and move end is void again.
		/// </summary>
		void IHTMLSelectElementEvents2.onmove(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMove(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Control select uses the cancellable shape.
		/// </summary>
		bool IHTMLSelectElementEvents2.oncontrolselect(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnControlSelect(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		bool IHTMLSelectElementEvents2.onmovestart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnMoveStart(pEvtObj, args);
				// Cancel is read after the wrapper returns, so only changes made during the
				// OnMoveStart call count.
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		void IHTMLSelectElementEvents2.onmoveend(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMoveEnd(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Resize start is cancellable, resize end below is void, and the plain onresize above is
		/// void too.
		/// </summary>
		bool IHTMLSelectElementEvents2.onresizestart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnResizeStart(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		void IHTMLSelectElementEvents2.onresizeend(object pEvtObj)
		{
			try
			{
				this.wrapper.OnResizeEnd(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		/// <summary>
		/// Among the handlers whose names start with onmouse, only mouse wheel is cancellable.
		/// </summary>
		bool IHTMLSelectElementEvents2.onmousewheel(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
				this.wrapper.OnMouseWheel(pEvtObj, args);
				return !args.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
			return false;
		}
		/// <summary>
		/// Forwarded to the wrapper's OnChanged; when searching the wrapper for this event's
		/// handler, look for that name rather than OnChange.
		/// </summary>
		void IHTMLSelectElementEvents2.onchange(object pEvtObj)
		{
			try
			{
				this.wrapper.OnChanged(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null)
				{
					// As in every handler, the release happens whether the wrapper returned or
					// threw.
					Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
	}
}
