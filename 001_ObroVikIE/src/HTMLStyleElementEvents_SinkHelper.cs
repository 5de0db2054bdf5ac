/*
 * Receives HTML events raised on a style element through the IHTMLStyleElementEvents2 COM
 * interface and passes each one to the matching handler on the wrapper held by the base class.
 * Each handler follows the same three steps. It calls the wrapper, and it sends any exception to
 * the module's DoError, wrapped by ADXIEExternalException.Wrap, instead of letting it reach the
 * COM caller. It then releases the event object in a finally block. Handlers declared as bool
 * create an OBDELIXCancelEventArgs, pass it along with the event object, and return the negation
 * of its Cancel flag; void handlers pass only the event object. GetGuid gives the base class the
 * identifier of the implemented event interface.
 */
using System;
using System.Drawing.Design;
using System.Runtime.InteropServices;

using Microsoft.Win32;
using ObroVik.IE;

namespace ObroVik.IE {
		/// <summary>
		/// With ClassInterfaceType.None no class interface is generated, so COM clients reach this
		/// object only through the interfaces it implements, such as IHTMLStyleElementEvents2.
		/// </summary>
		[ClassInterface(ClassInterfaceType.None)]
		internal class HTMLStyleElementEvents_SinkHelper: ADXIEHTMLEvents_BaseLogic , IHTMLStyleElementEvents2{
			/// <summary>
			/// Keeps no state of its own: module and wrapper go to the base constructor, and the
			/// handlers below read them as inherited members named module and wrapper. The body is
			/// a lone empty statement.
			/// </summary>
			internal HTMLStyleElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper):base(module, wrapper){;}
			/// <summary>
			/// typeof(...).GUID reads the identifier declared on the interface type, and the "D"
			/// format renders it as 32 hex digits in hyphen-separated groups of 8-4-4-4-12.
			/// </summary>
			internal override string GetGuid() { return typeof(IHTMLStyleElementEvents2).GUID.ToString("D");}

		#region IHTMLStyleElementEvents2 Members

		/// <summary>
		/// First of the cancelable handlers, which all share this shape: fresh args, wrapper call,
		/// negated Cancel as the result, error routing, then release of the event object.
		/// </summary>
		bool IHTMLStyleElementEvents2.onhelp(object pEvtObj)
		{
			// The try keeps exceptions from the wrapper's handlers from crossing back into the COM
			// caller.
			try
			{
				// A new args object per call stops a Cancel set during one event from carrying
				// into the next.
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				// The wrapper gets the raw event object, which is released as soon as this method
				// finishes, so the wrapper must not hold it for later use.
				wrapper.OnHelp(pEvtObj, eventArgs);
				// If the handler leaves Cancel true, this returns false; if Cancel is false, it
				// returns true. The finally block runs after this value is computed and before the
				// caller receives it.
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				// DoError receives this sink as the source and the wrapped exception; nothing is
				// rethrown, so the COM caller sees a normal return.
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				// ReleaseComObject decrements the runtime callable wrapper's reference count for
				// the event object. The null check skips the call when no event object was
				// supplied. This runs on the success path and the error path alike.
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			// Reached only after the catch block ran, so a failed handler returns false, the same
			// value a cancel produces.
			return false;
		}

		/// <summary>
		/// Click events go to OnClick; a Cancel set there makes this return false.
		/// </summary>
		bool IHTMLStyleElementEvents2.onclick(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnClick(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Double clicks go to OnDblClick using the same cancel pattern.
		/// </summary>
		bool IHTMLStyleElementEvents2.ondblclick(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnDblClick(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Key presses go to OnKeyPress and can be cancelled, unlike key down and key up below.
		/// </summary>
		bool IHTMLStyleElementEvents2.onkeypress(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnKeyPress(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// First of the void handlers: no args object is created and nothing is reported back, but
		/// errors still go to DoError and the event object is still released.
		/// </summary>
		void IHTMLStyleElementEvents2.onkeydown(object pEvtObj)
		{
			try
			{
				wrapper.OnKeyDown(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Key up goes to OnKeyUp with no cancel option.
		/// </summary>
		void IHTMLStyleElementEvents2.onkeyup(object pEvtObj)
		{
			try
			{
				wrapper.OnKeyUp(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Mouse out and mouse over, below, each forward only the event object.
		/// </summary>
		void IHTMLStyleElementEvents2.onmouseout(object pEvtObj)
		{
			try
			{
				wrapper.OnMouseOut(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.onmouseover(object pEvtObj)
		{
			try
			{
				wrapper.OnMouseOver(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Mouse move fires often; each call still creates and releases its own event object
		/// reference.
		/// </summary>
		void IHTMLStyleElementEvents2.onmousemove(object pEvtObj)
		{
			try
			{
				wrapper.OnMouseMove(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Mouse down and mouse up, below, forward to OnMouseDown and OnMouseUp with no result.
		/// </summary>
		void IHTMLStyleElementEvents2.onmousedown(object pEvtObj)
		{
			try
			{
				wrapper.OnMouseDown(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.onmouseup(object pEvtObj)
		{
			try
			{
				wrapper.OnMouseUp(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Start of a selection goes to OnSelectStart; returning false through Cancel or an error
		/// is the only way this sink reports refusal.
		/// </summary>
		bool IHTMLStyleElementEvents2.onselectstart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnSelectStart(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Filter changes go to OnFilterChange with no cancel option.
		/// </summary>
		void IHTMLStyleElementEvents2.onfilterchange(object pEvtObj)
		{
			try
			{
				wrapper.OnFilterChange(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Start of a drag goes to OnDragStart; Cancel true yields false.
		/// </summary>
		bool IHTMLStyleElementEvents2.ondragstart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnDragStart(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// OnBeforeUpdate can cancel, while the matching after-update handler below cannot.
		/// </summary>
		bool IHTMLStyleElementEvents2.onbeforeupdate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnBeforeUpdate(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// After-update is void, so the wrapper has no way to return a result.
		/// </summary>
		void IHTMLStyleElementEvents2.onafterupdate(object pEvtObj)
		{
			try
			{
				wrapper.OnAfterUpdate(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// OnErrorUpdate gets a cancel args object like the other bool handlers.
		/// </summary>
		bool IHTMLStyleElementEvents2.onerrorupdate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnErrorUpdate(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Row exit can be cancelled; row enter, below, cannot.
		/// </summary>
		bool IHTMLStyleElementEvents2.onrowexit(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnRowExit(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Row enter goes to OnRowEnter with only the event object.
		/// </summary>
		void IHTMLStyleElementEvents2.onrowenter(object pEvtObj)
		{
			try
			{
				wrapper.OnRowEnter(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// The three dataset handlers here and below are void and forward only the event object.
		/// </summary>
		void IHTMLStyleElementEvents2.ondatasetchanged(object pEvtObj)
		{
			try
			{
				wrapper.OnDatasetChanged(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.ondataavailable(object pEvtObj)
		{
			try
			{
				wrapper.OnDataAvailable(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.ondatasetcomplete(object pEvtObj)
		{
			try
			{
				wrapper.OnDatasetComplete(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Loss of mouse capture goes to OnLoseCapture.
		/// </summary>
		void IHTMLStyleElementEvents2.onlosecapture(object pEvtObj)
		{
			try
			{
				wrapper.OnLoseCapture(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Property changes go to OnPropertyChange; the event object is released right after the
		/// call, so any data needed later must be copied out inside the handler.
		/// </summary>
		void IHTMLStyleElementEvents2.onpropertychange(object pEvtObj)
		{
			try
			{
				wrapper.OnPropertyChange(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Scroll, focus, blur and resize, below, follow the void pattern.
		/// </summary>
		void IHTMLStyleElementEvents2.onscroll(object pEvtObj)
		{
			try
			{
				wrapper.OnScroll(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.onfocus(object pEvtObj)
		{
			try
			{
				wrapper.OnFocus(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.onblur(object pEvtObj)
		{
			try
			{
				wrapper.OnBlur(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.onresize(object pEvtObj)
		{
			try
			{
				wrapper.OnResize(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Ongoing drag events go to OnDrag, which can cancel through the args object.
		/// </summary>
		bool IHTMLStyleElementEvents2.ondrag(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnDrag(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// End of a drag goes to OnDragEnd and reports nothing back.
		/// </summary>
		void IHTMLStyleElementEvents2.ondragend(object pEvtObj)
		{
			try
			{
				wrapper.OnDragEnd(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// OnDragEnter and OnDragOver, below, each get their own args object, so cancelling one
		/// does not affect the other.
		/// </summary>
		bool IHTMLStyleElementEvents2.ondragenter(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnDragEnter(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLStyleElementEvents2.ondragover(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnDragOver(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Drag leave is void, unlike enter and over.
		/// </summary>
		void IHTMLStyleElementEvents2.ondragleave(object pEvtObj)
		{
			try
			{
				wrapper.OnDragLeave(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Drop can be cancelled through OnDrop's args.
		/// </summary>
		bool IHTMLStyleElementEvents2.ondrop(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnDrop(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// The before-cut, cut, before-copy, copy, before-paste and paste handlers below all use
		/// the cancel pattern: Cancel true gives false.
		/// </summary>
		bool IHTMLStyleElementEvents2.onbeforecut(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnBeforeCut(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLStyleElementEvents2.oncut(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnCut(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLStyleElementEvents2.onbeforecopy(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnBeforeCopy(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLStyleElementEvents2.oncopy(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnCopy(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLStyleElementEvents2.onbeforepaste(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnBeforePaste(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLStyleElementEvents2.onpaste(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnPaste(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Context menu requests go to OnContextMenu; Cancel true yields false.
		/// </summary>
		bool IHTMLStyleElementEvents2.oncontextmenu(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnContextMenu(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Row deletion, row insertion and cell change, below, are void notifications.
		/// </summary>
		void IHTMLStyleElementEvents2.onrowsdelete(object pEvtObj)
		{
			try
			{
				wrapper.OnRowsDelete(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.onrowsinserted(object pEvtObj)
		{
			try
			{
				wrapper.OnRowsInserted(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.oncellchange(object pEvtObj)
		{
			try
			{
				wrapper.OnCellChange(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Ready-state changes go to OnReadyStateChange.
		/// </summary>
		void IHTMLStyleElementEvents2.onreadystatechange(object pEvtObj)
		{
			try
			{
				wrapper.OnReadyStateChange(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Layout complete and page events, below, forward only the event object.
		/// </summary>
		void IHTMLStyleElementEvents2.onlayoutcomplete(object pEvtObj)
		{
			try
			{
				wrapper.OnLayoutComplete(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.onpage(object pEvtObj)
		{
			try
			{
				wrapper.OnPage(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Mouse enter and leave go to OnMouseEnter and OnMouseLeave without a result.
		/// </summary>
		void IHTMLStyleElementEvents2.onmouseenter(object pEvtObj)
		{
			try
			{
				wrapper.OnMouseEnter(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.onmouseleave(object pEvtObj)
		{
			try
			{
				wrapper.OnMouseLeave(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Activate and deactivate are void, while the before-activation pair below can cancel.
		/// </summary>
		void IHTMLStyleElementEvents2.onactivate(object pEvtObj)
		{
			try
			{
				wrapper.OnActivate(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.ondeactivate(object pEvtObj)
		{
			try
			{
				wrapper.OnDeactivate(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// OnBeforeDeactivate gets cancel args; an exception also makes this return false.
		/// </summary>
		bool IHTMLStyleElementEvents2.onbeforedeactivate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnBeforeDeactivate(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// OnBeforeActivate uses the same cancel pattern as before-deactivate.
		/// </summary>
		bool IHTMLStyleElementEvents2.onbeforeactivate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnBeforeActivate(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Focus in and out, below, forward only the event object.
		/// </summary>
		void IHTMLStyleElementEvents2.onfocusin(object pEvtObj)
		{
			try
			{
				wrapper.OnFocusIn(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLStyleElementEvents2.onfocusout(object pEvtObj)
		{
			try
			{
				wrapper.OnFocusOut(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Move is void, while move start, below, can cancel.
		/// </summary>
		void IHTMLStyleElementEvents2.onmove(object pEvtObj)
		{
			try
			{
				wrapper.OnMove(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Control selection goes to OnControlSelect; Cancel true yields false.
		/// </summary>
		bool IHTMLStyleElementEvents2.oncontrolselect(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnControlSelect(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Move start goes to OnMoveStart with cancel args.
		/// </summary>
		bool IHTMLStyleElementEvents2.onmovestart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnMoveStart(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Move end has no result.
		/// </summary>
		void IHTMLStyleElementEvents2.onmoveend(object pEvtObj)
		{
			try
			{
				wrapper.OnMoveEnd(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Resize start can cancel; resize end, below, cannot.
		/// </summary>
		bool IHTMLStyleElementEvents2.onresizestart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnResizeStart(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLStyleElementEvents2.onresizeend(object pEvtObj)
		{
			try
			{
				wrapper.OnResizeEnd(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Wheel events go to OnMouseWheel with cancel args; a thrown exception also gives false.
		/// </summary>
		bool IHTMLStyleElementEvents2.onmousewheel(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs =new OBDELIXCancelEventArgs();
				wrapper.OnMouseWheel(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Load goes to OnLoad with only the event object.
		/// </summary>
		void IHTMLStyleElementEvents2.onload(object pEvtObj)
		{
			try
			{
				wrapper.OnLoad(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// The interface method onerror forwards to the wrapper's OnElementError, not to a method
		/// named OnError; renaming either side must keep this pairing.
		/// </summary>
		void IHTMLStyleElementEvents2.onerror(object pEvtObj)
		{
			try
			{
				wrapper.OnElementError(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally 
			{
				if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}

		#endregion
	}
}
