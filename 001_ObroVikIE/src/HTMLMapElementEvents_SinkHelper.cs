/*
 * Forwards map-element events arriving from COM through IHTMLMapEvents2 to the matching handler on
 * the inherited wrapper object. Every event method has the same shape: call the wrapper, hand any
 * exception to the inherited module's DoError instead of letting it reach the COM caller, and
 * release the event object in a finally block. Methods returning bool create a fresh
 * OBDELIXCancelEventArgs, let the wrapper set Cancel, and return its negation; if the wrapper
 * throws they return false. GetGuid overrides a base member and returns the interface IID as a
 * hyphenated string.
 */
namespace ObroVik.IE{

/// <summary>
/// ClassInterfaceType.None means no class interface is generated for COM, so callers reach this
/// object only through the interfaces it implements, such as IHTMLMapEvents2.
/// </summary>
[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
internal class HTMLMapElementEvents_SinkHelper: ADXIEHTMLEvents_BaseLogic, IHTMLMapEvents2{
	
    /// <summary>
    /// Keeps no state of its own: module and wrapper go to the base constructor, and the event
    /// methods below use the module and wrapper members inherited from that base.
    /// </summary>
    internal HTMLMapElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper): base(module, wrapper){
    }
	
	/// <summary>
	/// Returns the IID declared on IHTMLMapEvents2 in "D" format: 32 hex digits in five
	/// hyphen-separated groups, 36 characters, with no braces.
	/// </summary>
	internal override string GetGuid() {
		return typeof(IHTMLMapEvents2).GUID.ToString("D");
	}
	
	/// <summary>
	/// The bool goes back to the COM caller: true when the wrapper left Cancel false, and false
	/// when it set Cancel or threw.
	/// </summary>
	bool IHTMLMapEvents2.onhelp(object pEvtObj){
		try
        {
            // A new args object per call means a Cancel set while handling one event never carries
            // over into the next event.
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnHelp(pEvtObj, args);
            // The return expression is evaluated before the finally block runs, so pEvtObj is
            // released after the wrapper returns but before control reaches COM.
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			// Catching here keeps managed exceptions from crossing back into COM; Wrap converts
			// the exception first, and the caller then receives false from the last line.
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			// ReleaseComObject lowers the reference count of the runtime callable wrapper, so
			// handlers must be done with pEvtObj when they return. Once the count reaches zero,
			// further calls through it fail. The null check skips the release when COM passed no
			// event object.
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  // Reached only after the catch block has run, so a failing help handler gives the same
	  // result as one that set Cancel.
	  return false;
	}
	
	/// <summary>
	/// Example: if OnClick sets args.Cancel to true, the method returns !true, which is false; if
	/// it leaves Cancel untouched, the method returns true.
	/// </summary>
	bool IHTMLMapEvents2.onclick(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnClick(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  // Like onhelp, a click handler that throws is reported to DoError and answered with false.
	  return false;
	}
	
	/// <summary>
	/// OnDblClick gets the same args instance whose Cancel is read back after it returns, so
	/// setting Cancel after the handler returns has no effect.
	/// </summary>
	bool IHTMLMapEvents2.ondblclick(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnDblClick(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Key presses can be vetoed here, unlike onkeydown and onkeyup below, which return nothing to
	/// COM.
	/// </summary>
	bool IHTMLMapEvents2.onkeypress(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnKeyPress(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Void handlers get no args object, so the wrapper cannot veto the event. After an exception,
	/// the method ends once the finally block has released pEvtObj.
	/// </summary>
	void IHTMLMapEvents2.onkeydown(object pEvtObj){
		try
        {
            wrapper.OnKeyDown(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			// The release still runs when OnKeyDown throws, because DoError runs in the catch
			// block and this line runs in the finally block.
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// The order in which key-up and key-down arrive is set by the COM caller, because this class
	/// forwards each one as it comes.
	/// </summary>
	void IHTMLMapEvents2.onkeyup(object pEvtObj){
		try
        {
            wrapper.OnKeyUp(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// There is no return value, so nothing OnMouseOut does is visible to the COM caller except its
	/// side effects.
	/// </summary>
	void IHTMLMapEvents2.onmouseout(object pEvtObj){
		try
        {
            wrapper.OnMouseOut(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Same forward, report and release pattern as onmouseout. A fault in one mouse handler does
	/// not stop later events from being forwarded.
	/// </summary>
	void IHTMLMapEvents2.onmouseover(object pEvtObj){
		try
        {
            wrapper.OnMouseOver(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// The only per-call work here is the forward and the release. No args object is allocated for
	/// mouse moves.
	/// </summary>
	void IHTMLMapEvents2.onmousemove(object pEvtObj){
		try
        {
            wrapper.OnMouseMove(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Mouse-down carries no veto here, even though onclick above can be cancelled.
	/// </summary>
	void IHTMLMapEvents2.onmousedown(object pEvtObj){
		try
        {
            wrapper.OnMouseDown(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// OnMouseUp receives the event object before it is released, and it must not keep that object
	/// past its return.
	/// </summary>
	void IHTMLMapEvents2.onmouseup(object pEvtObj){
		try
        {
            wrapper.OnMouseUp(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Example: if OnSelectStart throws, the catch calls DoError, the finally releases pEvtObj, and
	/// execution falls through to return false.
	/// </summary>
	bool IHTMLMapEvents2.onselectstart(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnSelectStart(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// OnFilterChange gets the raw event object, and pEvtObj is released whether the handler
	/// succeeds or fails.
	/// </summary>
	void IHTMLMapEvents2.onfilterchange(object pEvtObj){
		try
        {
            wrapper.OnFilterChange(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Returning false from the args means the drag start was cancelled, as seen from the COM
	/// caller.
	/// </summary>
	bool IHTMLMapEvents2.ondragstart(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnDragStart(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Only the before-update event can be vetoed; the matching onafterupdate below is void.
	/// </summary>
	bool IHTMLMapEvents2.onbeforeupdate(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeUpdate(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// An exception here is reported but cannot change the outcome of the update, because nothing
	/// is returned.
	/// </summary>
	void IHTMLMapEvents2.onafterupdate(object pEvtObj){
		try
        {
            wrapper.OnAfterUpdate(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// The error-update event is cancellable, so a handler that sets Cancel makes this return
	/// false.
	/// </summary>
	bool IHTMLMapEvents2.onerrorupdate(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnErrorUpdate(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Row exit can be refused through Cancel, while the matching onrowenter below has no veto.
	/// </summary>
	bool IHTMLMapEvents2.onrowexit(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnRowExit(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// OnRowEnter gets no cancel arguments, because the interface method returns void.
	/// </summary>
	void IHTMLMapEvents2.onrowenter(object pEvtObj){
		try
        {
            wrapper.OnRowEnter(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// The data-set events below (changed, available, complete) are all void forwards with the same
	/// release in the finally block.
	/// </summary>
	void IHTMLMapEvents2.ondatasetchanged(object pEvtObj){
		try
        {
            wrapper.OnDatasetChanged(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// OnDataAvailable must read anything it needs from pEvtObj before returning, because the
	/// object is released right after.
	/// </summary>
	void IHTMLMapEvents2.ondataavailable(object pEvtObj){
		try
        {
            wrapper.OnDataAvailable(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// A failure in OnDatasetComplete goes only to DoError; the COM caller sees a normal return.
	/// </summary>
	void IHTMLMapEvents2.ondatasetcomplete(object pEvtObj){
		try
        {
            wrapper.OnDatasetComplete(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Losing capture is reported without any veto path.
	/// </summary>
	void IHTMLMapEvents2.onlosecapture(object pEvtObj){
		try
        {
            wrapper.OnLoseCapture(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// OnPropertyChange gets the event object directly; no cancel arguments are created for it.
	/// </summary>
	void IHTMLMapEvents2.onpropertychange(object pEvtObj){
		try
        {
            wrapper.OnPropertyChange(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Scroll notifications are void, so the handler's only output is its side effects.
	/// </summary>
	void IHTMLMapEvents2.onscroll(object pEvtObj){
		try
        {
            wrapper.OnScroll(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Focus and blur below are void; only onbeforeactivate and onbeforedeactivate further down can
	/// refuse an activation change.
	/// </summary>
	void IHTMLMapEvents2.onfocus(object pEvtObj){
		try
        {
            wrapper.OnFocus(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Same pattern as onfocus: forward, report any exception, then release.
	/// </summary>
	void IHTMLMapEvents2.onblur(object pEvtObj){
		try
        {
            wrapper.OnBlur(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Resize is void here, while onresizestart further down can be cancelled.
	/// </summary>
	void IHTMLMapEvents2.onresize(object pEvtObj){
		try
        {
            wrapper.OnResize(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Each drag step gets its own args. Example: if Cancel is set on one ondrag call, that call
	/// returns false, and the next call starts with Cancel false again.
	/// </summary>
	bool IHTMLMapEvents2.ondrag(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnDrag(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// The drag end has no veto; it follows the cancellable drag events above.
	/// </summary>
	void IHTMLMapEvents2.ondragend(object pEvtObj){
		try
        {
            wrapper.OnDragEnd(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Drag enter is cancellable. The value from the args is the only way the wrapper can influence
	/// the COM caller.
	/// </summary>
	bool IHTMLMapEvents2.ondragenter(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnDragEnter(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Drag-over results are computed separately for each call, just as for ondrag.
	/// </summary>
	bool IHTMLMapEvents2.ondragover(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnDragOver(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Drag leave returns nothing, so unlike ondragenter it cannot be refused.
	/// </summary>
	void IHTMLMapEvents2.ondragleave(object pEvtObj){
		try
        {
            wrapper.OnDragLeave(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Drop is cancellable. A handler that throws makes this return false, the same result as an
	/// explicit cancel.
	/// </summary>
	bool IHTMLMapEvents2.ondrop(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnDrop(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// The clipboard pairs below (cut, copy, paste, each with a before event) are all cancellable,
	/// so each step can be refused separately.
	/// </summary>
	bool IHTMLMapEvents2.onbeforecut(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeCut(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Cancelling oncut is separate from onbeforecut, because each call creates its own args.
	/// </summary>
	bool IHTMLMapEvents2.oncut(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnCut(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Same cancel-and-negate pattern as onbeforecut, applied to copy.
	/// </summary>
	bool IHTMLMapEvents2.onbeforecopy(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeCopy(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Example: if OnCopy leaves Cancel false, the method returns true; if OnCopy sets it, the
	/// method returns false.
	/// </summary>
	bool IHTMLMapEvents2.oncopy(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnCopy(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Before-paste is cancellable through its own args instance.
	/// </summary>
	bool IHTMLMapEvents2.onbeforepaste(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnBeforePaste(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// OnPaste follows the same pattern, and the event object is released before the bool reaches
	/// COM.
	/// </summary>
	bool IHTMLMapEvents2.onpaste(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnPaste(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// The context menu can be suppressed by setting Cancel, which makes this return false.
	/// </summary>
	bool IHTMLMapEvents2.oncontextmenu(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnContextMenu(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// The row and cell change events that follow are void forwards with no cancel arguments.
	/// </summary>
	void IHTMLMapEvents2.onrowsdelete(object pEvtObj){
		try
        {
            wrapper.OnRowsDelete(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// If OnRowsInserted throws, the exception is reported and the object is released; COM sees a
	/// normal return.
	/// </summary>
	void IHTMLMapEvents2.onrowsinserted(object pEvtObj){
		try
        {
            wrapper.OnRowsInserted(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// OnCellChange must finish using pEvtObj before it returns.
	/// </summary>
	void IHTMLMapEvents2.oncellchange(object pEvtObj){
		try
        {
            wrapper.OnCellChange(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Ready-state changes are forwarded without a veto.
	/// </summary>
	void IHTMLMapEvents2.onreadystatechange(object pEvtObj){
		try
        {
            wrapper.OnReadyStateChange(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Layout completion has no return value, so only DoError records a failing handler.
	/// </summary>
	void IHTMLMapEvents2.onlayoutcomplete(object pEvtObj){
		try
        {
            wrapper.OnLayoutComplete(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Same void pattern as onlayoutcomplete.
	/// </summary>
	void IHTMLMapEvents2.onpage(object pEvtObj){
		try
        {
            wrapper.OnPage(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Mouse enter and leave below are void, like onmouseover and onmouseout.
	/// </summary>
	void IHTMLMapEvents2.onmouseenter(object pEvtObj){
		try
        {
            wrapper.OnMouseEnter(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Forward, report and release, with nothing returned to the caller.
	/// </summary>
	void IHTMLMapEvents2.onmouseleave(object pEvtObj){
		try
        {
            wrapper.OnMouseLeave(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Activate and deactivate are void; the cancellable steps are onbeforeactivate and
	/// onbeforedeactivate below.
	/// </summary>
	void IHTMLMapEvents2.onactivate(object pEvtObj){
		try
        {
            wrapper.OnActivate(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// OnDeactivate cannot stop deactivation, because this method returns nothing.
	/// </summary>
	void IHTMLMapEvents2.ondeactivate(object pEvtObj){
		try
        {
            wrapper.OnDeactivate(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Setting Cancel here makes the method return false, refusing the deactivation as far as the
	/// return value goes.
	/// </summary>
	bool IHTMLMapEvents2.onbeforedeactivate(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeDeactivate(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Same pattern for activation: a new args object, Cancel negated, and false if the handler
	/// throws.
	/// </summary>
	bool IHTMLMapEvents2.onbeforeactivate(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeActivate(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Focus-in and focus-out below are void forwards.
	/// </summary>
	void IHTMLMapEvents2.onfocusin(object pEvtObj){
		try
        {
            wrapper.OnFocusIn(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Same pattern as onfocusin.
	/// </summary>
	void IHTMLMapEvents2.onfocusout(object pEvtObj){
		try
        {
            wrapper.OnFocusOut(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Move notifications after each step are void; only onmovestart below is cancellable.
	/// </summary>
	void IHTMLMapEvents2.onmove(object pEvtObj){
		try
        {
            wrapper.OnMove(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Control selection can be refused through Cancel.
	/// </summary>
	bool IHTMLMapEvents2.oncontrolselect(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnControlSelect(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// If OnMoveStart sets Cancel, this returns false.
	/// </summary>
	bool IHTMLMapEvents2.onmovestart(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnMoveStart(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// Move end returns nothing, so it pairs with the cancellable onmovestart above only through
	/// the wrapper's own state.
	/// </summary>
	void IHTMLMapEvents2.onmoveend(object pEvtObj){
		try
        {
            wrapper.OnMoveEnd(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Resize start is cancellable, while onresize and onresizeend are void.
	/// </summary>
	bool IHTMLMapEvents2.onresizestart(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnResizeStart(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  return false;
	}
	
	/// <summary>
	/// OnResizeEnd gets no cancel arguments.
	/// </summary>
	void IHTMLMapEvents2.onresizeend(object pEvtObj){
		try
        {
            wrapper.OnResizeEnd(pEvtObj);
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	}
	
	/// <summary>
	/// Wheel events can be vetoed. Example: if the handler sets Cancel, this returns false; if it
	/// leaves Cancel false, it returns true.
	/// </summary>
	bool IHTMLMapEvents2.onmousewheel(object pEvtObj){
		try
        {
            OBDELIXCancelEventArgs args = new OBDELIXCancelEventArgs();
            wrapper.OnMouseWheel(pEvtObj, args);
            return !args.Cancel;
        }
        catch(System.Exception ex)
		{
			module.DoError(this, ADXIEExternalException.Wrap(ex));
		}
		finally
		{
			if(pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
		}
	  // Reached only after an exception reported through DoError, so a failing wheel handler is
	  // answered as cancelled.
	  return false;
	}
	
}

}
