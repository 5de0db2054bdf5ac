/*
 * Forwards area-element events, which COM callers deliver through the mshtml.IHTMLAreaEvents2
 * interface, to the matching On methods on the wrapper object. Every handler has the same shape.
 * It takes the lock on this instance, calls the wrapper, hands any exception to module.DoError
 * instead of rethrowing it, and releases the COM event object in a finally block. The interface
 * signature decides which handlers return bool. Those build a fresh OBDELIXCancelEventArgs for
 * each call and turn its Cancel flag into the result, while the void ones only notify. GetGuid
 * overrides a base member to report the interface's GUID as text.
 */
using System;

namespace ObroVik.IE
{
	/// <summary>
	/// With ClassInterfaceType.None no class interface is generated for COM. COM callers therefore
	/// reach this object only through the interfaces it implements, and the events arrive on the
	/// explicitly implemented IHTMLAreaEvents2 members below.
	/// </summary>
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	internal class HTMLAreaElementEvents_SinkHelper: ADXIEHTMLEvents_BaseLogic, mshtml.IHTMLAreaEvents2
	{
		/// <summary>
		/// Holds no state of its own. Both arguments go straight to the base constructor, and the
		/// handlers below call the module and wrapper members that come from the base class.
		/// </summary>
		internal HTMLAreaElementEvents_SinkHelper(ObroVik.IE.ADXIEModule module, ObroVik.IE.ADXIEHTMLEvents wrapper)
			: base(module, wrapper)
		{
			
		}

		/// <summary>
		/// Reports the identity of the event interface this class implements. Type.GUID reads it
		/// from the interop type, so the value always matches the interface named in the class
		/// declaration.
		/// </summary>
		internal override String GetGuid()
		{
			// Format D gives 32 hexadecimal digits in 8-4-4-4-12 groups separated by hyphens,
			// without braces or parentheses. Any code that compares this string with other GUID
			// text must use the same form.
			return typeof(mshtml.IHTMLAreaEvents2).GUID.ToString("D");
		}

		#region IHTMLAreaEvents2 Members

		/// <summary>
		/// Every bool handler follows one pattern. A fresh OBDELIXCancelEventArgs is handed to the
		/// wrapper, and the negation of its Cancel flag is returned. So true lets the browser carry
		/// on, and false reports that a handler cancelled the event.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onhelp(object pEvtObj)
		{
			// The lock makes calls on one instance run one at a time. A second thread entering any
			// handler of this helper waits until the first has finished both its wrapper call and
			// its release. Monitor locks are reentrant, so an event raised again on the same
			// thread from inside a wrapper handler enters at once instead of waiting.
			lock(this)
			{
				try 
				{
					// A new args object is made on every call. A Cancel value set while one event
					// is handled therefore never carries over into the next event raised on this
					// helper.
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					// The wrapper receives the raw event object. It is usable only during this
					// call, because the finally block releases its runtime callable wrapper as
					// soon as the handler ends. Code reached through the wrapper must not keep
					// pEvtObj for later use.
					wrapper.OnHelp(pEvtObj, e);
					// The negation is evaluated before the finally block runs. C# computes the
					// return value first, then releases pEvtObj, then hands back the saved value,
					// so the release cannot affect what is read from e.Cancel. Example: a handler
					// sets e.Cancel to true, the expression yields false, pEvtObj is released, and
					// false reaches the caller.
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					// Reports the exception through module.DoError, passing this helper as the
					// first argument and the exception after ADXIEExternalException.Wrap. The
					// catch block itself does not rethrow.
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					// Runs on success and on failure alike. The null check skips the release when
					// no event object was supplied, and in that case the wrapper was handed null.
					// ReleaseComObject expects a COM object, and this call sits outside the try,
					// so any exception it raises is not routed to module.DoError.
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				// Reached only after the catch block, because the try returns on its own path. An
				// exception in the wrapper therefore yields false, the same value a handler
				// produces by setting Cancel, and the caller cannot tell the two apart.
				return false;
			}		
		}

		/// <summary>
		/// onclick and ondblclick are separate calls, each with its own args. Cancelling a click
		/// does not by itself make the following ondblclick return false.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onclick(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnClick(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		bool mshtml.IHTMLAreaEvents2.ondblclick(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnDblClick(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		/// <summary>
		/// Among the keyboard events only onkeypress returns a value. onkeydown and onkeyup below
		/// are void and can only observe the key.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onkeypress(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnKeyPress(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		/// <summary>
		/// Void handlers return no result to the caller. The wrapper gets only the event object,
		/// with no args to cancel through, and a failure is only reported to module.DoError. The
		/// IHTMLAreaEvents2 signature fixes whether a handler is bool or void, so changing it here
		/// would break the interface implementation.
		/// </summary>
		void mshtml.IHTMLAreaEvents2.onkeydown(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnKeyDown(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					// A new handler should keep the release in finally as here, so that the event
					// object is freed whether the wrapper call returns or throws.
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		void mshtml.IHTMLAreaEvents2.onkeyup(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnKeyUp(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onmouseout(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnMouseOut(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onmouseover(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnMouseOver(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onmousemove(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnMouseMove(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onmousedown(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnMouseDown(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onmouseup(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnMouseUp(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		/// <summary>
		/// The result depends only on e.Cancel as read once, right after wrapper.OnSelectStart
		/// returns. Later changes to e, by anything that kept a reference to it, do not change what
		/// the caller receives.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onselectstart(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnSelectStart(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		void mshtml.IHTMLAreaEvents2.onfilterchange(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnFilterChange(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		/// <summary>
		/// In the drag sequence ondragstart, ondrag, ondragenter, ondragover and ondrop return a
		/// value. ondragend and ondragleave are void, so the end of a drag, or leaving the area,
		/// can be observed here but not given a result.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.ondragstart(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnDragStart(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		/// <summary>
		/// Of the update pair only onbeforeupdate returns a value, while onafterupdate below is
		/// void. A false here, from Cancel or from an exception, is the one result this helper
		/// sends back for an update.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onbeforeupdate(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnBeforeUpdate(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		void mshtml.IHTMLAreaEvents2.onafterupdate(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnAfterUpdate(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		bool mshtml.IHTMLAreaEvents2.onerrorupdate(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnErrorUpdate(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		/// <summary>
		/// Of the row pair only onrowexit returns a value. onrowenter below is void and only
		/// forwards the event object.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onrowexit(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnRowExit(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		void mshtml.IHTMLAreaEvents2.onrowenter(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnRowEnter(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.ondatasetchanged(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnDatasetChanged(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.ondataavailable(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnDataAvailable(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.ondatasetcomplete(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnDatasetComplete(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onlosecapture(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnLoseCapture(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onpropertychange(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnPropertyChange(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onscroll(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnScroll(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onfocus(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnFocus(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onblur(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnBlur(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onresize(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnResize(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		bool mshtml.IHTMLAreaEvents2.ondrag(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnDrag(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		void mshtml.IHTMLAreaEvents2.ondragend(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnDragEnd(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		bool mshtml.IHTMLAreaEvents2.ondragenter(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnDragEnter(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		bool mshtml.IHTMLAreaEvents2.ondragover(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnDragOver(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		void mshtml.IHTMLAreaEvents2.ondragleave(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnDragLeave(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		bool mshtml.IHTMLAreaEvents2.ondrop(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnDrop(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		/// <summary>
		/// The before and main clipboard events arrive as separate calls with separate args.
		/// Cancelling onbeforecut yields false for that call only, and oncut below starts again
		/// from a new OBDELIXCancelEventArgs. The copy and paste pairs that follow behave the same
		/// way.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onbeforecut(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnBeforeCut(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		bool mshtml.IHTMLAreaEvents2.oncut(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnCut(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		bool mshtml.IHTMLAreaEvents2.onbeforecopy(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnBeforeCopy(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		bool mshtml.IHTMLAreaEvents2.oncopy(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnCopy(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		bool mshtml.IHTMLAreaEvents2.onbeforepaste(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnBeforePaste(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		bool mshtml.IHTMLAreaEvents2.onpaste(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnPaste(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		/// <summary>
		/// Setting Cancel in OnContextMenu makes this return false. An exception thrown from
		/// OnContextMenu also returns false, after module.DoError has been called.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.oncontextmenu(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnContextMenu(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		void mshtml.IHTMLAreaEvents2.onrowsdelete(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnRowsDelete(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onrowsinserted(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnRowsInserted(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.oncellchange(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnCellChange(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		/// <summary>
		/// onreadystatechange and the void handlers that follow it, up to onmouseleave, differ only
		/// in which wrapper method they call. Each one forwards the event object and then releases
		/// it.
		/// </summary>
		void mshtml.IHTMLAreaEvents2.onreadystatechange(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnReadyStateChange(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onlayoutcomplete(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnLayoutComplete(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onpage(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnPage(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onmouseenter(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnMouseEnter(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onmouseleave(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnMouseLeave(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onactivate(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnActivate(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.ondeactivate(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnDeactivate(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		/// <summary>
		/// onbeforedeactivate and onbeforeactivate below return values, while ondeactivate and
		/// onactivate above are void. Only the before-events of activation carry a result back to
		/// the caller.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onbeforedeactivate(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnBeforeDeactivate(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		bool mshtml.IHTMLAreaEvents2.onbeforeactivate(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnBeforeActivate(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		/// <summary>
		/// onfocusin and onfocusout are void, like onfocus and onblur above, and pass only the
		/// event object to the wrapper.
		/// </summary>
		void mshtml.IHTMLAreaEvents2.onfocusin(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnFocusIn(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onfocusout(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnFocusOut(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		void mshtml.IHTMLAreaEvents2.onmove(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnMove(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		bool mshtml.IHTMLAreaEvents2.oncontrolselect(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnControlSelect(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		/// <summary>
		/// Among the move events only onmovestart returns a value. onmove above and onmoveend below
		/// are void.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onmovestart(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnMoveStart(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		void mshtml.IHTMLAreaEvents2.onmoveend(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnMoveEnd(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		/// <summary>
		/// Likewise only onresizestart returns a value, while onresize and onresizeend are void.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onresizestart(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnResizeStart(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		void mshtml.IHTMLAreaEvents2.onresizeend(object pEvtObj)
		{
			lock(this)
			{
				try
				{
					wrapper.OnResizeEnd(pEvtObj);
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}		
		}

		/// <summary>
		/// The other handlers whose names start with onmouse are void, but onmousewheel returns a
		/// value. It follows the same bool shape, so either a set Cancel or an exception in
		/// OnMouseWheel makes it return false.
		/// </summary>
		bool mshtml.IHTMLAreaEvents2.onmousewheel(object pEvtObj)
		{
			lock(this)
			{
				try 
				{
					ObroVik.IE.OBDELIXCancelEventArgs e = new ObroVik.IE.OBDELIXCancelEventArgs();
					wrapper.OnMouseWheel(pEvtObj, e);
					return !e.Cancel;	
				}
				catch(Exception ex)
				{
					module.DoError(this, ObroVik.IE.ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}		
		}

		#endregion
	}
}
