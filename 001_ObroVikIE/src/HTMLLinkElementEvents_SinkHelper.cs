/*
 * Receives link-element events from COM by implementing IHTMLLinkElementEvents2, and forwards each
 * one to the matching handler on the ADXIEHTMLEvents wrapper given at construction. Events whose
 * interface method returns bool get a new OBDELIXCancelEventArgs, and the negated Cancel flag is
 * the value handed back to the caller. Each method catches any exception from the wrapper, wraps
 * it with ADXIEExternalException.Wrap and passes it to the module's DoError, so nothing is thrown
 * back into COM. Each method also releases the event object in a finally block, which means
 * handlers may use it only while the call lasts.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.IE {
		#region HTMLLinkElementEvents_SinkHelper
	/// <summary>
	/// ClassInterfaceType.None stops the runtime from generating a class interface, so COM sees
	/// this sink only through the interfaces it implements, here IHTMLLinkElementEvents2. Every
	/// member of that interface is implemented explicitly, so the handlers are reachable only
	/// through an interface reference and not as ordinary members of the class.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
		internal class HTMLLinkElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLLinkElementEvents2 {
			/// <summary>
			/// Both arguments go straight to the base class; the methods below read them back as
			/// this.module, which receives errors, and this.wrapper, which receives the events. No
			/// other state is added here.
			/// </summary>
			internal HTMLLinkElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper) {}
			/// <summary>
			/// Returns the GUID of IHTMLLinkElementEvents2 in the "D" format: 32 hex digits split
			/// by hyphens into groups of 8-4-4-4-12, with no braces. It is read from the interface
			/// type's attribute, so it changes only if the interface declaration changes.
			/// </summary>
			internal override string GetGuid() {return typeof(IHTMLLinkElementEvents2).GUID.ToString("D");}

			#region IHTMLLinkElementEvents2 Members

			/// <summary>
			/// Template for every bool-returning event below. It creates event args, calls the
			/// wrapper, and returns true unless a handler set Cancel. It returns false if a handler
			/// threw, and it releases pEvtObj on every path.
			/// </summary>
			bool IHTMLLinkElementEvents2.onhelp(object pEvtObj) {
				try {
					// A new args object is created for each event, so a Cancel set while handling
					// one event never carries over to the next.
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnHelp(pEvtObj, eventArgs);
					// The result is the inverse of Cancel. If no handler touches the args, Cancel
					// stays false and the method returns true. If a handler sets Cancel to true,
					// the method returns false.
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					// The catch runs before the finally block, so the event object has not yet
					// been released while DoError is running. The sink itself is passed as the
					// sender.
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					// A handler that throws gives the same result to the event source as a handler
					// that cancels. Changing this value changes what the caller sees for every
					// failing handler of this event.
					return false;
				}
				finally {
					// ReleaseComObject decrements the runtime callable wrapper's reference count.
					// Once that count reaches zero, any managed use of the event object throws, so
					// a wrapper handler must not keep pEvtObj for use after it returns. The null
					// check skips release when COM passes no event object.
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Click is cancelable. For example, a handler that sets eventArgs.Cancel = true makes
			/// this method return false, and an untouched args object makes it return true.
			/// </summary>
			bool IHTMLLinkElementEvents2.onclick(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnClick(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Same cancel, error and release sequence as onhelp, routed to OnDblClick.
			/// </summary>
			bool IHTMLLinkElementEvents2.ondblclick(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnDblClick(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Key presses are cancelable here, but onkeydown and onkeyup below are void and cannot
			/// report a cancel back.
			/// </summary>
			bool IHTMLLinkElementEvents2.onkeypress(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnKeyPress(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Template for every void event below. It has no args object and no result, and a
			/// thrown exception is only reported to DoError, so the caller cannot tell that the
			/// handler failed.
			/// </summary>
			void IHTMLLinkElementEvents2.onkeydown(object pEvtObj) {
				try {
					// The event object is the only data passed on. Anything the handler needs from
					// it must be read before this call returns, because the finally block releases
					// it.
					this.wrapper.OnKeyDown(pEvtObj);
				}
				catch(System.Exception ex) {
					// The exception is swallowed after it is reported. Because the method returns
					// void, nothing reaches the event source on failure.
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					// This runs after the catch as well, so the event object is released whether
					// OnKeyDown returned normally or threw.
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Same void pattern as onkeydown, routed to OnKeyUp.
			/// </summary>
			void IHTMLLinkElementEvents2.onkeyup(object pEvtObj) {
				try {
					this.wrapper.OnKeyUp(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Mouse-out and mouse-over are void here, so handlers cannot cancel them through this
			/// sink.
			/// </summary>
			void IHTMLLinkElementEvents2.onmouseout(object pEvtObj) {
				try {
					this.wrapper.OnMouseOut(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Routed to OnMouseOver with only the event object, using the void pattern.
			/// </summary>
			void IHTMLLinkElementEvents2.onmouseover(object pEvtObj) {
				try {
					this.wrapper.OnMouseOver(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Mouse moves can arrive often. Each call still runs the full try, catch and release
			/// sequence independently of the others.
			/// </summary>
			void IHTMLLinkElementEvents2.onmousemove(object pEvtObj) {
				try {
					this.wrapper.OnMouseMove(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Mouse down and mouse up are void events; only onclick and ondblclick in this group
			/// are cancelable.
			/// </summary>
			void IHTMLLinkElementEvents2.onmousedown(object pEvtObj) {
				try {
					this.wrapper.OnMouseDown(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onmouseup(object pEvtObj) {
				try {
					this.wrapper.OnMouseUp(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Select-start is cancelable: a handler that sets Cancel makes this return false.
			/// </summary>
			bool IHTMLLinkElementEvents2.onselectstart(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnSelectStart(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Void event routed to OnFilterChange.
			/// </summary>
			void IHTMLLinkElementEvents2.onfilterchange(object pEvtObj) {
				try {
					this.wrapper.OnFilterChange(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Drag-start is cancelable. A false return is produced either by Cancel being set or
			/// by a handler throwing.
			/// </summary>
			bool IHTMLLinkElementEvents2.ondragstart(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnDragStart(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Cancelable before-update. It returns false when a handler cancels or throws.
			/// </summary>
			bool IHTMLLinkElementEvents2.onbeforeupdate(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnBeforeUpdate(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// The after-update counterpart is void and carries no cancel result.
			/// </summary>
			void IHTMLLinkElementEvents2.onafterupdate(object pEvtObj) {
				try {
					this.wrapper.OnAfterUpdate(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Cancelable error-update, using the same sequence as onhelp.
			/// </summary>
			bool IHTMLLinkElementEvents2.onerrorupdate(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnErrorUpdate(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Row-exit is cancelable, while row-enter below is void.
			/// </summary>
			bool IHTMLLinkElementEvents2.onrowexit(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnRowExit(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onrowenter(object pEvtObj) {
				try {
					this.wrapper.OnRowEnter(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// The three data events here, dataset changed, data available and dataset complete,
			/// all use the void pattern.
			/// </summary>
			void IHTMLLinkElementEvents2.ondatasetchanged(object pEvtObj) {
				try {
					this.wrapper.OnDatasetChanged(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.ondataavailable(object pEvtObj) {
				try {
					this.wrapper.OnDataAvailable(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.ondatasetcomplete(object pEvtObj) {
				try {
					this.wrapper.OnDatasetComplete(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Void event routed to OnLoseCapture.
			/// </summary>
			void IHTMLLinkElementEvents2.onlosecapture(object pEvtObj) {
				try {
					this.wrapper.OnLoseCapture(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Void event routed to OnPropertyChange. The event object is released as soon as the
			/// handler returns.
			/// </summary>
			void IHTMLLinkElementEvents2.onpropertychange(object pEvtObj) {
				try {
					this.wrapper.OnPropertyChange(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Scroll, focus, blur and resize events follow the void pattern with no result.
			/// </summary>
			void IHTMLLinkElementEvents2.onscroll(object pEvtObj) {
				try {
					this.wrapper.OnScroll(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onfocus(object pEvtObj) {
				try {
					this.wrapper.OnFocus(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onblur(object pEvtObj) {
				try {
					this.wrapper.OnBlur(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onresize(object pEvtObj) {
				try {
					this.wrapper.OnResize(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Drag is cancelable, like ondragenter, ondragover and ondrop below. Ondragend and
			/// ondragleave are void.
			/// </summary>
			bool IHTMLLinkElementEvents2.ondrag(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnDrag(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Drag-end and drag-leave only notify the wrapper and return nothing.
			/// </summary>
			void IHTMLLinkElementEvents2.ondragend(object pEvtObj) {
				try {
					this.wrapper.OnDragEnd(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			bool IHTMLLinkElementEvents2.ondragenter(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnDragEnter(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			bool IHTMLLinkElementEvents2.ondragover(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnDragOver(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.ondragleave(object pEvtObj) {
				try {
					this.wrapper.OnDragLeave(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Drop is cancelable. If a handler throws, the method returns false, the same as a
			/// cancel.
			/// </summary>
			bool IHTMLLinkElementEvents2.ondrop(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnDrop(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// The clipboard events, before-cut, cut, before-copy, copy, before-paste and paste,
			/// are all cancelable and share the onhelp sequence.
			/// </summary>
			bool IHTMLLinkElementEvents2.onbeforecut(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnBeforeCut(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			bool IHTMLLinkElementEvents2.oncut(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnCut(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			bool IHTMLLinkElementEvents2.onbeforecopy(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnBeforeCopy(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			bool IHTMLLinkElementEvents2.oncopy(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnCopy(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			bool IHTMLLinkElementEvents2.onbeforepaste(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnBeforePaste(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			bool IHTMLLinkElementEvents2.onpaste(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnPaste(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Context-menu is cancelable: a handler that sets Cancel makes this method return
			/// false.
			/// </summary>
			bool IHTMLLinkElementEvents2.oncontextmenu(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnContextMenu(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// The row and cell change events that follow are void.
			/// </summary>
			void IHTMLLinkElementEvents2.onrowsdelete(object pEvtObj) {
				try {
					this.wrapper.OnRowsDelete(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onrowsinserted(object pEvtObj) {
				try {
					this.wrapper.OnRowsInserted(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.oncellchange(object pEvtObj) {
				try {
					this.wrapper.OnCellChange(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Void event routed to OnReadyStateChange. Its exceptions are reported through DoError
			/// and not rethrown.
			/// </summary>
			void IHTMLLinkElementEvents2.onreadystatechange(object pEvtObj) {
				try {
					this.wrapper.OnReadyStateChange(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Layout-complete and page events forward only the event object.
			/// </summary>
			void IHTMLLinkElementEvents2.onlayoutcomplete(object pEvtObj) {
				try {
					this.wrapper.OnLayoutComplete(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onpage(object pEvtObj) {
				try {
					this.wrapper.OnPage(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Mouse-enter and mouse-leave are void, unlike onmousewheel further down, which is
			/// cancelable.
			/// </summary>
			void IHTMLLinkElementEvents2.onmouseenter(object pEvtObj) {
				try {
					this.wrapper.OnMouseEnter(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onmouseleave(object pEvtObj) {
				try {
					this.wrapper.OnMouseLeave(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Activate and deactivate are void. The before-activate and before-deactivate events
			/// below are cancelable.
			/// </summary>
			void IHTMLLinkElementEvents2.onactivate(object pEvtObj) {
				try {
					this.wrapper.OnActivate(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.ondeactivate(object pEvtObj) {
				try {
					this.wrapper.OnDeactivate(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Cancelable before-deactivate. It returns false when a handler cancels or throws.
			/// </summary>
			bool IHTMLLinkElementEvents2.onbeforedeactivate(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnBeforeDeactivate(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			bool IHTMLLinkElementEvents2.onbeforeactivate(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnBeforeActivate(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Focus-in and focus-out follow the void pattern.
			/// </summary>
			void IHTMLLinkElementEvents2.onfocusin(object pEvtObj) {
				try {
					this.wrapper.OnFocusIn(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onfocusout(object pEvtObj) {
				try {
					this.wrapper.OnFocusOut(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Move is void, while move-start below is cancelable and move-end is void.
			/// </summary>
			void IHTMLLinkElementEvents2.onmove(object pEvtObj) {
				try {
					this.wrapper.OnMove(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Control-select is cancelable and routed to OnControlSelect.
			/// </summary>
			bool IHTMLLinkElementEvents2.oncontrolselect(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnControlSelect(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			bool IHTMLLinkElementEvents2.onmovestart(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnMoveStart(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onmoveend(object pEvtObj) {
				try {
					this.wrapper.OnMoveEnd(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Resize-start is cancelable, while resize-end below is void.
			/// </summary>
			bool IHTMLLinkElementEvents2.onresizestart(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnResizeStart(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			void IHTMLLinkElementEvents2.onresizeend(object pEvtObj) {
				try {
					this.wrapper.OnResizeEnd(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Mouse-wheel is cancelable, using the same args, negation and release steps as
			/// onhelp.
			/// </summary>
			bool IHTMLLinkElementEvents2.onmousewheel(object pEvtObj) {
				try {
					OBDELIXCancelEventArgs eventArgs = new OBDELIXCancelEventArgs();
					this.wrapper.OnMouseWheel(pEvtObj, eventArgs);
					return !eventArgs.Cancel;
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
					return false;
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// Void event routed to OnLoad.
			/// </summary>
			void IHTMLLinkElementEvents2.onload(object pEvtObj) {
				try {
					this.wrapper.OnLoad(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			/// <summary>
			/// The interface's onerror is routed to the wrapper's OnElementError and not to a
			/// method named OnError. Exceptions thrown there are still reported through
			/// module.DoError like those of every other event.
			/// </summary>
			void IHTMLLinkElementEvents2.onerror(object pEvtObj) {
				try {
					this.wrapper.OnElementError(pEvtObj);
				}
				catch(System.Exception ex) {
					this.module.DoError(this, ADXIEExternalException.Wrap(ex));
				}
				finally {
					if(pEvtObj != null) Marshal.ReleaseComObject(pEvtObj);
				}
			}

			#endregion
		}
		#endregion
}
