/*
 * Receives the COM events of a marquee element and forwards each one to the matching method on the
 * wrapper held by the base class. Every handler follows one pattern: it calls the wrapper inside
 * try, wraps any exception and reports it to the module through DoError, and in finally releases
 * the runtime callable wrapper of the event object it was given. Handlers whose interface method
 * returns bool create a fresh cancel-args object for each call, let the wrapper set Cancel, and
 * return its negation, so the wrapper's decision becomes the event's result. Void handlers only
 * notify the wrapper.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObroVik.IE
{
	#region HTMLMarqueeElement
	/// <summary>
	/// With ClassInterfaceType.None no class interface is generated, so COM callers reach this
	/// object only through the interfaces it implements, such as the marquee event interface below.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	internal class HTMLMarqueeElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLMarqueeElementEvents2
	{

		/// <summary>
		/// Keeps no state of its own. The module that receives error reports and the wrapper that
		/// receives forwarded events both go to the base constructor. Every handler below
		/// dereferences both as inherited members, so both must be set before any event arrives.
		/// </summary>
		internal HTMLMarqueeElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper) {}
		/// <summary>
		/// Returns the interface ID the runtime reports for the event interface implemented here.
		/// The "D" format gives 32 hex digits in five hyphen-separated groups with no braces, so
		/// any string compared against this result must use the same layout.
		/// </summary>
		internal override string GetGuid()
		{
			return typeof(IHTMLMarqueeElementEvents2).GUID.ToString("D");
		}
		#region IHTMLMarqueeElementEvents2 Members

		/// <summary>
		/// Template for every bool handler below. A new args object is made for each event, so a
		/// Cancel set during one event never carries into the next. If the wrapper leaves Cancel
		/// false, the method returns true; if it sets Cancel to true, the method returns false.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onhelp(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnHelp(pEvtObj, clArgs);
				// The negation is evaluated before the finally block runs, so the returned value
				// holds the wrapper's decision even though the event object is released
				// afterwards.
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				// Any exception from the wrapper, including one thrown by a subscriber behind it,
				// is wrapped and passed to the module rather than rethrown, so it does not
				// propagate out of this method to the COM caller.
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				// Runs on both the success and failure paths, after the wrapper call has returned.
				// The wrapper and anything it calls must finish using pEvtObj during the call,
				// because the wrapper's reference count is decremented here. The null check skips
				// the release when no event object was passed.
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			// Reached only through the catch path, since the try block returns on success. A
			// failed handler therefore yields false, the same result as a cancelled event.
			return false;
		}

		/// <summary>
		/// Worked case: a subscriber that sets Cancel = true makes this return !true, which is
		/// false. An args object left untouched returns !false, which is true.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onclick(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnClick(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Same cancel pattern as onclick. The double-click has its own args object, independent of
		/// any click handled before it.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.ondblclick(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDblClick(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Key press is the only keyboard event here whose outcome the wrapper can change through
		/// Cancel. onkeydown and onkeyup below are void in the interface.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onkeypress(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnKeyPress(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Void handlers have no result to report, so the wrapper receives only the event object.
		/// If it throws, there is nothing to return: the error goes to the module and the event
		/// object is still released.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onkeydown(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Notification only, like onkeydown. The release in finally happens whether or not OnKeyUp
		/// throws.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onkeyup(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Among the mouse events, out, over, move, down, up, enter and leave are void here. Only
		/// click, double-click, wheel and context menu carry a cancel flag.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onmouseout(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onmouseover(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Called for each move notification. Every call builds nothing beyond the wrapper call and
		/// the release, so no per-event allocation happens on this path.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onmousemove(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Notification only. A subscriber cannot suppress the button press from here, because the
		/// interface method returns nothing.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onmousedown(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onmouseup(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancelable. It returns false when the wrapper sets Cancel or throws, and true otherwise.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onselectstart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnSelectStart(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Void. The wrapper receives the event object and has no way to pass a result back.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onfilterchange(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Drag events split by signature. ondragstart, ondrag, ondragenter, ondragover and ondrop
		/// return the negated Cancel, while ondragend and ondragleave only notify.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.ondragstart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDragStart(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// The update events pair cancelable steps with notifications. onbeforeupdate,
		/// onerrorupdate and onrowexit return the negated Cancel; onafterupdate and onrowenter do
		/// not.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onbeforeupdate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeUpdate(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLMarqueeElementEvents2.onafterupdate(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// A thrown exception here yields false, exactly as if the wrapper had set Cancel. The two
		/// cases cannot be told apart from the return value alone.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onerrorupdate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnErrorUpdate(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Cancelable. Each call gets a fresh args object, so a Cancel set by a previous onrowexit
		/// has no effect on this one.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onrowexit(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnRowExit(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLMarqueeElementEvents2.onrowenter(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// ondatasetchanged, ondataavailable and ondatasetcomplete pass only the event object. The
		/// wrapper cannot influence their result.
		/// </summary>
		void IHTMLMarqueeElementEvents2.ondatasetchanged(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.ondataavailable(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.ondatasetcomplete(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Void. Errors are reported to the module and the event object is released, as in every
		/// other handler.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onlosecapture(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Notification only. The event object is released when OnPropertyChange returns, so any
		/// data a subscriber needs from it must be read during the call.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onpropertychange(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Void. A scroll notification cannot be cancelled through this sink.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onscroll(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// onfocus, onblur, onfocusin and onfocusout are all void. Only the before-activation
		/// events further down can be cancelled.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onfocus(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onblur(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Notification only. The cancelable resize step is onresizestart further down.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onresize(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancelable. Unlike ondragend, the wrapper's Cancel flag is returned negated here.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.ondrag(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDrag(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLMarqueeElementEvents2.ondragend(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLMarqueeElementEvents2.ondragenter(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDragEnter(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Cancelable, returning !Cancel. It is built with the same try, catch and finally layout
		/// as ondragenter above.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.ondragover(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDragOver(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLMarqueeElementEvents2.ondragleave(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancelable. If the wrapper sets Cancel, this returns false; if it throws, it also
		/// returns false, after the error is reported.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.ondrop(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDrop(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Each clipboard action has a cancelable before step and a cancelable action step. Cut,
		/// copy and paste return bool in both forms, each with its own args object, so cancelling
		/// onbeforecut does not carry over to oncut.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onbeforecut(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeCut(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLMarqueeElementEvents2.oncut(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnCut(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Cancelable before step for copy. Its args object is separate from the one oncopy
		/// creates.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onbeforecopy(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeCopy(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLMarqueeElementEvents2.oncopy(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnCopy(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Cancelable before step for paste. Returns true unless the wrapper sets Cancel or throws.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onbeforepaste(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforePaste(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLMarqueeElementEvents2.onpaste(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnPaste(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Cancelable. This is the one pointer-related event outside click, double-click and wheel
		/// that returns the negated Cancel.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.oncontextmenu(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnContextMenu(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Row-set notifications, including onrowsinserted and oncellchange below, are void. The
		/// wrapper only receives the event object.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onrowsdelete(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onrowsinserted(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.oncellchange(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Void. The wrapper receives the raw event object and has no way to return a result
		/// through this sink.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onreadystatechange(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Notification only, following the same release-in-finally layout as the other void
		/// handlers.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onlayoutcomplete(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onpage(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Void, like onmouseleave. The pointer-crossing events cannot be cancelled here.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onmouseenter(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onmouseleave(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Notification only. Its cancelable counterpart is onbeforeactivate below.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onactivate(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.ondeactivate(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancelable counterpart of ondeactivate above. Returns true unless the wrapper sets
		/// Cancel or throws.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onbeforedeactivate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeDeactivate(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Cancelable. Setting Cancel in the wrapper makes this return false.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onbeforeactivate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeActivate(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Void, like onfocusout. No result flows back to the caller.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onfocusin(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onfocusout(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onmove(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancelable. It follows the same pattern as the other bool handlers: !Cancel on success,
		/// false after an error.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.oncontrolselect(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnControlSelect(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Move and resize follow the same split. onmovestart and onresizestart return the negated
		/// Cancel, while onmove, onmoveend, onresize and onresizeend only notify.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onmovestart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnMoveStart(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLMarqueeElementEvents2.onmoveend(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancelable start of a resize. The matching end event below returns nothing.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onresizestart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnResizeStart(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLMarqueeElementEvents2.onresizeend(object pEvtObj)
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
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancelable. The wheel is the one continuous pointer event here whose result the wrapper
		/// can change.
		/// </summary>
		bool IHTMLMarqueeElementEvents2.onmousewheel(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs clArgs = new OBDELIXCancelEventArgs();
				wrapper.OnMouseWheel(pEvtObj, clArgs);
				return !clArgs.Cancel;
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// The interface's onchange is routed to the wrapper method OnChanged. Every other handler
		/// here calls a wrapper method with the same name as its event apart from capitalisation,
		/// so renames must keep this mapping.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onchange(object pEvtObj)
		{
			try
			{
				wrapper.OnChanged(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onselect(object pEvtObj)
		{
			try
			{
				wrapper.OnSelect(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// onbounce, onfinish and onstart are void like the other notification handlers. The
		/// wrapper receives the event object and cannot cancel them.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onbounce(object pEvtObj)
		{
			try
			{
				wrapper.OnBounce(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLMarqueeElementEvents2.onfinish(object pEvtObj)
		{
			try
			{
				wrapper.OnFinish(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Last handler in the interface region. As in all the others, the event object is released
		/// in finally whether or not OnStart throws.
		/// </summary>
		void IHTMLMarqueeElementEvents2.onstart(object pEvtObj)
		{
			try
			{
				wrapper.OnStart(pEvtObj);
			}
			catch(Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
			}
		}

		#endregion
	}
	#endregion
}
