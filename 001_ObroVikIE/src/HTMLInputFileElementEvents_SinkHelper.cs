/*
 * Bridges COM events from an HTML file-input element to .NET handlers, so a single sink instance
 * receives every event the element raises through the IHTMLInputFileElementEvents interface. Each
 * event method locks the sink, forwards the element object held by the base class to the matching
 * method on the wrapper, and catches any exception so that it goes to the module's DoError instead
 * of back across the COM boundary. Events with a bool result create a fresh
 * OBDELIXCancelEventArgs, let the handler set Cancel, and return its negation to the COM caller.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.Win32;

namespace ObroVik.IE
{
	#region SinkHelpers

	#region HTMLInputFileElementEvents
	/// <summary>
	/// With ClassInterfaceType.None no class interface is generated for COM clients, so the sink is
	/// reached only through the interfaces it implements, here the explicitly implemented
	/// IHTMLInputFileElementEvents.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	internal class HTMLInputFileElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLInputFileElementEvents
	{
		/// <summary>
		/// Both arguments go straight to the base class; the module, wrapper and htmlElemObj fields
		/// used by every event method below are inherited from it, not declared here.
		/// </summary>
		internal HTMLInputFileElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper) { }
		/// <summary>
		/// Returns the interface's GUID in "D" format: 32 hex digits in 8-4-4-4-12 groups separated
		/// by hyphens, without braces. Because it comes from typeof(...).GUID, it always matches
		/// the GuidAttribute on the interface declaration.
		/// </summary>
		internal override string GetGuid()
		{ 
			return typeof(IHTMLInputFileElementEvents).GUID.ToString("D");
		}	

		#region IHTMLInputFileElementEvents Members

		/// <summary>
		/// Each cancelable event works the same way: make a new args object, pass it with the
		/// element to the wrapper, then return true unless the handler set Cancel. Because the
		/// methods are explicit interface implementations, they can only be called through an
		/// IHTMLInputFileElementEvents reference, which is how a COM connection point sees the
		/// object.
		/// </summary>
		bool IHTMLInputFileElementEvents.onhelp()
		{
			// Locking on the sink lets only one event handler run on this instance at a time.
			// Monitor locks are reentrant, so a handler that raises another event on the same
			// thread enters again instead of deadlocking.
			lock (this)
			{
				try
				{
					// A new args object for each call means one event's Cancel value can never
					// carry over into the next.
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnHelp(htmlElemObj, myArg);
					// Worked example: if the handler leaves Cancel at false, the method returns
					// true; if it sets Cancel to true, the method returns false.
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					// The exception is wrapped before it is reported, and the sink itself is
					// passed as the sender. Nothing is rethrown, so no .NET exception reaches the
					// COM caller.
					module.DoError(this, ADXIEExternalException.Wrap(e));
					// After a failure the caller gets false, which is the same value a handler
					// that set Cancel would produce.
					return false;
				}
			}			
		}

		/// <summary>
		/// Click follows the cancelable pattern, so a handler can set Cancel and the sink returns
		/// false to the caller.
		/// </summary>
		bool IHTMLInputFileElementEvents.onclick()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnClick(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// The double-click result is built from the handler's Cancel flag in the same way as the
		/// single-click result.
		/// </summary>
		bool IHTMLInputFileElementEvents.ondblclick()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnDblClick(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// Key press can be cancelled, but key down and key up below have no return value and
		/// cannot.
		/// </summary>
		bool IHTMLInputFileElementEvents.onkeypress()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnKeyPress(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// The void events follow a simpler pattern: no args object is created and nothing goes
		/// back to the caller, so the handler receives only the element.
		/// </summary>
		void IHTMLInputFileElementEvents.onkeydown()
		{
			lock (this)
			{
				try
				{
					wrapper.OnKeyDown(htmlElemObj);
				}
				catch (Exception e)
				{
					// The exception is reported and then dropped. Control returns normally, so the
					// COM caller cannot tell the call failed.
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onkeyup()
		{
			lock (this)
			{
				try
				{
					wrapper.OnKeyUp(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// The mouse-out, over, move, down and up events are all notification-only: each passes
		/// just the element and cannot be cancelled from here.
		/// </summary>
		void IHTMLInputFileElementEvents.onmouseout()
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseOut(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onmouseover()
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseOver(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onmousemove()
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseMove(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onmousedown()
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseDown(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onmouseup()
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseUp(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Selection start can be cancelled, while the select notification at the end of the class
		/// is void.
		/// </summary>
		bool IHTMLInputFileElementEvents.onselectstart()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnSelectStart(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// The filter-change event is notification-only and follows the void pattern.
		/// </summary>
		void IHTMLInputFileElementEvents.onfilterchange()
		{
			lock (this)
			{
				try
				{
					wrapper.OnFilterChange(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// In the drag family, start, drag, enter, over and drop return the negated Cancel flag;
		/// end and leave are void.
		/// </summary>
		bool IHTMLInputFileElementEvents.ondragstart()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnDragStart(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// The update events come in a pair: before-update can be cancelled through the args, while
		/// after-update below is notification-only.
		/// </summary>
		bool IHTMLInputFileElementEvents.onbeforeupdate()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeUpdate(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		void IHTMLInputFileElementEvents.onafterupdate()
		{
			lock (this)
			{
				try
				{
					wrapper.OnAfterUpdate(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// The error-update result depends on the handler's Cancel flag, exactly as for
		/// before-update.
		/// </summary>
		bool IHTMLInputFileElementEvents.onerrorupdate()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnErrorUpdate(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// Row exit is cancelable, but the row-enter event that follows is void.
		/// </summary>
		bool IHTMLInputFileElementEvents.onrowexit()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnRowExit(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		void IHTMLInputFileElementEvents.onrowenter()
		{
			lock (this)
			{
				try
				{
					wrapper.OnRowEnter(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// The dataset-changed, data-available and dataset-complete events pass only the element
		/// and return nothing.
		/// </summary>
		void IHTMLInputFileElementEvents.ondatasetchanged()
		{
			lock (this)
			{
				try
				{
					wrapper.OnDatasetChanged(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.ondataavailable()
		{
			lock (this)
			{
				try
				{
					wrapper.OnDataAvailable(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.ondatasetcomplete()
		{
			lock (this)
			{
				try
				{
					wrapper.OnDatasetComplete(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Lose-capture, property-change and scroll use the void pattern and only forward the
		/// element.
		/// </summary>
		void IHTMLInputFileElementEvents.onlosecapture()
		{
			lock (this)
			{
				try
				{
					wrapper.OnLoseCapture(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onpropertychange()
		{
			lock (this)
			{
				try
				{
					wrapper.OnPropertyChange(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onscroll()
		{
			lock (this)
			{
				try
				{
					wrapper.OnScroll(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// The focus and blur events cannot be cancelled here; each just forwards the element under
		/// the lock.
		/// </summary>
		void IHTMLInputFileElementEvents.onfocus()
		{
			lock (this)
			{
				try
				{
					wrapper.OnFocus(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onblur()
		{
			lock (this)
			{
				try
				{
					wrapper.OnBlur(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Resize is a void notification, unlike resize-start further down, which takes a cancel
		/// args object.
		/// </summary>
		void IHTMLInputFileElementEvents.onresize()
		{
			lock (this)
			{
				try
				{
					wrapper.OnResize(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// The repeating drag event is cancelable, so a handler can flip the result on any single
		/// call.
		/// </summary>
		bool IHTMLInputFileElementEvents.ondrag()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnDrag(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		void IHTMLInputFileElementEvents.ondragend()
		{
			lock (this)
			{
				try
				{
					wrapper.OnDragEnd(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Drag-enter returns the inverse of the handler's Cancel value, the same as drag-over
		/// below.
		/// </summary>
		bool IHTMLInputFileElementEvents.ondragenter()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnDragEnter(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		bool IHTMLInputFileElementEvents.ondragover()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnDragOver(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// Drag-leave has no result to return, so the args object is not needed here.
		/// </summary>
		void IHTMLInputFileElementEvents.ondragleave()
		{
			lock (this)
			{
				try
				{
					wrapper.OnDragLeave(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// If the drop handler throws, the method returns false, just as if the handler had set
		/// Cancel.
		/// </summary>
		bool IHTMLInputFileElementEvents.ondrop()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnDrop(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// The clipboard events (before-cut, cut, before-copy, copy, before-paste, paste) are all
		/// cancelable, and each gets its own args object.
		/// </summary>
		bool IHTMLInputFileElementEvents.onbeforecut()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeCut(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		bool IHTMLInputFileElementEvents.oncut()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnCut(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		bool IHTMLInputFileElementEvents.onbeforecopy()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeCopy(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		bool IHTMLInputFileElementEvents.oncopy()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnCopy(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		bool IHTMLInputFileElementEvents.onbeforepaste()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnBeforePaste(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		bool IHTMLInputFileElementEvents.onpaste()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnPaste(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// A context-menu handler that sets Cancel makes this method return false.
		/// </summary>
		bool IHTMLInputFileElementEvents.oncontextmenu()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnContextMenu(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// The row-delete, row-insert and cell-change events are void and only forward the element.
		/// </summary>
		void IHTMLInputFileElementEvents.onrowsdelete()
		{
			lock (this)
			{
				try
				{
					wrapper.OnRowsDelete(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onrowsinserted()
		{
			lock (this)
			{
				try
				{
					wrapper.OnRowsInserted(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.oncellchange()
		{
			lock (this)
			{
				try
				{
					wrapper.OnCellChange(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Ready-state change passes only the element; the handler gets no args object.
		/// </summary>
		void IHTMLInputFileElementEvents.onreadystatechange()
		{
			lock (this)
			{
				try
				{
					wrapper.OnReadyStateChange(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onlayoutcomplete()
		{
			lock (this)
			{
				try
				{
					wrapper.OnLayoutComplete(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// The page, layout-complete, mouse-enter and mouse-leave events all use the void pattern.
		/// </summary>
		void IHTMLInputFileElementEvents.onpage()
		{
			lock (this)
			{
				try
				{
					wrapper.OnPage(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onmouseenter()
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseEnter(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onmouseleave()
		{
			lock (this)
			{
				try
				{
					wrapper.OnMouseLeave(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Activate and deactivate are notifications, while their before-activate and
		/// before-deactivate counterparts below are cancelable.
		/// </summary>
		void IHTMLInputFileElementEvents.onactivate()
		{
			lock (this)
			{
				try
				{
					wrapper.OnActivate(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.ondeactivate()
		{
			lock (this)
			{
				try
				{
					wrapper.OnDeactivate(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Before-deactivate returns the inverse of Cancel, so a handler that sets it makes the
		/// method return false.
		/// </summary>
		bool IHTMLInputFileElementEvents.onbeforedeactivate()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeDeactivate(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		bool IHTMLInputFileElementEvents.onbeforeactivate()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnBeforeActivate(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// Focus-in and focus-out have no result and only forward the element.
		/// </summary>
		void IHTMLInputFileElementEvents.onfocusin()
		{
			lock (this)
			{
				try
				{
					wrapper.OnFocusIn(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onfocusout()
		{
			lock (this)
			{
				try
				{
					wrapper.OnFocusOut(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onmove()
		{
			lock (this)
			{
				try
				{
					wrapper.OnMove(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Control-select and move-start are cancelable; move and move-end around them are void.
		/// </summary>
		bool IHTMLInputFileElementEvents.oncontrolselect()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnControlSelect(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		bool IHTMLInputFileElementEvents.onmovestart()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnMoveStart(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		void IHTMLInputFileElementEvents.onmoveend()
		{
			lock (this)
			{
				try
				{
					wrapper.OnMoveEnd(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Resize-start follows the cancelable pattern, while resize-end after it is void.
		/// </summary>
		bool IHTMLInputFileElementEvents.onresizestart()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnResizeStart(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		void IHTMLInputFileElementEvents.onresizeend()
		{
			lock (this)
			{
				try
				{
					wrapper.OnResizeEnd(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Mouse wheel is the one mouse event here that takes an args object and returns its
		/// negated Cancel flag.
		/// </summary>
		bool IHTMLInputFileElementEvents.onmousewheel()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnMouseWheel(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// The load, error and abort events are notification-only and run the same lock, forward
		/// and report steps.
		/// </summary>
		void IHTMLInputFileElementEvents.onload()
		{
			lock (this)
			{
				try
				{
					wrapper.OnLoad(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onerror()
		{
			lock (this)
			{
				try
				{
					// The COM onerror event goes to the wrapper's OnElementError rather than to a
					// method named OnError.
					wrapper.OnElementError(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		void IHTMLInputFileElementEvents.onabort()
		{
			lock (this)
			{
				try
				{
					wrapper.OnAbort(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Before-edit-focus is void here and cannot be cancelled through this sink.
		/// </summary>
		void IHTMLInputFileElementEvents.onbeforeeditfocus()
		{
			lock (this)
			{
				try
				{
					wrapper.OnBeforeEditFocus(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}

		/// <summary>
		/// Change is cancelable on this interface, so its result comes from the handler's Cancel
		/// flag and is false after an exception.
		/// </summary>
		bool IHTMLInputFileElementEvents.onchange()
		{
			lock (this)
			{
				try
				{
					OBDELIXCancelEventArgs myArg = new OBDELIXCancelEventArgs();
					wrapper.OnChange(htmlElemObj, myArg);
					return (!myArg.Cancel);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));
					return false;
				}
			}			
		}

		/// <summary>
		/// Select is the last event in the class and uses the void pattern.
		/// </summary>
		void IHTMLInputFileElementEvents.onselect()
		{
			lock (this)
			{
				try
				{
					wrapper.OnSelect(htmlElemObj);
				}
				catch (Exception e)
				{
					module.DoError(this, ADXIEExternalException.Wrap(e));					
				}
			}			
		}
		#endregion
	}
	#endregion

	#endregion
}
