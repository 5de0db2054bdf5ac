/*
 * Receives the MSHTML text-container event callbacks through the IHTMLTextContainerEvents2
 * interface and passes each one to the matching handler on the ADXIEHTMLEvents wrapper. It uses
 * the module and wrapper references that the base class keeps from the constructor. Every callback
 * has the same shape: it calls the wrapper inside try, hands any exception to module.DoError
 * instead of letting it escape, and releases the incoming event object's COM reference in finally.
 * Callbacks whose interface signature returns bool first build a cancel-args object for the
 * wrapper and turn its Cancel flag into the return value; void callbacks pass only the event
 * object. GetGuid gives the base class the interface's IID as a string.
 */
using System;
using System.Runtime.InteropServices;
using ObroVik.MSO;
using SHDocVw;
using mshtml;

namespace ObroVik.IE
{
	#region HTMLTextContainerEvents_SinkHelper 

	// Summary:
	//     Sink class that implements the IHTMLTextContainerEvents2
	//     interface
	[ClassInterface(ClassInterfaceType.None)]
	internal class HTMLTextContainerEvents_SinkHelper 
		: ADXIEHTMLEvents_BaseLogic, IHTMLTextContainerEvents2
	{
		// Summary:
		//     Initializes a new instance of the
		//     ObroVik.IE.HTMLTextContainerEvents_SinkHelper class
		//
		// Parameters:
		//   module:
		//     Internet Explorer Module that holds the add-in
		//
		//   wrapper:
		//     ObroVik.IE.ADXIEHTMLEvents class which wraps this
		//     class
		internal HTMLTextContainerEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) 
			: base(module, wrapper)
		{
		}
		// Summary:
		//     Gets the GUID related to this class
		//
		// Returns:
		//     A string representing the GUID related to this class
		internal override string GetGuid()
		{
			// Format "D" gives the 32 hex digits in hyphenated 8-4-4-4-12 groups with no braces,
			// so any comparison against this string has to use that same form and not the braced
			// "B" form.
			return typeof(IHTMLTextContainerEvents2).GUID.ToString("D");
		}

		#region IHTMLTextContainerEvents2 Members

		/// <summary>
		/// These are explicit interface implementations, so they can be reached only through an
		/// IHTMLTextContainerEvents2 reference, which is how COM calls them, and never as ordinary
		/// members of the class. The bool result goes back to MSHTML as the event's return value,
		/// where false stands for a cancelled event.
		/// </summary>
		bool IHTMLTextContainerEvents2.onhelp(object pEvtObj)
		{
			try
			{				
				// A new args object is built for every event, so a Cancel set during one event
				// cannot carry over into the next callback.
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				// Whatever the wrapper leaves in e.Cancel when this call returns decides the
				// result. Setting it later, after this method has returned, has no effect.
				wrapper.OnHelp(pEvtObj, e);
				// The value is inverted because Cancel and the MSHTML return value point opposite
				// ways. Cancel == true yields false, which suppresses the default action; Cancel
				// == false yields true, which lets the default action go ahead.
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				// Exceptions from the wrapper or its handlers are wrapped and reported through the
				// module, not rethrown, so none of them propagates back across the COM boundary
				// into the browser's event dispatch.
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				// This runs on both the normal and the exception path, after the return value has
				// been computed. The null test is needed because Marshal.ReleaseComObject throws
				// on a null argument. Once the reference is released, the runtime callable wrapper
				// may no longer be usable, so handlers must read what they need from pEvtObj
				// before returning and must not store it.
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			// Reached only when an exception was caught. Returning false here means a failing
			// handler suppresses the default action even if it never set Cancel: a handler that
			// leaves Cancel false and then throws still yields false.
			return false;
		}

		bool IHTMLTextContainerEvents2.onclick(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				// OnClick receives the same args instance that is read on the next statement, so a
				// handler has to make its cancel decision synchronously, before it returns.
				wrapper.OnClick(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Cancelable like onclick. Each callback gets its own args object, so cancelling a click
		/// does not cancel a double-click that follows it.
		/// </summary>
		bool IHTMLTextContainerEvents2.ondblclick(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnDblClick(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Of the three keyboard callbacks, only this one returns bool. Keypress is therefore the
		/// only key event a handler can suppress through this sink; onkeydown and onkeyup below
		/// only notify.
		/// </summary>
		bool IHTMLTextContainerEvents2.onkeypress(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnKeyPress(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// The interface declares this callback void, so no args object is created and the wrapper
		/// receives only the event object. Nothing a handler does here feeds a result back to
		/// MSHTML.
		/// </summary>
		void IHTMLTextContainerEvents2.onkeydown(object pEvtObj)
		{
			try
			{				
				wrapper.OnKeyDown(pEvtObj);
			}
			catch (Exception Exc)
			{
				// Without this catch, a handler error would escape the void callback into COM.
				// Here it is only reported, and the finally block still releases pEvtObj.
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onkeyup(object pEvtObj)
		{
			try
			{				
				// Same void shape as onkeydown; the only difference is which wrapper handler is
				// called.
				wrapper.OnKeyUp(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// The pointer-movement callbacks, from here through onmouseup, are all void. Handlers can
		/// observe pointer activity but cannot cancel it through a return value.
		/// </summary>
		void IHTMLTextContainerEvents2.onmouseout(object pEvtObj)
		{
			try
			{				
				wrapper.OnMouseOut(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onmouseover(object pEvtObj)
		{
			try
			{				
				wrapper.OnMouseOver(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onmousemove(object pEvtObj)
		{
			try
			{				
				// This callback can fire many times in a row. Each call costs one wrapper dispatch
				// and one ReleaseComObject on its own event object.
				wrapper.OnMouseMove(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onmousedown(object pEvtObj)
		{
			try
			{				
				wrapper.OnMouseDown(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onmouseup(object pEvtObj)
		{
			try
			{				
				wrapper.OnMouseUp(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancelable: returning false stops a selection from starting. It pairs with the void
		/// onselect near the end of the class.
		/// </summary>
		bool IHTMLTextContainerEvents2.onselectstart(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnSelectStart(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.onfilterchange(object pEvtObj)
		{
			try
			{				
				// Void; the filter change is only reported to the wrapper.
				wrapper.OnFilterChange(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Starts the source side of a drag. ondragstart and ondrag are cancelable but ondragend is
		/// not, so a drag can only be stopped from one of the first two.
		/// </summary>
		bool IHTMLTextContainerEvents2.ondragstart(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnDragStart(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Data-binding pair: onbeforeupdate can veto an update through Cancel, while onafterupdate
		/// below is void and only reports it.
		/// </summary>
		bool IHTMLTextContainerEvents2.onbeforeupdate(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeUpdate(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.onafterupdate(object pEvtObj)
		{
			try
			{				
				wrapper.OnAfterUpdate(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLTextContainerEvents2.onerrorupdate(object pEvtObj)
		{
			try
			{				
				// Also cancelable, and it follows the same !Cancel rule; an exception in the
				// handler makes it return false.
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnErrorUpdate(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.onrowexit(object pEvtObj)
		{
			try
			{				
				// Cancelable, unlike its counterpart onrowenter below, which is void.
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnRowExit(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.onrowenter(object pEvtObj)
		{
			try
			{				
				wrapper.OnRowEnter(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.ondatasetchanged(object pEvtObj)
		{
			try
			{				
				// The dataset callbacks, ondatasetchanged, ondataavailable and ondatasetcomplete,
				// are void and pass only the event object.
				wrapper.OnDatasetChanged(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.ondataavailable(object pEvtObj)
		{
			try
			{				
				wrapper.OnDataAvailable(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.ondatasetcomplete(object pEvtObj)
		{
			try
			{				
				wrapper.OnDatasetComplete(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onlosecapture(object pEvtObj)
		{
			try
			{				
				// Void; the capture loss is reported and the event object is released as usual.
				wrapper.OnLoseCapture(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onpropertychange(object pEvtObj)
		{
			try
			{				
				// Each call releases its own event object in finally, so a handler reacting to a
				// property change must not keep pEvtObj for use in a later callback.
				wrapper.OnPropertyChange(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onscroll(object pEvtObj)
		{
			try
			{				
				wrapper.OnScroll(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onfocus(object pEvtObj)
		{
			try
			{				
				// onfocus and onblur here, and onfocusin and onfocusout further down, are all
				// void, so no focus notification can be refused through this sink. Only
				// onbeforeactivate and onbeforedeactivate carry a cancel result.
				wrapper.OnFocus(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onblur(object pEvtObj)
		{
			try
			{				
				wrapper.OnBlur(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onresize(object pEvtObj)
		{
			try
			{				
				// Void. Of the resize callbacks, only onresizestart further down returns a value
				// that can stop a resize.
				wrapper.OnResize(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLTextContainerEvents2.ondrag(object pEvtObj)
		{
			try
			{				
				// Cancelable while the drag is in progress: if a handler sets Cancel during any
				// single call, that call returns false.
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnDrag(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.ondragend(object pEvtObj)
		{
			try
			{				
				// Void, so by the time the drag ends nothing can be refused through this callback.
				wrapper.OnDragEnd(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLTextContainerEvents2.ondragenter(object pEvtObj)
		{
			try
			{				
				// ondragenter and ondragover are the cancelable drop-target callbacks, and
				// ondragleave is void. The bool return is how the target's answer to the dragged
				// data reaches MSHTML.
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnDragEnter(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.ondragover(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnDragOver(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.ondragleave(object pEvtObj)
		{
			try
			{				
				wrapper.OnDragLeave(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLTextContainerEvents2.ondrop(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				// Cancelable; the last step of the target-side drag sequence.
				wrapper.OnDrop(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.onbeforecut(object pEvtObj)
		{
			try
			{				
				// The clipboard callbacks come in before/after pairs for cut, copy and paste, and
				// all six are cancelable here. Each builds its own args object, so cancelling the
				// "before" call does not mark the matching "after" call as cancelled.
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeCut(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.oncut(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnCut(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.onbeforecopy(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeCopy(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.oncopy(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnCopy(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.onbeforepaste(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnBeforePaste(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.onpaste(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				// Same shape as onbeforepaste; the handler decides through its own args object.
				wrapper.OnPaste(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.oncontextmenu(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				// Cancelable: returning false is how a handler suppresses the browser's own
				// context menu.
				wrapper.OnContextMenu(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.onrowsdelete(object pEvtObj)
		{
			try
			{				
				// The row and cell callbacks, onrowsdelete, onrowsinserted and oncellchange, are
				// void notifications.
				wrapper.OnRowsDelete(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onrowsinserted(object pEvtObj)
		{
			try
			{				
				wrapper.OnRowsInserted(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.oncellchange(object pEvtObj)
		{
			try
			{				
				wrapper.OnCellChange(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onreadystatechange(object pEvtObj)
		{
			try
			{				
				// Void; the ready-state change is passed on with only the event object.
				wrapper.OnReadyStateChange(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onlayoutcomplete(object pEvtObj)
		{
			try
			{				
				wrapper.OnLayoutComplete(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onpage(object pEvtObj)
		{
			try
			{				
				// Void; the event object is released right after the wrapper returns.
				wrapper.OnPage(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onmouseenter(object pEvtObj)
		{
			try
			{				
				// onmouseenter and onmouseleave are void, like onmouseover and onmouseout earlier.
				wrapper.OnMouseEnter(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onmouseleave(object pEvtObj)
		{
			try
			{				
				wrapper.OnMouseLeave(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onactivate(object pEvtObj)
		{
			try
			{				
				// Void. Activation can only be refused earlier, through the cancelable
				// onbeforeactivate.
				wrapper.OnActivate(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.ondeactivate(object pEvtObj)
		{
			try
			{				
				wrapper.OnDeactivate(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLTextContainerEvents2.onbeforedeactivate(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				// Cancelable. It comes before onbeforeactivate in this class, but the order here
				// has no effect, because calls are routed through the interface's own member
				// definitions and not through source order.
				wrapper.OnBeforeDeactivate(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.onbeforeactivate(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeActivate(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.onfocusin(object pEvtObj)
		{
			try
			{				
				wrapper.OnFocusIn(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onfocusout(object pEvtObj)
		{
			try
			{				
				wrapper.OnFocusOut(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onmove(object pEvtObj)
		{
			try
			{				
				// onmovestart is the only cancelable move callback; onmove and onmoveend are void.
				wrapper.OnMove(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLTextContainerEvents2.oncontrolselect(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				// Cancelable; a new args object is built for each call, as in the other bool
				// callbacks.
				wrapper.OnControlSelect(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLTextContainerEvents2.onmovestart(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				wrapper.OnMoveStart(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.onmoveend(object pEvtObj)
		{
			try
			{				
				wrapper.OnMoveEnd(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLTextContainerEvents2.onresizestart(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				// The only resize callback whose result can stop the operation; onresize and
				// onresizeend only notify.
				wrapper.OnResizeStart(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.onresizeend(object pEvtObj)
		{
			try
			{				
				wrapper.OnResizeEnd(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLTextContainerEvents2.onmousewheel(object pEvtObj)
		{
			try
			{				
				OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
				// Unlike the pointer-movement callbacks, wheel events are cancelable here.
				wrapper.OnMouseWheel(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLTextContainerEvents2.onchange(object pEvtObj)
		{
			try
			{				
				// Passes the event to the wrapper's OnChanged, whose name differs from the
				// interface member's, so a search of the wrapper for OnChange would not find this
				// path.
				wrapper.OnChanged(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLTextContainerEvents2.onselect(object pEvtObj)
		{
			try
			{				
				// Void counterpart to onselectstart. Any veto of a selection has to come from that
				// earlier cancelable callback.
				wrapper.OnSelect(pEvtObj);
			}
			catch (Exception Exc)
			{
				module.DoError(this, ADXIEExternalException.Wrap(Exc));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		#endregion
	}

	#endregion
}
