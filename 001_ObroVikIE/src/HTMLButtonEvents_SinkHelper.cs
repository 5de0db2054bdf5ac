/*
 * Receives button element events over COM through IHTMLButtonElementEvents2 and forwards each one
 * to the matching method on the wrapper, holding this instance's lock for the whole call. Events
 * whose interface method returns bool build a fresh OBDELIXCancelEventArgs and let the wrapper set
 * Cancel. The method then returns the negation of Cancel as the COM result, so a handler that
 * cancels makes it return false. An exception thrown by any handler is wrapped with
 * ADXIEExternalException.Wrap and passed to module.DoError instead of reaching the COM caller. In
 * most methods, a finally block releases the event object with Marshal.ReleaseComObject after the
 * wrapper returns.
 */
using System;
using System.Runtime.InteropServices;
using ObroVik.IE;

namespace ObroVik.IE
{
	#region HTMLButtonEvents_SinkHelper

	/// <summary>
	/// With ClassInterfaceType.None no class interface is generated, so COM callers reach this
	/// object only through the interfaces it implements. Here that means the event interface, whose
	/// members are all implemented explicitly below.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]	
	internal class HTMLButtonEvents_SinkHelper: ADXIEHTMLEvents_BaseLogic, IHTMLButtonElementEvents2
	{
		/// <summary>
		/// Both arguments go to the base class unchanged, and the event methods reach them through
		/// its module and wrapper members.
		/// </summary>
		internal HTMLButtonEvents_SinkHelper (ADXIEModule module, ADXIEHTMLEvents wrapper) :
			base (module, wrapper)
		{
		}
		/// <summary>
		/// Reports the IID of IHTMLButtonElementEvents2 in the "D" format, which is 32 hex digits
		/// in hyphen-separated 8-4-4-4-12 groups with no braces.
		/// </summary>
		override internal string GetGuid()
		{
			return typeof(IHTMLButtonElementEvents2).GUID.ToString("D");
		}
		#region IHTMLButtonElementEvents2 Members

		/// <summary>
		/// onhelp shows the pattern every bool-returning event below follows. A new args object is
		/// made, the wrapper decides Cancel, and the method returns !Cancel. It returns false if
		/// the handler threw.
		/// </summary>
		bool IHTMLButtonElementEvents2.onhelp(object pEvtObj)
		{
			// Serializes event calls on this sink, so a second event arriving on another thread
			// waits here until the current one has finished. That includes the release in its
			// finally block. Any other code that locks on this same instance shares the same
			// monitor.
			lock (this)
			{
				try
				{
					// A new args object is made for each event, so a Cancel set during one call
					// never carries into the next.
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnHelp(pEvtObj, ea);
					// Worked case: if a handler sets ea.Cancel to true, this returns false; if
					// Cancel is still false after the handler, it returns true. The finally block
					// runs before the value reaches the caller.
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					// The exception is reported to the module and not rethrown, so the COM caller
					// receives a normal return rather than a failure.
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					// Releases the runtime callable wrapper for the event object once the handler
					// is done. A handler that keeps pEvtObj past this call can be left holding a
					// released COM object. The null check skips the release when no event object
					// was passed.
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				// Reached only after a handler exception, so a failed handler makes the event look
				// cancelled.
				return false;
			}
		}

		/// <summary>
		/// Click follows the onhelp pattern: OnClick can set Cancel, and the negated flag becomes
		/// the return value.
		/// </summary>
		bool IHTMLButtonElementEvents2.onclick(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnClick(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				// As with onhelp, a click whose handler threw returns false instead of true.
				return false;
			}
		}

		/// <summary>
		/// Double-click follows the same cancelable pattern, with its own args object and the same
		/// false result on error.
		/// </summary>
		bool IHTMLButtonElementEvents2.ondblclick(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnDblClick(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// onkeydown shows the void pattern: no args object and no return value, so a handler
		/// cannot cancel key-down from here. Exceptions are still reported and the event object is
		/// still released.
		/// </summary>
		void IHTMLButtonElementEvents2.onkeydown(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnKeyDown(pEvtObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Key-up is forwarded like key-down, and nothing the handler does can cancel it.
		/// </summary>
		void IHTMLButtonElementEvents2.onkeyup(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Unlike key-down and key-up, key-press is cancelable, because OnKeyPress receives an args
		/// object whose Cancel decides the return value.
		/// </summary>
		bool IHTMLButtonElementEvents2.onkeypress(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnKeyPress(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Mouse-down is a void notification: handler errors go to the module and the event object
		/// is released afterwards.
		/// </summary>
		void IHTMLButtonElementEvents2.onmousedown(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Forwards mouse-move notifications to OnMouseMove under the lock; handler exceptions are
		/// reported through module.DoError.
		/// </summary>
		void IHTMLButtonElementEvents2.onmousemove(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseMove(pEvtObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}			
			}
		}

		/// <summary>
		/// Mouse-up is forwarded as a plain notification with the usual error reporting and
		/// release.
		/// </summary>
		void IHTMLButtonElementEvents2.onmouseup(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Mouse-out is forwarded with no way to cancel it from the handler.
		/// </summary>
		void IHTMLButtonElementEvents2.onmouseout(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Mouse-over mirrors mouse-out: a void forward, errors reported, event object released.
		/// </summary>
		void IHTMLButtonElementEvents2.onmouseover(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Before-update is cancelable, while its partner onafterupdate below returns nothing.
		/// </summary>
		bool IHTMLButtonElementEvents2.onbeforeupdate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeUpdate(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// After-update is a plain notification, so its handler has no Cancel flag to set.
		/// </summary>
		void IHTMLButtonElementEvents2.onafterupdate(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Row-exit is cancelable, whereas the matching row-enter event below is not.
		/// </summary>
		bool IHTMLButtonElementEvents2.onrowexit(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnRowExit(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Row-enter is forwarded without an args object, so the handler only observes it.
		/// </summary>
		void IHTMLButtonElementEvents2.onrowenter(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Drag-start is cancelable: setting Cancel in OnDragStart makes this return false.
		/// </summary>
		bool IHTMLButtonElementEvents2.ondragstart(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnDragStart(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Select-start uses the cancelable pattern; an exception in OnSelectStart also yields
		/// false.
		/// </summary>
		bool IHTMLButtonElementEvents2.onselectstart(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnSelectStart(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Error-update is cancelable like the other before-style data events above.
		/// </summary>
		bool IHTMLButtonElementEvents2.onerrorupdate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnErrorUpdate(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Context-menu is cancelable, so the return value is !ea.Cancel taken after OnContextMenu
		/// has run.
		/// </summary>
		bool IHTMLButtonElementEvents2.oncontextmenu(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnContextMenu(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Rows-delete is a void data notification with the standard error and release handling.
		/// </summary>
		void IHTMLButtonElementEvents2.onrowsdelete(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Rows-inserted is forwarded the same way as rows-delete.
		/// </summary>
		void IHTMLButtonElementEvents2.onrowsinserted(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Cell-change is a void notification; the handler cannot veto it through this sink.
		/// </summary>
		void IHTMLButtonElementEvents2.oncellchange(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Property-change is forwarded without an args object, and errors go to module.DoError.
		/// </summary>
		void IHTMLButtonElementEvents2.onpropertychange(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Dataset-changed is a plain notification forwarded to OnDatasetChanged.
		/// </summary>
		void IHTMLButtonElementEvents2.ondatasetchanged(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Data-available is a plain notification forwarded to OnDataAvailable.
		/// </summary>
		void IHTMLButtonElementEvents2.ondataavailable(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Dataset-complete is the last of the void data notifications, handled the same way.
		/// </summary>
		void IHTMLButtonElementEvents2.ondatasetcomplete(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Control-select is cancelable, so the handler's Cancel flag decides the bool returned to
		/// the caller.
		/// </summary>
		bool IHTMLButtonElementEvents2.oncontrolselect(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnControlSelect(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Mouse-wheel is cancelable, unlike the other mouse notifications above, which return
		/// void.
		/// </summary>
		bool IHTMLButtonElementEvents2.onmousewheel(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnMouseWheel(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Focus-in is a void notification; see focus-out below for its pair.
		/// </summary>
		void IHTMLButtonElementEvents2.onfocusin(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Focus-out is forwarded like focus-in with the standard error and release handling.
		/// </summary>
		void IHTMLButtonElementEvents2.onfocusout(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Activate is a void notification; its cancelable counterpart is onbeforeactivate.
		/// </summary>
		void IHTMLButtonElementEvents2.onactivate(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Deactivate is a void notification; its cancelable counterpart is onbeforedeactivate.
		/// </summary>
		void IHTMLButtonElementEvents2.ondeactivate(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Before-activate is cancelable, so Cancel set in OnBeforeActivate makes this return
		/// false.
		/// </summary>
		bool IHTMLButtonElementEvents2.onbeforeactivate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeActivate(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Before-deactivate uses the same cancelable pattern as before-activate.
		/// </summary>
		bool IHTMLButtonElementEvents2.onbeforedeactivate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeDeactivate(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Filter-change is a plain notification forwarded to OnFilterChange.
		/// </summary>
		void IHTMLButtonElementEvents2.onfilterchange(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Lose-capture is a plain notification forwarded to OnLoseCapture.
		/// </summary>
		void IHTMLButtonElementEvents2.onlosecapture(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Scroll is forwarded without an args object, so it cannot be cancelled here.
		/// </summary>
		void IHTMLButtonElementEvents2.onscroll(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Focus is a void notification paired with onblur below.
		/// </summary>
		void IHTMLButtonElementEvents2.onfocus(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Blur is forwarded like focus, with errors reported and the event object released.
		/// </summary>
		void IHTMLButtonElementEvents2.onblur(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Resize is a void notification, while onresizestart further down is cancelable.
		/// </summary>
		void IHTMLButtonElementEvents2.onresize(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Drag is cancelable and shares the drag family's pattern: start, drag, enter, over and
		/// drop return bool, while end and leave return void.
		/// </summary>
		bool IHTMLButtonElementEvents2.ondrag(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnDrag(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Drag-end returns void, so a handler cannot cancel it.
		/// </summary>
		void IHTMLButtonElementEvents2.ondragend(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Drag-enter is cancelable, with the result taken from ea.Cancel after OnDragEnter runs.
		/// </summary>
		bool IHTMLButtonElementEvents2.ondragenter(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnDragEnter(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Drag-over is cancelable in the same way as drag-enter.
		/// </summary>
		bool IHTMLButtonElementEvents2.ondragover(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnDragOver(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Drag-leave returns void and is only forwarded.
		/// </summary>
		void IHTMLButtonElementEvents2.ondragleave(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Drop is cancelable: a handler that sets Cancel makes this return false, and so does a
		/// handler that throws.
		/// </summary>
		bool IHTMLButtonElementEvents2.ondrop(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnDrop(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Before-cut is cancelable, and so is cut itself below; each has its own args object.
		/// </summary>
		bool IHTMLButtonElementEvents2.onbeforecut(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeCut(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Cut is cancelable, separately from before-cut, so a handler can veto either step.
		/// </summary>
		bool IHTMLButtonElementEvents2.oncut(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnCut(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Before-copy uses the cancelable pattern, like the cut pair above.
		/// </summary>
		bool IHTMLButtonElementEvents2.onbeforecopy(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeCopy(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Copy is cancelable, and its result is !ea.Cancel taken after OnCopy runs.
		/// </summary>
		bool IHTMLButtonElementEvents2.oncopy(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnCopy(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Before-paste is cancelable; an exception in OnBeforePaste also returns false.
		/// </summary>
		bool IHTMLButtonElementEvents2.onbeforepaste(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnBeforePaste(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Paste is cancelable and completes the three clipboard pairs, all six of which return
		/// bool.
		/// </summary>
		bool IHTMLButtonElementEvents2.onpaste(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnPaste(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Ready-state-change is a plain notification forwarded to OnReadyStateChange.
		/// </summary>
		void IHTMLButtonElementEvents2.onreadystatechange(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Layout-complete is a plain notification forwarded to OnLayoutComplete.
		/// </summary>
		void IHTMLButtonElementEvents2.onlayoutcomplete(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Page is a plain notification forwarded to OnPage.
		/// </summary>
		void IHTMLButtonElementEvents2.onpage(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Mouse-enter is a void notification, unlike mouse-wheel, which is cancelable.
		/// </summary>
		void IHTMLButtonElementEvents2.onmouseenter(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Mouse-leave is forwarded like mouse-enter, with errors reported and the event object
		/// released.
		/// </summary>
		void IHTMLButtonElementEvents2.onmouseleave(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Move is a void notification that sits between the cancelable move-start and the void
		/// move-end.
		/// </summary>
		void IHTMLButtonElementEvents2.onmove(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Move-start is cancelable, and the flag the handler sets becomes the bool result.
		/// </summary>
		bool IHTMLButtonElementEvents2.onmovestart(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnMoveStart(pEvtObj, ea);
					// Worked case: OnMoveStart leaves Cancel false, so this returns true; if it
					// sets Cancel true, this returns false.
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				return false;
			}
		}

		/// <summary>
		/// Move-end is a void notification and ends the move sequence.
		/// </summary>
		void IHTMLButtonElementEvents2.onmoveend(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Resize-start is cancelable, while resize and resize-end only notify.
		/// </summary>
		bool IHTMLButtonElementEvents2.onresizestart(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs ea = new OBDELIXCancelEventArgs();
					wrapper.OnResizeStart(pEvtObj, ea);
					return !ea.Cancel;
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
				}
				finally
				{
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}

				// As in every cancelable method here, false is returned when the handler threw.
				return false;
			}
		}

		/// <summary>
		/// Resize-end is the last void notification in the interface and follows the same error and
		/// release handling.
		/// </summary>
		void IHTMLButtonElementEvents2.onresizeend(object pEvtObj)
		{
			lock (this)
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
					if (null != pEvtObj)
						Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}
		#endregion

	}
	#endregion
}
