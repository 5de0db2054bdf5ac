/*
 * Receives table element events from the browser through the MSHTML IHTMLTableEvents2 interface
 * and forwards each one to a matching On... method on the wrapper given to the constructor.
 * Failures are passed to the module's DoError instead of being rethrown. Events whose interface
 * method returns bool create a fresh OBDELIXCancelEventArgs, let the wrapper set Cancel, and
 * answer the inverse of Cancel; the void events only forward. In every handler a finally block
 * releases the event object with Marshal.ReleaseComObject, once the wrapper has returned and
 * whether or not it threw. The module and wrapper references used by every handler are handed to
 * the base constructor, and this class keeps no state of its own.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// With no generated class interface, COM callers reach this object only through the interfaces
	/// it implements, here the table event interface.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	internal class HTMLTableEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLTableEvents2
	{
		/// <summary>
		/// Passes both references straight to the base constructor. Handlers read them back as
		/// this.module for error reporting and this.wrapper for dispatch, so neither is stored in
		/// this class.
		/// </summary>
		internal HTMLTableEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper)
		{
		}

		/// <summary>
		/// Identifies the event interface this sink serves by its GUID. The "D" format gives 32 hex
		/// digits in five hyphen-separated groups, with no braces.
		/// </summary>
		internal override string GetGuid()
		{
			return typeof(IHTMLTableEvents2).GUID.ToString("D");
		}

		#region IHTMLTableEvents2 Members

		#region .element events_onhelp
        /// <summary>
        /// This is the cancelable pattern that every bool handler follows. Each call makes a fresh
        /// args object, so a Cancel set during one event cannot leak into the next.
        /// </summary>
        bool IHTMLTableEvents2.onhelp(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				// The wrapper may set e.Cancel. Returning its inverse means Cancel = true yields
				// false, and an untouched Cancel = false yields true.
				this.wrapper.OnHelp(pEvtObj, e);
				// The finally block still runs after this return value is computed, so the event
				// object is released only after the wrapper has finished with it.
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				// Any wrapper exception is wrapped and handed to the module rather than rethrown,
				// so it does not travel back to the COM caller.
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				// This decrements the runtime callable wrapper's count for the event object on
				// both success and error; null has nothing to release and is skipped. Once the
				// count reaches zero the object can no longer be used, so a wrapper must not keep
				// pEvtObj past its return.
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			// This line is reached only after an exception. It gives the caller the same false
			// that a handler setting Cancel would produce.
			return false;
		}

		#endregion .element events_onhelp

		#region .element events_onclick
		/// <summary>
		/// Click is cancelable here, unlike mouse down and mouse up further on, which are void and
		/// so offer no way to refuse.
		/// </summary>
		bool IHTMLTableEvents2.onclick(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnClick(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onclick

		#region .element events_ondblclick
		/// <summary>
		/// This follows the same flow as click. A double click reaches the wrapper through its own
		/// OnDblClick; this sink does not turn it into OnClick calls.
		/// </summary>
		bool IHTMLTableEvents2.ondblclick(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnDblClick(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_ondblclick

		#region .element events_onkeypress
		/// <summary>
		/// Key press is the only keyboard event in this sink with a bool result, so it is the one
		/// place a wrapper can cancel typed input. Key down and key up below only notify.
		/// </summary>
		bool IHTMLTableEvents2.onkeypress(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnKeyPress(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onkeypress

		#region .element events_onkeydown
		/// <summary>
		/// This is the notify-only pattern used by every void handler: forward, report any failure
		/// to the module, then release the event object. There is no result to return.
		/// </summary>
		void IHTMLTableEvents2.onkeydown(object pEvtObj)
		{
			try
			{
				this.wrapper.OnKeyDown(pEvtObj);
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onkeydown

		#region .element events_onkeyup
		/// <summary>
		/// Key up pairs with key down, and both forward only the event object. Any key details must
		/// therefore be read inside the wrapper before this method returns and releases it.
		/// </summary>
		void IHTMLTableEvents2.onkeyup(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onkeyup

		#region .element events_onmouseout
		/// <summary>
		/// Mouse out and mouse over are distinct from mouse leave and mouse enter near the end of
		/// the class; each has its own wrapper method.
		/// </summary>
		void IHTMLTableEvents2.onmouseout(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onmouseout

		#region .element events_onmouseover
		/// <summary>
		/// OnMouseOver gets no cancel args, and this method has no return value through which the
		/// wrapper could answer.
		/// </summary>
		void IHTMLTableEvents2.onmouseover(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onmouseover

		#region .element events_onmousemove
		/// <summary>
		/// Mouse move goes through the same try, catch and release on every call, and like every
		/// void handler it builds no args object.
		/// </summary>
		void IHTMLTableEvents2.onmousemove(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onmousemove

		#region .element events_onmousedown
		/// <summary>
		/// Down and up arrive as separate calls, and this sink keeps no state between them, so any
		/// pairing of the two must happen in the wrapper.
		/// </summary>
		void IHTMLTableEvents2.onmousedown(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onmousedown

		#region .element events_onmouseup
		void IHTMLTableEvents2.onmouseup(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onmouseup

		#region .element events_onselectstart
		/// <summary>
		/// Setting Cancel in OnSelectStart makes this method return false. An exception in the
		/// wrapper yields the same false.
		/// </summary>
		bool IHTMLTableEvents2.onselectstart(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnSelectStart(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onselectstart

		#region .element events_onfilterchange
		/// <summary>
		/// This method is void, so a wrapper failure only reaches DoError and the method itself
		/// returns normally.
		/// </summary>
		void IHTMLTableEvents2.onfilterchange(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onfilterchange

		#region .element events_ondragstart
		/// <summary>
		/// Drag start, drag, drag enter, drag over and drop return bool here, while drag end and
		/// drag leave are void. Only those five can be refused from the wrapper.
		/// </summary>
		bool IHTMLTableEvents2.ondragstart(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnDragStart(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_ondragstart

		#region .element events_onbeforeupdate
		/// <summary>
		/// Before update is cancelable; the matching after update is void, and error update is
		/// cancelable again.
		/// </summary>
		bool IHTMLTableEvents2.onbeforeupdate(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeUpdate(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onbeforeupdate

		#region .element events_onafterupdate
		/// <summary>
		/// After update is forwarded only and shares no state with the before update call in this
		/// sink.
		/// </summary>
		void IHTMLTableEvents2.onafterupdate(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onafterupdate

		#region .element events_onerrorupdate
		/// <summary>
		/// Error update builds its own args rather than reusing the before update ones, so a Cancel
		/// from that earlier event is not carried over.
		/// </summary>
		bool IHTMLTableEvents2.onerrorupdate(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnErrorUpdate(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onerrorupdate

		#region .element events_onrowexit
		/// <summary>
		/// Row exit can be cancelled through Cancel, whereas row enter, right after it, is void.
		/// </summary>
		bool IHTMLTableEvents2.onrowexit(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnRowExit(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onrowexit

		#region .element events_onrowenter
		void IHTMLTableEvents2.onrowenter(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onrowenter

		#region .element events_ondatasetchanged
		/// <summary>
		/// The three dataset events (changed, available and complete) are all void, and each calls
		/// its own wrapper method.
		/// </summary>
		void IHTMLTableEvents2.ondatasetchanged(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_ondatasetchanged

		#region .element events_ondataavailable
		void IHTMLTableEvents2.ondataavailable(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_ondataavailable

		#region .element events_ondatasetcomplete
		void IHTMLTableEvents2.ondatasetcomplete(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_ondatasetcomplete

		#region .element events_onlosecapture
		/// <summary>
		/// This handler only notifies: the wrapper learns that capture was lost but has no result
		/// to give back.
		/// </summary>
		void IHTMLTableEvents2.onlosecapture(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onlosecapture

		#region .element events_onpropertychange
		/// <summary>
		/// The event object is the only input, so any detail about the change must be read from it
		/// inside OnPropertyChange before it is released.
		/// </summary>
		void IHTMLTableEvents2.onpropertychange(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onpropertychange

		#region .element events_onscroll
		void IHTMLTableEvents2.onscroll(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onscroll

		#region .element events_onfocus
		/// <summary>
		/// Focus and blur, like focus in and focus out later, are void, so none of them can be
		/// refused from this sink.
		/// </summary>
		void IHTMLTableEvents2.onfocus(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onfocus

		#region .element events_onblur
		void IHTMLTableEvents2.onblur(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onblur

		#region .element events_onresize
		/// <summary>
		/// Resize itself is void; the cancelable point is resize start further down.
		/// </summary>
		void IHTMLTableEvents2.onresize(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onresize

		#region .element events_ondrag
		/// <summary>
		/// Drag can arrive repeatedly, and each call gets fresh args. The wrapper must set Cancel
		/// again on every call it wants to return false.
		/// </summary>
		bool IHTMLTableEvents2.ondrag(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnDrag(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_ondrag

		#region .element events_ondragend
		/// <summary>
		/// Drag end is void, unlike the drag start that begins the sequence.
		/// </summary>
		void IHTMLTableEvents2.ondragend(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_ondragend

		#region .element events_ondragenter
		bool IHTMLTableEvents2.ondragenter(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnDragEnter(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_ondragenter

		#region .element events_ondragover
		/// <summary>
		/// The result is decided per call: a wrapper that sets Cancel makes only this call return
		/// false.
		/// </summary>
		bool IHTMLTableEvents2.ondragover(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnDragOver(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_ondragover

		#region .element events_ondragleave
		void IHTMLTableEvents2.ondragleave(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_ondragleave

		#region .element events_ondrop
		/// <summary>
		/// Drop is cancelable. An exception in OnDrop also returns false, after DoError has run.
		/// </summary>
		bool IHTMLTableEvents2.ondrop(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnDrop(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_ondrop

		#region .element events_onbeforecut
		/// <summary>
		/// The clipboard events come in before-and-action pairs, and unlike the other pairs in this
		/// class, both halves of cut, copy and paste are cancelable.
		/// </summary>
		bool IHTMLTableEvents2.onbeforecut(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeCut(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onbeforecut

		#region .element events_oncut
		bool IHTMLTableEvents2.oncut(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnCut(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_oncut

		#region .element events_onbeforecopy
		bool IHTMLTableEvents2.onbeforecopy(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeCopy(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onbeforecopy

		#region .element events_oncopy
		/// <summary>
		/// Copy gets new args of its own, so a Cancel set in before copy has no effect on this
		/// result.
		/// </summary>
		bool IHTMLTableEvents2.oncopy(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnCopy(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_oncopy

		#region .element events_onbeforepaste
		bool IHTMLTableEvents2.onbeforepaste(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforePaste(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onbeforepaste

		#region .element events_onpaste
		/// <summary>
		/// Paste follows the same rule: its result depends only on the Cancel set during this call,
		/// or false after an error.
		/// </summary>
		bool IHTMLTableEvents2.onpaste(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnPaste(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onpaste

		#region .element events_oncontextmenu
		/// <summary>
		/// A wrapper that sets Cancel makes this method return false for the context menu event.
		/// </summary>
		bool IHTMLTableEvents2.oncontextmenu(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnContextMenu(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_oncontextmenu

		#region .element events_onrowsdelete
		/// <summary>
		/// Rows delete, rows inserted and cell change are notifications only, each with its own
		/// wrapper method.
		/// </summary>
		void IHTMLTableEvents2.onrowsdelete(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onrowsdelete

		#region .element events_onrowsinserted
		void IHTMLTableEvents2.onrowsinserted(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onrowsinserted

		#region .element events_oncellchange
		void IHTMLTableEvents2.oncellchange(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_oncellchange

		#region .element events_onreadystatechange
		/// <summary>
		/// The ready state is not passed as a separate value; only the event object goes to
		/// OnReadyStateChange.
		/// </summary>
		void IHTMLTableEvents2.onreadystatechange(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onreadystatechange

		#region .element events_onlayoutcomplete
		void IHTMLTableEvents2.onlayoutcomplete(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onlayoutcomplete

		#region .element events_onpage
		/// <summary>
		/// OnPage receives just the event object, with no args, and nothing is returned.
		/// </summary>
		void IHTMLTableEvents2.onpage(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onpage

		#region .element events_onmouseenter
		/// <summary>
		/// Mouse enter and mouse leave go to their own wrapper methods, separate from mouse over
		/// and mouse out above.
		/// </summary>
		void IHTMLTableEvents2.onmouseenter(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onmouseenter

		#region .element events_onmouseleave
		void IHTMLTableEvents2.onmouseleave(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onmouseleave

		#region .element events_onactivate
		/// <summary>
		/// Activate and deactivate are void; the cancelable steps are before activate and before
		/// deactivate below.
		/// </summary>
		void IHTMLTableEvents2.onactivate(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onactivate

		#region .element events_ondeactivate
		void IHTMLTableEvents2.ondeactivate(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_ondeactivate

		#region .element events_onbeforedeactivate
		/// <summary>
		/// Setting Cancel here gives false. So does an exception, because the catch falls through
		/// to the final return false.
		/// </summary>
		bool IHTMLTableEvents2.onbeforedeactivate(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeDeactivate(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onbeforedeactivate

		#region .element events_onbeforeactivate
		bool IHTMLTableEvents2.onbeforeactivate(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeActivate(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onbeforeactivate

		#region .element events_onfocusin
		/// <summary>
		/// Focus in and focus out each forward to their own wrapper method, separate from OnFocus
		/// and OnBlur.
		/// </summary>
		void IHTMLTableEvents2.onfocusin(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onfocusin

		#region .element events_onfocusout
		void IHTMLTableEvents2.onfocusout(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onfocusout

		#region .element events_onmove
		/// <summary>
		/// Move is void. Of the move events only move start, below, is cancelable; move end is
		/// void.
		/// </summary>
		void IHTMLTableEvents2.onmove(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onmove

		#region .element events_oncontrolselect
		/// <summary>
		/// Control select follows the cancelable pattern, and its result comes either from Cancel
		/// or from the error fallback.
		/// </summary>
		bool IHTMLTableEvents2.oncontrolselect(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnControlSelect(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_oncontrolselect

		#region .element events_onmovestart
		bool IHTMLTableEvents2.onmovestart(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnMoveStart(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onmovestart

		#region .element events_onmoveend
		void IHTMLTableEvents2.onmoveend(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onmoveend

		#region .element events_onresizestart
		/// <summary>
		/// This is the only resize event with a bool result; resize and resize end only notify.
		/// </summary>
		bool IHTMLTableEvents2.onresizestart(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnResizeStart(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}
		#endregion .element events_onresizestart

		#region .element events_onresizeend
		void IHTMLTableEvents2.onresizeend(object pEvtObj)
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
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
		}
		#endregion .element events_onresizeend

		#region .element events_onmousewheel
		/// <summary>
		/// Mouse wheel, unlike mouse move, returns bool, so the wrapper can set Cancel to make it
		/// return false.
		/// </summary>
		bool IHTMLTableEvents2.onmousewheel(object pEvtObj)
		{
			try
			{
				var e = new OBDELIXCancelEventArgs();
				this.wrapper.OnMouseWheel(pEvtObj, e);
				return !e.Cancel;
			}
			catch (Exception ex)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			finally
			{
				if (pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
			}
			// This is the fallback after an error, matching every other bool handler in this
			// class.
			return false;
		}
		#endregion .element events_onmousewheel
		#endregion

	}
}
