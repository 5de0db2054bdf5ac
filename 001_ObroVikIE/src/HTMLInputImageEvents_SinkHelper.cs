/*
 * Receives the event callbacks that an image input element raises through the
 * IHTMLInputImageEvents interface and forwards each one to the matching method on the inherited
 * wrapper, passing the element object held in htmlElemObj. Callbacks that the interface declares
 * as returning bool create a fresh OBDELIXCancelEventArgs for the wrapper to fill in and return
 * the negation of its Cancel flag. Void callbacks only forward the notification. Each callback
 * catches any exception, wraps it with ADXIEExternalException.Wrap and reports it through
 * module.DoError, so no exception leaves the callback. In the bool callbacks that error path
 * returns false.
 */
using System;
using System.Windows.Forms;
using SHDocVw;
using mshtml;

namespace ObroVik.IE
{
    /// <summary>
    /// With ClassInterfaceType.None, COM gets no generated class interface for this type, so
    /// callers reach the object only through the interfaces it implements, here
    /// IHTMLInputImageEvents.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    internal class HTMLInputImageEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLInputImageEvents
    {
        #region Constructor & GetGuid
        /// <summary>
        /// Hands module and wrapper to the base class. Every callback below reads module, wrapper
        /// and htmlElemObj as inherited members, because this class declares no fields of its own.
        /// </summary>
        internal HTMLInputImageEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper) { }

        /// <summary>
        /// Returns the interface identifier of IHTMLInputImageEvents, taken from the type's Guid
        /// metadata. The "D" format gives 32 hex digits grouped 8-4-4-4-12 with hyphens and no
        /// braces.
        /// </summary>
        internal override string GetGuid()
        {
            return typeof(IHTMLInputImageEvents).GUID.ToString("D");
        }
        #endregion

        #region Event handlers
		/// <summary>
		/// This is the shape of every bool callback here. A new args object is built on each call,
		/// so a Cancel flag set during one event cannot carry into the next. The wrapper may set
		/// Cancel, and the negated value is returned. For example, if OnHelp sets Cancel to true,
		/// onhelp returns false, and if it leaves Cancel false, onhelp returns true.
		/// </summary>
		bool IHTMLInputImageEvents.onhelp()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnHelp(htmlElemObj,	aCancelArgs);

				// The return value goes back to the event source, where false is the usual way for
				// an HTML event handler to ask that the element's default action be cancelled.
				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				// The exception is reported and not rethrown, so control falls through to the
				// return below.
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			// This line runs only after an exception. A failing handler therefore returns false,
			// the same result as one that set Cancel.
			return false;
		}

		/// <summary>
		/// Click is cancellable here. If OnClick sets Cancel to true, onclick returns false.
		/// </summary>
		bool IHTMLInputImageEvents.onclick()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnClick(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			// If OnClick throws, DoError receives the wrapped exception and the click is answered
			// with false, as if it had been cancelled.
			return false;
		}

		bool IHTMLInputImageEvents.ondblclick()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDblClick(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Keypress returns bool and so goes through the cancel-args path. Keydown and keyup below
		/// are void, so only keypress can be cancelled from the wrapper.
		/// </summary>
		bool IHTMLInputImageEvents.onkeypress()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnKeyPress(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// This is the shape of every void callback here. The wrapper is notified with no cancel
		/// argument, and a throw is only reported through DoError, with no value going back to the
		/// event source.
		/// </summary>
		void IHTMLInputImageEvents.onkeydown()
		{
			try 
			{
				wrapper.OnKeyDown(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onkeyup()
		{
			try 
			{
				wrapper.OnKeyUp(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Mouseout, mouseover, mousemove, mousedown and mouseup are all void, so the wrapper
		/// observes them but cannot cancel them through this sink.
		/// </summary>
		void IHTMLInputImageEvents.onmouseout()
		{
			try 
			{
				wrapper.OnMouseOut(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onmouseover()
		{
			try 
			{
				wrapper.OnMouseOver(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onmousemove()
		{
			try 
			{
				wrapper.OnMouseMove(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onmousedown()
		{
			try 
			{
				wrapper.OnMouseDown(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onmouseup()
		{
			try 
			{
				wrapper.OnMouseUp(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Selectstart is cancellable. A wrapper that sets Cancel makes this return false.
		/// </summary>
		bool IHTMLInputImageEvents.onselectstart()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnSelectStart(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Filterchange is forwarded with the element only, with no cancel argument.
		/// </summary>
		void IHTMLInputImageEvents.onfilterchange()
		{
			try 
			{
				wrapper.OnFilterChange(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Dragstart uses a fresh args object like the other bool callbacks. A handler exception
		/// returns false, the same result as setting Cancel.
		/// </summary>
		bool IHTMLInputImageEvents.ondragstart()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDragStart(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Beforeupdate is cancellable, while its counterpart onafterupdate below is void.
		/// </summary>
		bool IHTMLInputImageEvents.onbeforeupdate()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeUpdate(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Afterupdate is forwarded only. A throw from OnAfterUpdate goes to DoError and the method
		/// returns normally.
		/// </summary>
		void IHTMLInputImageEvents.onafterupdate()
		{
			try 
			{
				wrapper.OnAfterUpdate(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Errorupdate returns bool, so both a Cancel set by the wrapper and an exception inside it
		/// produce false.
		/// </summary>
		bool IHTMLInputImageEvents.onerrorupdate()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnErrorUpdate(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Rowexit is cancellable, while onrowenter below is a plain notification.
		/// </summary>
		bool IHTMLInputImageEvents.onrowexit()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnRowExit(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		void IHTMLInputImageEvents.onrowenter()
		{
			try 
			{
				wrapper.OnRowEnter(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Datasetchanged, dataavailable and datasetcomplete are void, and each forwards only
		/// htmlElemObj.
		/// </summary>
		void IHTMLInputImageEvents.ondatasetchanged()
		{
			try 
			{
				wrapper.OnDatasetChanged(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.ondataavailable()
		{
			try 
			{
				wrapper.OnDataAvailable(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.ondatasetcomplete()
		{
			try 
			{
				wrapper.OnDatasetComplete(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onlosecapture()
		{
			try 
			{
				wrapper.OnLoseCapture(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Propertychange is forwarded with the element alone. Any detail about which property
		/// changed would have to come from the element or the wrapper, since nothing else is
		/// passed.
		/// </summary>
		void IHTMLInputImageEvents.onpropertychange()
		{
			try 
			{
				wrapper.OnPropertyChange(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onscroll()
		{
			try 
			{
				wrapper.OnScroll(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onfocus()
		{
			try 
			{
				wrapper.OnFocus(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onblur()
		{
			try 
			{
				wrapper.OnBlur(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Resize is void, while onresizestart further down is the cancellable member of the resize
		/// group.
		/// </summary>
		void IHTMLInputImageEvents.onresize()
		{
			try 
			{
				wrapper.OnResize(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Drag is cancellable, and each call gets its own args object.
		/// </summary>
		bool IHTMLInputImageEvents.ondrag()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDrag(htmlElemObj,	aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Dragend is void, so it can only be observed and not cancelled.
		/// </summary>
		void IHTMLInputImageEvents.ondragend()
		{
			try 
			{
				wrapper.OnDragEnd(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Dragenter returns !Cancel. With Cancel left false it returns true.
		/// </summary>
		bool IHTMLInputImageEvents.ondragenter()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDragEnter(htmlElemObj,aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Dragover follows the same cancel pattern. Because a handler exception also returns
		/// false, an error inside OnDragOver has the same result as cancelling.
		/// </summary>
		bool IHTMLInputImageEvents.ondragover()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDragOver(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Dragleave is a plain notification with no cancel argument.
		/// </summary>
		void IHTMLInputImageEvents.ondragleave()
		{
			try 
			{
				wrapper.OnDragLeave(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Drop is cancellable. If OnDrop sets Cancel to true, ondrop returns false.
		/// </summary>
		bool IHTMLInputImageEvents.ondrop()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnDrop(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Beforecut and cut are both cancellable, and each builds its own args object, so
		/// cancelling one has no effect on the Cancel flag seen by the other.
		/// </summary>
		bool IHTMLInputImageEvents.onbeforecut()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeCut(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		bool IHTMLInputImageEvents.oncut()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnCut(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Beforecopy and copy follow the same pairing as cut, with a separate args object per
		/// callback.
		/// </summary>
		bool IHTMLInputImageEvents.onbeforecopy()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeCopy(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		bool IHTMLInputImageEvents.oncopy()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnCopy(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Beforepaste is cancellable, independent of the onpaste callback that follows.
		/// </summary>
		bool IHTMLInputImageEvents.onbeforepaste()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforePaste(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		bool IHTMLInputImageEvents.onpaste()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnPaste(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Contextmenu is cancellable. If OnContextMenu sets Cancel to true, this returns false.
		/// </summary>
		bool IHTMLInputImageEvents.oncontextmenu()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnContextMenu(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Rowsdelete, rowsinserted and cellchange are void notifications that forward only the
		/// element.
		/// </summary>
		void IHTMLInputImageEvents.onrowsdelete()
		{
			try 
			{
				wrapper.OnRowsDelete(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onrowsinserted()
		{
			try 
			{
				wrapper.OnRowsInserted(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.oncellchange()
		{
			try 
			{
				wrapper.OnCellChange(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Readystatechange passes only htmlElemObj. Nothing here reads the element's state, so any
		/// such check happens in the wrapper.
		/// </summary>
		void IHTMLInputImageEvents.onreadystatechange()
		{
			try 
			{
				wrapper.OnReadyStateChange(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onlayoutcomplete()
		{
			try 
			{
				wrapper.OnLayoutComplete(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onpage()
		{
			try 
			{
				wrapper.OnPage(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Mouseenter and mouseleave are void, like the other mouse movement callbacks.
		/// </summary>
		void IHTMLInputImageEvents.onmouseenter()
		{
			try 
			{
				wrapper.OnMouseEnter(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onmouseleave()
		{
			try 
			{
				wrapper.OnMouseLeave(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Activate and deactivate are notifications. Only their "before" counterparts below return
		/// bool.
		/// </summary>
		void IHTMLInputImageEvents.onactivate()
		{
			try 
			{
				wrapper.OnActivate(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.ondeactivate()
		{
			try 
			{
				wrapper.OnDeactivate(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Beforedeactivate is cancellable. A false result comes either from the wrapper setting
		/// Cancel or from an exception reported through DoError.
		/// </summary>
		bool IHTMLInputImageEvents.onbeforedeactivate()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeDeactivate(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Beforeactivate uses the same pattern. Cancel set to true makes it return false.
		/// </summary>
		bool IHTMLInputImageEvents.onbeforeactivate()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnBeforeActivate(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Focusin and focusout are void and forward the element alone.
		/// </summary>
		void IHTMLInputImageEvents.onfocusin()
		{
			try 
			{
				wrapper.OnFocusIn(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onfocusout()
		{
			try 
			{
				wrapper.OnFocusOut(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		void IHTMLInputImageEvents.onmove()
		{
			try 
			{
				wrapper.OnMove(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Controlselect is cancellable. If OnControlSelect sets Cancel to true, this returns
		/// false.
		/// </summary>
		bool IHTMLInputImageEvents.oncontrolselect()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnControlSelect(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Movestart is the cancellable start of the move group, while onmove and onmoveend are
		/// void.
		/// </summary>
		bool IHTMLInputImageEvents.onmovestart()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnMoveStart(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		void IHTMLInputImageEvents.onmoveend()
		{
			try 
			{
				wrapper.OnMoveEnd(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Resizestart is cancellable. An exception inside OnResizeStart returns false, the same
		/// result as cancelling.
		/// </summary>
		bool IHTMLInputImageEvents.onresizestart()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnResizeStart(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Resizeend is void and ends the resize group.
		/// </summary>
		void IHTMLInputImageEvents.onresizeend()
		{
			try 
			{
				wrapper.OnResizeEnd(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Mousewheel is the only mouse callback here that returns bool, so it is the only one the
		/// wrapper can cancel through this sink.
		/// </summary>
		bool IHTMLInputImageEvents.onmousewheel()
		{
			try 
			{
				OBDELIXCancelEventArgs aCancelArgs = new OBDELIXCancelEventArgs();
				wrapper.OnMouseWheel(htmlElemObj, aCancelArgs);

				return !aCancelArgs.Cancel;
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
			return false;
		}

		/// <summary>
		/// Load is a notification with no cancel argument.
		/// </summary>
		void IHTMLInputImageEvents.onload()
		{
			try 
			{
				wrapper.OnLoad(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// The interface's onerror is routed to OnElementError, not to a method named OnError, so
		/// the wrapper handles it under that name.
		/// </summary>
		void IHTMLInputImageEvents.onerror()
		{
			try 
			{
				wrapper.OnElementError(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Abort is void and forwards only the element.
		/// </summary>
		void IHTMLInputImageEvents.onabort()
		{
			try 
			{
				wrapper.OnAbort(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}

		/// <summary>
		/// Beforeeditfocus is declared void in this interface, so despite its "before" name the
		/// wrapper gets no cancel argument and can only observe it.
		/// </summary>
		void IHTMLInputImageEvents.onbeforeeditfocus()
		{
			try 
			{
				wrapper.OnBeforeEditFocus(htmlElemObj);
			}
			catch (Exception ex)
			{
				module.DoError(this, ADXIEExternalException.Wrap(ex));
			}
		}        
        #endregion
    }
}
