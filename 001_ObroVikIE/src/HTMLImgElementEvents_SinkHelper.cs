/*
 * Receives image-element event callbacks from COM through the IHTMLImgEvents2 interface and
 * forwards each one to the matching method of the wrapper object held by the base class. Every
 * callback runs under a lock on this instance, passes the incoming event object to the wrapper,
 * reports any exception through module.DoError instead of letting it escape, and releases the
 * event object in a finally block. Callbacks that return bool create a fresh
 * OBDELIXCancelEventArgs, let the wrapper set Cancel, and hand back its negation to the COM
 * caller; if the wrapper throws, they return false. GetGuid overrides a base member to report the
 * identifier of the implemented interface.
 */
using System;
using System.Runtime.InteropServices;
using System.ComponentModel.Design;
using System.Windows.Forms;
namespace ObroVik.IE
{
	/// <summary>
	/// With ClassInterfaceType.None no class interface is generated for COM clients, so they can
	/// reach this object only through the interfaces it implements. Every IHTMLImgEvents2 member
	/// below is implemented explicitly, so it can be called only through a reference of that
	/// interface type, never as a public method of this class.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	internal class HTMLImgElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLImgEvents2
	{
		/// <summary>
		/// Stores nothing itself; module and wrapper go to the base class, which supplies the
		/// fields every callback uses. A null wrapper would make each callback throw inside its try
		/// block, so the error would be reported through module.DoError and no handler would run. A
		/// null module would make that report throw out of the catch block.
		/// </summary>
		internal HTMLImgElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper)
			: base(module, wrapper)
		{
		}

		/// <summary>
		/// Type.GUID reads the identifier declared on the interface type. The "D" format gives 32
		/// hex digits in hyphen-separated groups of 8-4-4-4-12, with no braces.
		/// </summary>
		internal override string GetGuid()
		{
			return (typeof(IHTMLImgEvents2).GUID.ToString("D"));
		}

		#region IHTMLImgEvents2 Members

		/// <summary>
		/// Serves as the template for every bool callback: the wrapper decides through args.Cancel,
		/// and the COM caller receives true when nothing cancelled and false otherwise. A false
		/// result can also mean the wrapper threw.
		/// </summary>
		bool IHTMLImgEvents2.onhelp(object pEvtObj)
		{
			// A C# lock is re-entrant on the same thread. If a handler triggers another callback
			// on this sink synchronously, that callback proceeds; callbacks from other threads
			// wait until this one finishes.
			lock (this)
			{
				try
				{
					// A new instance for each call keeps a Cancel set during one event from
					// carrying over to the next.
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnHelp(pEvtObj, args);
					// Example: the handler leaves Cancel at false, so true is returned; the
					// handler sets Cancel to true, so false is returned. The finally block still
					// runs after this value is computed and before control returns to COM.
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					// The exception is not rethrown, so it never crosses back into the COM caller
					// from here. Control falls through to the false return below.
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					// ReleaseComObject decrements the runtime-callable wrapper's reference count,
					// and once that count reaches zero the object can no longer be used from .NET.
					// Handlers must therefore not keep pEvtObj for use after they return. The null
					// check keeps null out of the release call.
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				// Reached only after the catch block ran. The result is false, the same value a
				// cancelled event produces.
				return false;
			}
		}

		/// <summary>
		/// Result comes from OnClick's handling of args.Cancel, as in onhelp.
		/// </summary>
		bool IHTMLImgEvents2.onclick(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnClick(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Handled like onclick, but OnDblClick decides the result.
		/// </summary>
		bool IHTMLImgEvents2.ondblclick(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnDblClick(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Result depends on whether OnKeyPress sets Cancel; an exception gives false.
		/// </summary>
		bool IHTMLImgEvents2.onkeypress(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnKeyPress(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Template for the void callbacks: no cancel arguments are created, so the wrapper cannot
		/// influence anything returned to COM. An exception is reported and the method returns
		/// normally; the event object is released either way.
		/// </summary>
		void IHTMLImgEvents2.onkeydown(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnKeyDown(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnKeyUp; it follows the same lock, report and release steps as
		/// onkeydown.
		/// </summary>
		void IHTMLImgEvents2.onkeyup(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnKeyUp(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Forwards to OnMouseOut with no return value; failures reach only module.DoError.
		/// </summary>
		void IHTMLImgEvents2.onmouseout(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseOut(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Forwards to OnMouseOver; the event object is released even when the handler throws.
		/// </summary>
		void IHTMLImgEvents2.onmouseover(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseOver(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Forwards to OnMouseMove. Because of the instance lock, each call waits for any callback
		/// still running on another thread.
		/// </summary>
		void IHTMLImgEvents2.onmousemove(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseMove(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnMouseDown.
		/// </summary>
		void IHTMLImgEvents2.onmousedown(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseDown(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnMouseUp.
		/// </summary>
		void IHTMLImgEvents2.onmouseup(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseUp(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Returns the negation of args.Cancel as set by OnSelectStart, or false when OnSelectStart
		/// throws.
		/// </summary>
		bool IHTMLImgEvents2.onselectstart(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnSelectStart(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnFilterChange.
		/// </summary>
		void IHTMLImgEvents2.onfilterchange(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnFilterChange(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// OnDragStart decides the result through args.Cancel; the default Cancel yields true.
		/// </summary>
		bool IHTMLImgEvents2.ondragstart(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnDragStart(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnBeforeUpdate can turn the result to false by setting Cancel.
		/// </summary>
		bool IHTMLImgEvents2.onbeforeupdate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeUpdate(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnAfterUpdate; exceptions are reported, not returned.
		/// </summary>
		void IHTMLImgEvents2.onafterupdate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnAfterUpdate(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Result is the negation of the Cancel value left by OnErrorUpdate.
		/// </summary>
		bool IHTMLImgEvents2.onerrorupdate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnErrorUpdate(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnRowExit decides the result; an exception yields false.
		/// </summary>
		bool IHTMLImgEvents2.onrowexit(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnRowExit(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnRowEnter.
		/// </summary>
		void IHTMLImgEvents2.onrowenter(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnRowEnter(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnDatasetChanged.
		/// </summary>
		void IHTMLImgEvents2.ondatasetchanged(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnDatasetChanged(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnDataAvailable.
		/// </summary>
		void IHTMLImgEvents2.ondataavailable(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnDataAvailable(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnDatasetComplete.
		/// </summary>
		void IHTMLImgEvents2.ondatasetcomplete(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnDatasetComplete(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnLoseCapture.
		/// </summary>
		void IHTMLImgEvents2.onlosecapture(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnLoseCapture(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnPropertyChange.
		/// </summary>
		void IHTMLImgEvents2.onpropertychange(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnPropertyChange(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnScroll.
		/// </summary>
		void IHTMLImgEvents2.onscroll(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnScroll(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnFocus.
		/// </summary>
		void IHTMLImgEvents2.onfocus(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnFocus(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnBlur.
		/// </summary>
		void IHTMLImgEvents2.onblur(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnBlur(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnResize.
		/// </summary>
		void IHTMLImgEvents2.onresize(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnResize(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// OnDrag decides the result through args.Cancel; an exception yields false.
		/// </summary>
		bool IHTMLImgEvents2.ondrag(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnDrag(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnDragEnd.
		/// </summary>
		void IHTMLImgEvents2.ondragend(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnDragEnd(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Result is the negation of the Cancel value set by OnDragEnter.
		/// </summary>
		bool IHTMLImgEvents2.ondragenter(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnDragEnter(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Result is the negation of the Cancel value set by OnDragOver; each call gets its own
		/// arguments.
		/// </summary>
		bool IHTMLImgEvents2.ondragover(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnDragOver(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnDragLeave.
		/// </summary>
		void IHTMLImgEvents2.ondragleave(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnDragLeave(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// OnDrop decides the result; with Cancel left false the caller gets true.
		/// </summary>
		bool IHTMLImgEvents2.ondrop(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnDrop(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnBeforeCut decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.onbeforecut(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeCut(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnCut decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.oncut(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnCut(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnBeforeCopy decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.onbeforecopy(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeCopy(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnCopy decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.oncopy(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnCopy(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnBeforePaste decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.onbeforepaste(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnBeforePaste(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnPaste decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.onpaste(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnPaste(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnContextMenu decides the result through args.Cancel; an exception gives false, the same
		/// as a cancel.
		/// </summary>
		bool IHTMLImgEvents2.oncontextmenu(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnContextMenu(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnRowsDelete.
		/// </summary>
		void IHTMLImgEvents2.onrowsdelete(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnRowsDelete(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnRowsInserted.
		/// </summary>
		void IHTMLImgEvents2.onrowsinserted(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnRowsInserted(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnCellChange.
		/// </summary>
		void IHTMLImgEvents2.oncellchange(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnCellChange(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnReadyStateChange.
		/// </summary>
		void IHTMLImgEvents2.onreadystatechange(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnReadyStateChange(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnLayoutComplete.
		/// </summary>
		void IHTMLImgEvents2.onlayoutcomplete(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnLayoutComplete(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnPage.
		/// </summary>
		void IHTMLImgEvents2.onpage(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnPage(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnMouseEnter.
		/// </summary>
		void IHTMLImgEvents2.onmouseenter(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseEnter(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnMouseLeave.
		/// </summary>
		void IHTMLImgEvents2.onmouseleave(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseLeave(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnActivate.
		/// </summary>
		void IHTMLImgEvents2.onactivate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnActivate(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnDeactivate.
		/// </summary>
		void IHTMLImgEvents2.ondeactivate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnDeactivate(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// OnBeforeDeactivate decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.onbeforedeactivate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeDeactivate(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnBeforeActivate decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.onbeforeactivate(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeActivate(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnFocusIn.
		/// </summary>
		void IHTMLImgEvents2.onfocusin(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnFocusIn(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnFocusOut.
		/// </summary>
		void IHTMLImgEvents2.onfocusout(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnFocusOut(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnMove.
		/// </summary>
		void IHTMLImgEvents2.onmove(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMove(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// OnControlSelect decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.oncontrolselect(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnControlSelect(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// OnMoveStart decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.onmovestart(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnMoveStart(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnMoveEnd.
		/// </summary>
		void IHTMLImgEvents2.onmoveend(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnMoveEnd(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// OnResizeStart decides the result through args.Cancel.
		/// </summary>
		bool IHTMLImgEvents2.onresizestart(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnResizeStart(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnResizeEnd.
		/// </summary>
		void IHTMLImgEvents2.onresizeend(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnResizeEnd(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// OnMouseWheel decides the result through args.Cancel; an exception gives false.
		/// </summary>
		bool IHTMLImgEvents2.onmousewheel(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
					wrapper.OnMouseWheel(pEvtObj, args);
					return !args.Cancel;
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
				return false;
			}
		}

		/// <summary>
		/// Void forwarding to OnLoad.
		/// </summary>
		void IHTMLImgEvents2.onload(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnLoad(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Unlike the other callbacks, the wrapper method name does not match the event name: this
		/// one calls OnElementError. A search for OnError will not find this call.
		/// </summary>
		void IHTMLImgEvents2.onerror(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnElementError(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		/// <summary>
		/// Void forwarding to OnAbort, the last member of the interface region.
		/// </summary>
		void IHTMLImgEvents2.onabort(object pEvtObj)
		{
			lock (this)
			{
				try
				{
					wrapper.OnAbort(pEvtObj);
				}
				catch (Exception ex)
				{
					module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally
				{
					if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
				}
			}
		}

		#endregion
	}
}
