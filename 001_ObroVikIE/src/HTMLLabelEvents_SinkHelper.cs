/*
 * Receives HTML label events from a COM event source through explicit IHTMLLabelEvents2
 * implementations and forwards each one to the matching On... method of a shared wrapper object.
 * Handlers whose interface signature returns bool create a fresh OBDELIXCancelEventArgs for each
 * call and let the wrapper set Cancel. They then return the negation of Cancel, so a cancel
 * reaches the caller as false. Every handler catches any exception, passes it through
 * ADXIEExternalException.Wrap to module.DoError, and in a finally block releases the event
 * object's runtime callable wrapper when it is non-null. The wrapper and module are supplied once
 * at construction and used by all handlers, and GetGuid reports which interface this sink
 * implements.
 */
using System;
using System.Security;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	#region HTMLLabelEvents_SinkHelper
	/// <summary>
	/// ClassInterfaceType.None stops COM interop from generating a class interface, so COM callers
	/// reach this object only through the interfaces it implements. Every event method below is an
	/// explicit implementation and can be called only through an IHTMLLabelEvents2 reference.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	internal class HTMLLabelEvents_SinkHelper: ADXIEHTMLEvents_BaseLogic, IHTMLLabelEvents2
	{
		/// <summary>
		/// Hands both references to ADXIEHTMLEvents_BaseLogic and sets up nothing else here; the
		/// handlers read them back as this.wrapper and this.module.
		/// </summary>
		internal HTMLLabelEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper)
			: base(module, wrapper)
		{
		}

		/// <summary>
		/// Type.GUID reads the GUID declared on the IHTMLLabelEvents2 interface type. The "D"
		/// format writes it as 32 hex digits in five hyphen-separated groups with no braces, for
		/// example xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx. Changing the format string changes the
		/// text every caller of this override receives.
		/// </summary>
		internal override string GetGuid()
		{
			return typeof(IHTMLLabelEvents2).GUID.ToString("D");
		}
		#region IHTMLLabelEvents2 Members

		/// <summary>
		/// Shows the pattern every cancellable handler shares. The event args object is new on each
		/// call, so a Cancel value set during one event never carries into the next. If OnHelp sets
		/// Cancel to true the method returns false, and if Cancel stays false it returns true.
		/// </summary>
		bool IHTMLLabelEvents2.onhelp(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				// pEvtObj is passed on unchanged, and the wrapper must finish with it before
				// returning, because the finally block releases it straight after this call.
				this.wrapper.OnHelp(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				// The exception is wrapped and handed to the module instead of being rethrown, so
				// nothing propagates back into the COM caller. Control then leaves the try block
				// and reaches the return false below.
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				// The finally block runs after the return value above is computed, on both the
				// normal path and the exception path. Marshal.ReleaseComObject decrements the
				// runtime callable wrapper's reference count, and once the count reaches zero any
				// later .NET use of that object throws InvalidComObjectException. The null check
				// is needed because ReleaseComObject throws on a null argument.
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			// Reached only after an exception has been reported. The failure is answered with
			// false, the same value a cancel produces, so the caller cannot tell the two apart.
			return false;
		}

		/// <summary>
		/// Follows the same flow as onhelp, calling OnClick. Trace for a handler that sets Cancel =
		/// true: eventArgs.Cancel is true, !true is false, and false is returned after pEvtObj is
		/// released.
		/// </summary>
		bool IHTMLLabelEvents2.onclick(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnClick(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLLabelEvents2.ondblclick(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnDblClick(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLLabelEvents2.onkeypress(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnKeyPress(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Handlers that IHTMLLabelEvents2 declares void get no event args. The wrapper method
		/// receives only pEvtObj and has no way to cancel. An exception is reported to the module
		/// and then swallowed, so the method simply returns.
		/// </summary>
		void IHTMLLabelEvents2.onkeydown(object pEvtObj)
		{
			try
			{
				this.wrapper.OnKeyDown(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Pairs with onkeydown above and uses the same void pattern. Among the key handlers, only
		/// onkeypress carries an OBDELIXCancelEventArgs and a bool result.
		/// </summary>
		void IHTMLLabelEvents2.onkeyup(object pEvtObj)
		{
			try
			{
				this.wrapper.OnKeyUp(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// The mouse out, over, move, down and up handlers are all void. The wrapper observes these
		/// events, but nothing it decides is passed back to the caller.
		/// </summary>
		void IHTMLLabelEvents2.onmouseout(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseOut(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onmouseover(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseOver(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onmousemove(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseMove(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onmousedown(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseDown(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onmouseup(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseUp(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancellable. A false result, whether it comes from Cancel being set or from an
		/// exception, is what the caller receives for this selection start.
		/// </summary>
		bool IHTMLLabelEvents2.onselectstart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnSelectStart(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Uses the void pattern. OnFilterChange gets the raw event object, which is released as
		/// soon as that call returns.
		/// </summary>
		void IHTMLLabelEvents2.onfilterchange(object pEvtObj)
		{
			try
			{
				this.wrapper.OnFilterChange(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// The drag handlers mix both patterns. ondragstart, ondrag, ondragenter, ondragover and
		/// ondrop return !Cancel, while ondragend and ondragleave are void and cannot report a
		/// cancel.
		/// </summary>
		bool IHTMLLabelEvents2.ondragstart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnDragStart(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// In the update group, onbeforeupdate is cancellable, onafterupdate below is void, and
		/// onerrorupdate is cancellable again.
		/// </summary>
		bool IHTMLLabelEvents2.onbeforeupdate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeUpdate(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLLabelEvents2.onafterupdate(object pEvtObj)
		{
			try
			{
				this.wrapper.OnAfterUpdate(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLLabelEvents2.onerrorupdate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnErrorUpdate(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Example: if OnRowExit leaves Cancel false, !false yields true. If it throws partway
		/// through, DoError receives the wrapped exception and the method yields false, even though
		/// Cancel was never set.
		/// </summary>
		bool IHTMLLabelEvents2.onrowexit(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnRowExit(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// The void counterpart of onrowexit. Like the dataset handlers after it, it only forwards
		/// the event object and then releases it.
		/// </summary>
		void IHTMLLabelEvents2.onrowenter(object pEvtObj)
		{
			try
			{
				this.wrapper.OnRowEnter(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.ondatasetchanged(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDatasetChanged(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.ondataavailable(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDataAvailable(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.ondatasetcomplete(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDatasetComplete(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onlosecapture(object pEvtObj)
		{
			try
			{
				this.wrapper.OnLoseCapture(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onpropertychange(object pEvtObj)
		{
			try
			{
				this.wrapper.OnPropertyChange(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onscroll(object pEvtObj)
		{
			try
			{
				this.wrapper.OnScroll(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// onfocus and onblur are void. The cancellable activation hooks are onbeforeactivate and
		/// onbeforedeactivate, further down.
		/// </summary>
		void IHTMLLabelEvents2.onfocus(object pEvtObj)
		{
			try
			{
				this.wrapper.OnFocus(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onblur(object pEvtObj)
		{
			try
			{
				this.wrapper.OnBlur(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onresize(object pEvtObj)
		{
			try
			{
				this.wrapper.OnResize(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Each call allocates fresh event args and releases its own pEvtObj, so no state carries
		/// across calls within this class.
		/// </summary>
		bool IHTMLLabelEvents2.ondrag(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnDrag(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLLabelEvents2.ondragend(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDragEnd(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLLabelEvents2.ondragenter(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnDragEnter(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLLabelEvents2.ondragover(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnDragOver(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLLabelEvents2.ondragleave(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDragLeave(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLLabelEvents2.ondrop(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnDrop(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// The clipboard hooks (beforecut, cut, beforecopy, copy, beforepaste, paste) all use the
		/// cancellable pattern. Setting Cancel in any of the matching wrapper methods makes the
		/// corresponding method here return false.
		/// </summary>
		bool IHTMLLabelEvents2.onbeforecut(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeCut(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLLabelEvents2.oncut(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnCut(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLLabelEvents2.onbeforecopy(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeCopy(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLLabelEvents2.oncopy(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnCopy(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLLabelEvents2.onbeforepaste(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforePaste(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLLabelEvents2.onpaste(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnPaste(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Cancellable. A wrapper that sets Cancel here makes the method return false, as in the
		/// other bool handlers.
		/// </summary>
		bool IHTMLLabelEvents2.oncontextmenu(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnContextMenu(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// The rows-deleted, rows-inserted and cell-change notifications are void and are only
		/// forwarded.
		/// </summary>
		void IHTMLLabelEvents2.onrowsdelete(object pEvtObj)
		{
			try
			{
				this.wrapper.OnRowsDelete(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onrowsinserted(object pEvtObj)
		{
			try
			{
				this.wrapper.OnRowsInserted(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.oncellchange(object pEvtObj)
		{
			try
			{
				this.wrapper.OnCellChange(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Void. Anything the wrapper needs from pEvtObj must be read during OnReadyStateChange,
		/// because the object is released once that call returns.
		/// </summary>
		void IHTMLLabelEvents2.onreadystatechange(object pEvtObj)
		{
			try
			{
				this.wrapper.OnReadyStateChange(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onlayoutcomplete(object pEvtObj)
		{
			try
			{
				this.wrapper.OnLayoutComplete(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onpage(object pEvtObj)
		{
			try
			{
				this.wrapper.OnPage(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// onmouseenter and onmouseleave use the void pattern, like the other onmouse handlers
		/// above.
		/// </summary>
		void IHTMLLabelEvents2.onmouseenter(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseEnter(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onmouseleave(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMouseLeave(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onactivate(object pEvtObj)
		{
			try
			{
				this.wrapper.OnActivate(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.ondeactivate(object pEvtObj)
		{
			try
			{
				this.wrapper.OnDeactivate(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancellable and returns !Cancel, whereas the matching ondeactivate above is void and
		/// cannot veto anything.
		/// </summary>
		bool IHTMLLabelEvents2.onbeforedeactivate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeDeactivate(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		bool IHTMLLabelEvents2.onbeforeactivate(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnBeforeActivate(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// Uses the void pattern and pairs with onfocusout below.
		/// </summary>
		void IHTMLLabelEvents2.onfocusin(object pEvtObj)
		{
			try
			{
				this.wrapper.OnFocusIn(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onfocusout(object pEvtObj)
		{
			try
			{
				this.wrapper.OnFocusOut(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		void IHTMLLabelEvents2.onmove(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMove(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Cancellable. An exception here yields false, the same result as an explicit Cancel.
		/// </summary>
		bool IHTMLLabelEvents2.oncontrolselect(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnControlSelect(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		/// <summary>
		/// The start hooks onmovestart and onresizestart are cancellable, while onmove, onmoveend,
		/// onresize and onresizeend are void.
		/// </summary>
		bool IHTMLLabelEvents2.onmovestart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnMoveStart(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLLabelEvents2.onmoveend(object pEvtObj)
		{
			try
			{
				this.wrapper.OnMoveEnd(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		bool IHTMLLabelEvents2.onresizestart(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnResizeStart(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			return false;
		}

		void IHTMLLabelEvents2.onresizeend(object pEvtObj)
		{
			try
			{
				this.wrapper.OnResizeEnd(pEvtObj);
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
		}

		/// <summary>
		/// Unlike the other onmouse handlers in this class, which are void, this one returns
		/// !Cancel. Trace: OnMouseWheel sets Cancel to true, the method computes false, and pEvtObj
		/// is released in finally before that value reaches the caller.
		/// </summary>
		bool IHTMLLabelEvents2.onmousewheel(object pEvtObj)
		{
			try
			{
				OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
				this.wrapper.OnMouseWheel(pEvtObj, eventArgs);
				return !eventArgs.Cancel;
			}
			catch (Exception exn)
			{
				this.module.DoError(this, ADXIEExternalException.Wrap(exn));
			}
			finally
			{
				if (pEvtObj != null)
					Marshal.ReleaseComObject(pEvtObj);
			}
			// As in every bool handler, this is reached only after DoError has run, so a thrown
			// exception and a cancel both end as false.
			return false;
		}

		#endregion
	}
	#endregion HTMLLabelEvents_SinkHelper
}
