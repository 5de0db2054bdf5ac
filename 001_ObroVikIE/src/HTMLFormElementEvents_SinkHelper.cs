/*
 * Receives the form element's COM event callbacks and forwards each one, with its raw event
 * object, to the matching handler on the ADXIEHTMLEvents wrapper given to the constructor. Every
 * callback takes the instance lock and calls the wrapper inside a try block. Any exception is
 * wrapped with ADXIEExternalException.Wrap and handed to the module's DoError. The event object's
 * runtime callable wrapper is then released in a finally block. Callbacks declared as bool build a
 * fresh OBDELIXCancelEventArgs, let the wrapper set Cancel, and return its negation; void
 * callbacks only forward. The module and wrapper fields used throughout come from
 * ADXIEHTMLEvents_BaseLogic.
 */
using System;
using System.Runtime.InteropServices;
using ObroVik.IE;

namespace ObroVik.IE
{
	/// <summary>
	///   Represents the HTMLFormElementEvents_SinkHelper class.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	internal class HTMLFormElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLFormElementEvents2
	{
		/// <summary>
		///  Represents the class constructor.
		/// </summary>
		internal HTMLFormElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper) { }

		/// <summary>
		/// Reports the identifier of the interface this sink implements. It is read from the
		/// interop type through Type.GUID, so it changes only when the IHTMLFormElementEvents2
		/// declaration's Guid attribute changes.
		/// </summary>
		internal override string GetGuid()
		{
            // The "D" format gives 32 hex digits in five hyphen-separated groups (8-4-4-4-12),
            // with no braces around them.
            return typeof(IHTMLFormElementEvents2).GUID.ToString("D");
		}

		/// <summary>
		/// Cancelable pattern used by every bool callback here. If the handler leaves Cancel false,
		/// the method returns true. If the handler sets Cancel true, it returns false. If the
		/// handler throws, DoError runs and the method returns false.
		/// </summary>
		bool IHTMLFormElementEvents2.onhelp(object pEvtObj)
		{
			// Locking on this serializes all callbacks of this sink, bool and void alike, so two
			// threads cannot be inside the wrapper through it at once. The same thread can still
			// re-enter, because Monitor locks are reentrant.
			lock (this) 
			{
				try
				{
					// A new args object per call means a Cancel set while handling one event never
					// carries over into the next event.
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					// The event object is passed on as received, with no cast. The handler must be
					// done with it before returning, because the finally block releases it right
					// after.
					wrapper.OnHelp(pEvtObj, cancelEventArgs);
					// The return expression is evaluated before the finally block runs. Cancel is
					// therefore read while pEvtObj is still alive, and the release happens only
					// after the result is fixed.
					return !cancelEventArgs.Cancel;
				}
				catch(Exception ex)
				{
					// The exception is not rethrown to the COM caller. It is wrapped and reported
					// to the module, with this sink as the sender.
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					// ReleaseComObject decrements the runtime callable wrapper's reference count
					// at once instead of waiting for garbage collection. Once that count reaches
					// zero, any later managed use of the same object throws
					// InvalidComObjectException. The null check is needed because the call throws
					// ArgumentNullException on null.
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
				// Reached only through the catch block, since the try block returns on success. A
				// failed handler therefore makes the event look cancelled to the caller.
				return false;
			}		
		}
		
		/// <summary>
		/// Returns true unless OnClick sets Cancel, so a click is reported as cancelled only on
		/// explicit request or after an exception.
		/// </summary>
		bool IHTMLFormElementEvents2.onclick(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnClick(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Same shape as onclick. No shared helper exists, so a change to the cancel, error or
		/// release steps has to be made in every method.
		/// </summary>
		bool IHTMLFormElementEvents2.ondblclick(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnDblClick(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// onkeypress is cancelable, while onkeydown and onkeyup below are void. Only key presses
		/// hand an OBDELIXCancelEventArgs to the wrapper.
		/// </summary>
		bool IHTMLFormElementEvents2.onkeypress(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnKeyPress(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Void callbacks return nothing to the caller, so the wrapper handler gets only the event
		/// object. An exception here is reported and the callback then returns normally.
		/// </summary>
		void IHTMLFormElementEvents2.onkeydown(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					wrapper.OnKeyDown(pEvtObj);
				}
				catch(Exception ex)
				{
					// Swallowing the error keeps a failing handler from reaching the event source;
					// later events still arrive through this sink.
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					// Runs even when OnKeyDown throws, because finally executes after the catch
					// block completes.
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}
		
		/// <summary>
		/// Like onkeydown, there is no result to set, so an exception from OnKeyUp only reaches
		/// DoError.
		/// </summary>
		void IHTMLFormElementEvents2.onkeyup(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// onmouseout and onmouseover are void; their handlers cannot cancel anything through this
		/// sink.
		/// </summary>
		void IHTMLFormElementEvents2.onmouseout(object pEvtObj)
		{
			lock (this) 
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
		}
		
		void IHTMLFormElementEvents2.onmouseover(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Each mouse-move callback takes the shared lock. A slow OnMouseMove therefore holds up
		/// every other callback of this sink until it returns.
		/// </summary>
		void IHTMLFormElementEvents2.onmousemove(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// onmousedown and onmouseup forward only the event object; any button or position detail
		/// must be read from it inside the handler.
		/// </summary>
		void IHTMLFormElementEvents2.onmousedown(object pEvtObj)
		{
			lock (this) 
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
		}
		
		void IHTMLFormElementEvents2.onmouseup(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// A Cancel of true from OnSelectStart becomes a false return; false or an untouched Cancel
		/// becomes true.
		/// </summary>
		bool IHTMLFormElementEvents2.onselectstart(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnSelectStart(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Void forwarding; OnFilterChange receives no args object.
		/// </summary>
		void IHTMLFormElementEvents2.onfilterchange(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Returns false when OnDragStart sets Cancel or throws, and true otherwise.
		/// </summary>
		bool IHTMLFormElementEvents2.ondragstart(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnDragStart(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// onbeforeupdate and onerrorupdate are cancelable, while onafterupdate between them is
		/// void.
		/// </summary>
		bool IHTMLFormElementEvents2.onbeforeupdate(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeUpdate(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// No args object here, so OnAfterUpdate has no way to affect a result through this sink.
		/// </summary>
		void IHTMLFormElementEvents2.onafterupdate(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Same cancel-to-false mapping as onbeforeupdate, using the wrapper's OnErrorUpdate.
		/// </summary>
		bool IHTMLFormElementEvents2.onerrorupdate(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnErrorUpdate(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// onrowexit is cancelable but onrowenter below is void, so only leaving a row can be
		/// vetoed through the args.
		/// </summary>
		bool IHTMLFormElementEvents2.onrowexit(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnRowExit(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		void IHTMLFormElementEvents2.onrowenter(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// The three dataset callbacks that follow are all void and differ only in the wrapper
		/// method they call.
		/// </summary>
		void IHTMLFormElementEvents2.ondatasetchanged(object pEvtObj)
		{
			lock (this) 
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
		}
		
		void IHTMLFormElementEvents2.ondataavailable(object pEvtObj)
		{
			lock (this) 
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
		}
		
		void IHTMLFormElementEvents2.ondatasetcomplete(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Void forwarding to OnLoseCapture; the lock and release steps are the same as elsewhere.
		/// </summary>
		void IHTMLFormElementEvents2.onlosecapture(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Forwards with no args object, so any detail about the changed property must be read from
		/// the event object before the finally block releases it.
		/// </summary>
		void IHTMLFormElementEvents2.onpropertychange(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Void; OnScroll cannot veto the scroll through this sink.
		/// </summary>
		void IHTMLFormElementEvents2.onscroll(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// onfocus and onblur are void; onfocusin and onfocusout further down have the same shape.
		/// </summary>
		void IHTMLFormElementEvents2.onfocus(object pEvtObj)
		{
			lock (this) 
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
		}
		
		void IHTMLFormElementEvents2.onblur(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// onresize is void, unlike onresizestart further down, which is cancelable.
		/// </summary>
		void IHTMLFormElementEvents2.onresize(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Of the drag callbacks, ondragstart, ondrag, ondragenter, ondragover and ondrop are
		/// cancelable, while ondragend and ondragleave are void.
		/// </summary>
		bool IHTMLFormElementEvents2.ondrag(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnDrag(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Void; the end of a drag has no result to return.
		/// </summary>
		void IHTMLFormElementEvents2.ondragend(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Returns the negation of Cancel as set by OnDragEnter.
		/// </summary>
		bool IHTMLFormElementEvents2.ondragenter(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnDragEnter(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// A fresh args object per call matters most here, since drag-over callbacks repeat and
		/// each one starts with Cancel unset.
		/// </summary>
		bool IHTMLFormElementEvents2.ondragover(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnDragOver(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Void forwarding to OnDragLeave.
		/// </summary>
		void IHTMLFormElementEvents2.ondragleave(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Example: if OnDrop sets Cancel to true, the method returns false, and the finally block
		/// then releases pEvtObj.
		/// </summary>
		bool IHTMLFormElementEvents2.ondrop(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnDrop(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// The clipboard callbacks, onbeforecut through onpaste, are all cancelable, and each
		/// builds its own args object.
		/// </summary>
		bool IHTMLFormElementEvents2.onbeforecut(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeCut(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Returns false when OnCut sets Cancel.
		/// </summary>
		bool IHTMLFormElementEvents2.oncut(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnCut(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Returns false when OnBeforeCopy sets Cancel or throws.
		/// </summary>
		bool IHTMLFormElementEvents2.onbeforecopy(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeCopy(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Returns the negation of the Cancel value that OnCopy leaves.
		/// </summary>
		bool IHTMLFormElementEvents2.oncopy(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnCopy(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Follows the same cancel mapping, through OnBeforePaste.
		/// </summary>
		bool IHTMLFormElementEvents2.onbeforepaste(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnBeforePaste(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Returns the negation of the Cancel value that OnPaste leaves.
		/// </summary>
		bool IHTMLFormElementEvents2.onpaste(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnPaste(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Returns false when OnContextMenu sets Cancel, and true when the handler leaves it unset.
		/// </summary>
		bool IHTMLFormElementEvents2.oncontextmenu(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnContextMenu(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// The row and cell callbacks from here through oncellchange are void.
		/// </summary>
		void IHTMLFormElementEvents2.onrowsdelete(object pEvtObj)
		{
			lock (this) 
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
		}
		
		void IHTMLFormElementEvents2.onrowsinserted(object pEvtObj)
		{
			lock (this) 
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
		}
		
		void IHTMLFormElementEvents2.oncellchange(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Void forwarding to OnReadyStateChange; the state value is available only through the
		/// event object.
		/// </summary>
		void IHTMLFormElementEvents2.onreadystatechange(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Void forwarding to OnLayoutComplete.
		/// </summary>
		void IHTMLFormElementEvents2.onlayoutcomplete(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Void forwarding to OnPage.
		/// </summary>
		void IHTMLFormElementEvents2.onpage(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// onmouseenter and onmouseleave are void, like the other pointer-movement callbacks.
		/// </summary>
		void IHTMLFormElementEvents2.onmouseenter(object pEvtObj)
		{
			lock (this) 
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
		}
		
		void IHTMLFormElementEvents2.onmouseleave(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// onactivate and ondeactivate are void, while onbeforedeactivate and onbeforeactivate
		/// below are cancelable.
		/// </summary>
		void IHTMLFormElementEvents2.onactivate(object pEvtObj)
		{
			lock (this) 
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
		}
		
		void IHTMLFormElementEvents2.ondeactivate(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Returns false when OnBeforeDeactivate sets Cancel.
		/// </summary>
		bool IHTMLFormElementEvents2.onbeforedeactivate(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeDeactivate(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Returns false when OnBeforeActivate sets Cancel or throws.
		/// </summary>
		bool IHTMLFormElementEvents2.onbeforeactivate(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeActivate(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Void forwarding to OnFocusIn.
		/// </summary>
		void IHTMLFormElementEvents2.onfocusin(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Void forwarding to OnFocusOut.
		/// </summary>
		void IHTMLFormElementEvents2.onfocusout(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// onmove is void, onmovestart is cancelable, and onmoveend is void again.
		/// </summary>
		void IHTMLFormElementEvents2.onmove(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Returns the negation of the Cancel value that OnControlSelect leaves.
		/// </summary>
		bool IHTMLFormElementEvents2.oncontrolselect(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnControlSelect(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Only the start of a move carries an args object; the move and move-end callbacks do not.
		/// </summary>
		bool IHTMLFormElementEvents2.onmovestart(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnMoveStart(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Void forwarding to OnMoveEnd.
		/// </summary>
		void IHTMLFormElementEvents2.onmoveend(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// Returns false when OnResizeStart sets Cancel.
		/// </summary>
		bool IHTMLFormElementEvents2.onresizestart(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnResizeStart(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Void forwarding to OnResizeEnd.
		/// </summary>
		void IHTMLFormElementEvents2.onresizeend(object pEvtObj)
		{
			lock (this) 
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
		}
		
		/// <summary>
		/// The only mouse callback in this sink that is cancelable; all the other mouse callbacks
		/// are void.
		/// </summary>
		bool IHTMLFormElementEvents2.onmousewheel(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnMouseWheel(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Example: if OnSubmit sets Cancel to true, the method returns false. If OnSubmit throws,
		/// DoError is called first and the method still returns false.
		/// </summary>
		bool IHTMLFormElementEvents2.onsubmit(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnSubmit(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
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
		}
		
		/// <summary>
		/// Same mapping as onsubmit, through OnReset: Cancel left false returns true.
		/// </summary>
		bool IHTMLFormElementEvents2.onreset(object pEvtObj)
		{
			lock (this) 
			{
				try
				{
					OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();
					wrapper.OnReset(pEvtObj, cancelEventArgs);
					return !cancelEventArgs.Cancel;
				}
				catch(Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
				// Reached only after OnReset or the args construction throws and DoError has run.
				return false;
			}		
		}
	}
}
