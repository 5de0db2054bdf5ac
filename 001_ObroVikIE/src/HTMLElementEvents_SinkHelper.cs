/*
 * Receives MSHTML element events through IHTMLElementEvents2 and forwards each one to the matching
 * On handler on wrapper. Interface methods that return bool build a fresh OBDELIXCancelEventArgs,
 * let the handler set Cancel, and return its negation, so a cancel becomes false. Every method
 * passes a handler exception, wrapped by ADXIEExternalException.Wrap, to module.DoError instead of
 * letting it reach the COM caller, and a cancelable event whose handler throws returns false. A
 * finally block in every method releases the event object, so it is valid only while the handler
 * runs.
 */
namespace ObroVik.IE {

  // ***********************************************************************
  //  HTMLElementEvents_SinkHelper
  // ***********************************************************************
  [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
  internal class HTMLElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, mshtml.IHTMLElementEvents2 {

    /// <summary>
    /// Does no work of its own: module and wrapper go to the base constructor. The interface
    /// methods below use the wrapper member to dispatch events and the module member to report
    /// handler errors.
    /// </summary>
    internal HTMLElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper)
      : base(module, wrapper) {
    }
	
    /// <summary>
    /// Returns the interface identifier through Type.GUID, which reads the interop type's
    /// GuidAttribute, so the value follows the referenced mshtml interop assembly instead of a
    /// literal in this class.
    /// </summary>
    internal override string GetGuid() {
        // The D format gives 32 hexadecimal digits in five hyphen-separated groups with no braces;
        // a string compared with this one needs the same layout to match.
        return typeof(mshtml.IHTMLElementEvents2).GUID.ToString("D");
    }

    #region IHTMLElementEvents2 Members

    #region IHTMLElementEvents2 Members

    /// <summary>
    /// Cancelable pattern shared by every bool member of this class: build the args, call the
    /// handler, return the negated Cancel flag. The bool goes back to MSHTML as the result of the
    /// event call.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.onhelp(object pEvtObj) {
        try {
            // A new args object for each call keeps a Cancel set during one event from carrying
            // into the next event or into a later call of the same handler.
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnHelp(pEvtObj, e);
            // The return value is computed before the finally block runs, so Cancel is read while
            // pEvtObj is still live. Worked case: if the handler sets Cancel to true, the method
            // returns false; if the handler leaves Cancel false, it returns true.
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            // The release runs on the normal, cancel and exception paths alike. ReleaseComObject
            // lowers the runtime callable wrapper's reference count, so a handler that keeps
            // pEvtObj for later use may find the object already detached. The null test skips the
            // call when no event object arrives.
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        // Reached only when the handler threw, because a normal run leaves through the return
        // inside the try block; a failed handler therefore yields false, the same result as an
        // explicit cancel.
        return false;
    }
    bool mshtml.IHTMLElementEvents2.onclick(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            // Click dispatch follows the onhelp pattern exactly: the handler receives the raw
            // event object and may cancel through e.
            wrapper.OnClick(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        // As in every cancelable member, this fallback return runs only after DoError has received
        // the wrapped exception.
        return false;
    }
    bool mshtml.IHTMLElementEvents2.ondblclick(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnDblClick(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// Of the three keyboard events, only key press takes the cancel path. onkeydown and onkeyup
    /// below return nothing, and their handlers get no args object.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.onkeypress(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnKeyPress(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// Void pattern used by every non-cancelable member: call the handler with the event object
    /// only, report any exception through DoError, and release the object. MSHTML gets no result
    /// back, so a handler failure is reported but has no effect on the event's outcome.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onkeydown(object pEvtObj) {
        try {
            // The handler gets pEvtObj directly, and the object is released right after this call,
            // so anything the handler needs from it must be read before the handler returns.
            wrapper.OnKeyDown(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onkeyup(object pEvtObj) {
        try {
            wrapper.OnKeyUp(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// onmouseout, onmouseover, onmousemove, onmousedown and onmouseup all use the void pattern, so
    /// a handler cannot cancel any of them.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onmouseout(object pEvtObj) {
        try {
            wrapper.OnMouseOut(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            // Each void member repeats this null check and release. A new member added here needs
            // the same finally block, or its event objects stay referenced until their runtime
            // callable wrappers are collected.
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onmouseover(object pEvtObj) {
        try {
            wrapper.OnMouseOver(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onmousemove(object pEvtObj) {
        try {
            wrapper.OnMouseMove(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onmousedown(object pEvtObj) {
        try {
            wrapper.OnMouseDown(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onmouseup(object pEvtObj) {
        try {
            wrapper.OnMouseUp(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Selection start can be cancelled: a handler that sets Cancel makes this method return false.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.onselectstart(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnSelectStart(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// Filter change only notifies, and the handler has no way to change the result.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onfilterchange(object pEvtObj) {
        try {
            wrapper.OnFilterChange(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// ondragstart, ondrag, ondragenter, ondragover and ondrop take the cancel path. ondragend and
    /// ondragleave further down use the void pattern.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.ondragstart(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnDragStart(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// The data update members differ: onbeforeupdate and onerrorupdate can be cancelled, while
    /// onafterupdate only notifies.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.onbeforeupdate(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeUpdate(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    void mshtml.IHTMLElementEvents2.onafterupdate(object pEvtObj) {
        try {
            wrapper.OnAfterUpdate(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    bool mshtml.IHTMLElementEvents2.onerrorupdate(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnErrorUpdate(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// Row exit can be cancelled, but row enter just below cannot, so the wrapper handlers are
    /// called with different argument lists.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.onrowexit(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnRowExit(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    void mshtml.IHTMLElementEvents2.onrowenter(object pEvtObj) {
        try {
            wrapper.OnRowEnter(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// ondatasetchanged, ondataavailable and ondatasetcomplete each forward only the event object.
    /// </summary>
    void mshtml.IHTMLElementEvents2.ondatasetchanged(object pEvtObj) {
        try {
            wrapper.OnDatasetChanged(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.ondataavailable(object pEvtObj) {
        try {
            wrapper.OnDataAvailable(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.ondatasetcomplete(object pEvtObj) {
        try {
            wrapper.OnDatasetComplete(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onlosecapture(object pEvtObj) {
        try {
            wrapper.OnLoseCapture(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onpropertychange(object pEvtObj) {
        try {
            wrapper.OnPropertyChange(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Scroll only notifies here, unlike onmousewheel further down, which can be cancelled.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onscroll(object pEvtObj) {
        try {
            wrapper.OnScroll(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onfocus(object pEvtObj) {
        try {
            wrapper.OnFocus(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onblur(object pEvtObj) {
        try {
            wrapper.OnBlur(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Resize only notifies. Of the related members, onresizestart can be cancelled and onresizeend
    /// cannot.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onresize(object pEvtObj) {
        try {
            wrapper.OnResize(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Drag can be cancelled while the operation runs, and the fallback to false after a handler
    /// exception applies here too.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.ondrag(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnDrag(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// Drag end and drag leave carry no args object, so a handler cannot change their outcome.
    /// </summary>
    void mshtml.IHTMLElementEvents2.ondragend(object pEvtObj) {
        try {
            wrapper.OnDragEnd(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    bool mshtml.IHTMLElementEvents2.ondragenter(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnDragEnter(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    bool mshtml.IHTMLElementEvents2.ondragover(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnDragOver(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    void mshtml.IHTMLElementEvents2.ondragleave(object pEvtObj) {
        try {
            wrapper.OnDragLeave(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Drop is the last of the cancelable drag members.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.ondrop(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnDrop(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// The six clipboard members from onbeforecut to onpaste all take the cancel path, each with
    /// its own args object. Cancelling a before-event therefore does not set Cancel on the matching
    /// cut, copy or paste call.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.onbeforecut(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeCut(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    bool mshtml.IHTMLElementEvents2.oncut(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnCut(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    bool mshtml.IHTMLElementEvents2.onbeforecopy(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeCopy(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    bool mshtml.IHTMLElementEvents2.oncopy(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnCopy(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    bool mshtml.IHTMLElementEvents2.onbeforepaste(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnBeforePaste(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    bool mshtml.IHTMLElementEvents2.onpaste(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnPaste(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// Context menu can be cancelled. Its handler sees the same event object that MSHTML passed in,
    /// and that object is released once this method finishes.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.oncontextmenu(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnContextMenu(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// Row deletion, row insertion and cell change notifications each forward only the event
    /// object.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onrowsdelete(object pEvtObj) {
        try {
            wrapper.OnRowsDelete(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onrowsinserted(object pEvtObj) {
        try {
            wrapper.OnRowsInserted(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.oncellchange(object pEvtObj) {
        try {
            wrapper.OnCellChange(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Ready state change is void here. The handler gets no args object, and any exception it
    /// throws ends in DoError.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onreadystatechange(object pEvtObj) {
        try {
            wrapper.OnReadyStateChange(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onlayoutcomplete(object pEvtObj) {
        try {
            wrapper.OnLayoutComplete(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onpage(object pEvtObj) {
        try {
            wrapper.OnPage(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Mouse enter and mouse leave follow the same void pattern as mouse over and mouse out.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onmouseenter(object pEvtObj) {
        try {
            wrapper.OnMouseEnter(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onmouseleave(object pEvtObj) {
        try {
            wrapper.OnMouseLeave(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Activation events come in pairs: onactivate and ondeactivate only notify, while
    /// onbeforedeactivate and onbeforeactivate below can be cancelled.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onactivate(object pEvtObj) {
        try {
            wrapper.OnActivate(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.ondeactivate(object pEvtObj) {
        try {
            wrapper.OnDeactivate(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Cancelable counterpart of ondeactivate, with a fresh args object and the same fallback to
    /// false when the handler fails.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.onbeforedeactivate(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeDeactivate(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    bool mshtml.IHTMLElementEvents2.onbeforeactivate(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeActivate(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    /// <summary>
    /// Focus in and focus out are void, like onfocus and onblur above.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onfocusin(object pEvtObj) {
        try {
            wrapper.OnFocusIn(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    void mshtml.IHTMLElementEvents2.onfocusout(object pEvtObj) {
        try {
            wrapper.OnFocusOut(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Move only notifies. onmovestart below can be cancelled, and onmoveend cannot.
    /// </summary>
    void mshtml.IHTMLElementEvents2.onmove(object pEvtObj) {
        try {
            wrapper.OnMove(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Control selection can be cancelled through the args object, in the same way as selection
    /// start.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.oncontrolselect(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnControlSelect(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    bool mshtml.IHTMLElementEvents2.onmovestart(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnMoveStart(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    void mshtml.IHTMLElementEvents2.onmoveend(object pEvtObj) {
        try {
            wrapper.OnMoveEnd(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    bool mshtml.IHTMLElementEvents2.onresizestart(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnResizeStart(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }
    void mshtml.IHTMLElementEvents2.onresizeend(object pEvtObj) {
        try {
            wrapper.OnResizeEnd(pEvtObj);
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
    }
    /// <summary>
    /// Mouse wheel takes the cancel path, unlike the mouse move and button events above. As in the
    /// other cancelable members, it returns false if the handler throws and releases pEvtObj in
    /// every case.
    /// </summary>
    bool mshtml.IHTMLElementEvents2.onmousewheel(object pEvtObj) {
        try {
            OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
            wrapper.OnMouseWheel(pEvtObj, e);
            return !e.Cancel;
        }
        catch (System.Exception ex) { module.DoError(this, ADXIEExternalException.Wrap(ex)); }
        finally {
            if (pEvtObj != null)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
        }
        return false;
    }

    #endregion


    #endregion
  }
}
