/*
 * Receives HTML element events from COM and forwards each one to a shared ADXIEHTMLEvents wrapper,
 * with one sink class per event interface. Each interface method wraps a single wrapper call in
 * try/catch, and any exception is passed through ADXIEExternalException.Wrap and handed to
 * module.DoError. Methods that return bool build a fresh OBDELIXCancelEventArgs, let the handler
 * set Cancel, and answer with its negation, so false is the result both for a cancel and for a
 * handler failure. The object-element sink gets an event object on each call and releases it in a
 * finally block. The option-button sink's methods take no arguments and pass the inherited
 * htmlElemObj member instead. GetGuid overrides a base member and reports, as a hyphenated string,
 * the interface ID each sink implements.
 */
namespace ObroVik.IE{

#region HTMLObjectElementEvents_SinkHelper
/// <summary>
/// ClassInterfaceType.None stops COM interop from generating a class interface, so COM clients
/// reach this object only through the interfaces it implements, here IHTMLObjectElementEvents2.
/// Those members are implemented explicitly, so they cannot be called through a plain class
/// reference either.
/// </summary>
[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
internal class HTMLObjectElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLObjectElementEvents2 {

    /// <summary>
    /// The constructor has no body of its own and passes module and wrapper straight to the base
    /// class. Every event method below reads them back as the inherited module and wrapper members.
    /// A null wrapper makes every forwarded call throw, and that exception then lands in
    /// module.DoError.
    /// </summary>
    internal HTMLObjectElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper){}

    /// <summary>
    /// Returns the IID of IHTMLObjectElementEvents2, read from its type metadata and formatted with
    /// the "D" specifier. That format is 32 hex digits in five hyphen-separated groups with no
    /// braces, 36 characters in all.
    /// </summary>
    internal override string GetGuid(){
        return typeof(IHTMLObjectElementEvents2).GUID.ToString("D");
    }

    /// <summary>
    /// Cancelable event: a new OBDELIXCancelEventArgs is created on each call, so a Cancel set
    /// during one event never carries into the next. The handler receives the COM event object and
    /// the args, and the method returns the inverse of Cancel. For example, a handler that sets
    /// Cancel = true makes the method return false, and one that leaves Cancel false gets true.
    /// </summary>
    bool IHTMLObjectElementEvents2.onbeforeupdate(object pEvtObj){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeUpdate(pEvtObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            // Each failure is passed through ADXIEExternalException.Wrap before it reaches
            // module.DoError, and this sink instance is passed along as the first argument.
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            // The finally block runs after the return value above has been computed, so the
            // handler can use pEvtObj for its whole call. The runtime callable wrapper is then
            // released whether the handler returned normally, cancelled or threw. Handlers should
            // not keep pEvtObj for later use, because a wrapper whose count reaches zero throws on
            // any further call.
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
        // Reached only when the catch block ran, because the normal path has already returned. A
        // handler exception therefore answers false, the same result a cancel gives.
        return false;
    }
    /// <summary>
    /// Notification-only event: there is no args object and no result, so the handler can observe
    /// the event but not veto it. pEvtObj is still released in the finally block, as in the
    /// cancelable methods.
    /// </summary>
    void IHTMLObjectElementEvents2.onafterupdate(object pEvtObj){
        try {
            wrapper.OnAfterUpdate(pEvtObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
    }
    /// <summary>
    /// Same cancel-to-bool mapping as onbeforeupdate, forwarding to OnErrorUpdate with its own
    /// fresh args.
    /// </summary>
    bool IHTMLObjectElementEvents2.onerrorupdate(object pEvtObj){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnErrorUpdate(pEvtObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
        return false;
    }
    /// <summary>
    /// The handler for OnRowExit turns the result to false by setting Cancel on the args it
    /// receives.
    /// </summary>
    bool IHTMLObjectElementEvents2.onrowexit(object pEvtObj){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnRowExit(pEvtObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
        return false;
    }
    /// <summary>
    /// From here through onreadystatechange, each event is forwarded without an args object. In
    /// this sink only onbeforeupdate, onerrorupdate, onrowexit and onerror take one.
    /// </summary>
    void IHTMLObjectElementEvents2.onrowenter(object pEvtObj){
        try {
            wrapper.OnRowEnter(pEvtObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
    }
    void IHTMLObjectElementEvents2.ondatasetchanged(object pEvtObj){
        try {
            wrapper.OnDatasetChanged(pEvtObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
    }
    void IHTMLObjectElementEvents2.ondataavailable(object pEvtObj){
        try {
            wrapper.OnDataAvailable(pEvtObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
    }
    void IHTMLObjectElementEvents2.ondatasetcomplete(object pEvtObj){
        try {
            wrapper.OnDatasetComplete(pEvtObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
    }
    void IHTMLObjectElementEvents2.onrowsdelete(object pEvtObj){
        try {
            wrapper.OnRowsDelete(pEvtObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
    }
    void IHTMLObjectElementEvents2.onrowsinserted(object pEvtObj){
        try {
            wrapper.OnRowsInserted(pEvtObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
    }
    void IHTMLObjectElementEvents2.oncellchange(object pEvtObj){
        try {
            wrapper.OnCellChange(pEvtObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
    }
    /// <summary>
    /// onreadystatechange is the last notification in this sink. Like the others, it releases
    /// pEvtObj after the handler whether or not the handler threw.
    /// </summary>
    void IHTMLObjectElementEvents2.onreadystatechange(object pEvtObj){
        try {
            wrapper.OnReadyStateChange(pEvtObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
    }
    /// <summary>
    /// The COM name onerror is forwarded to OnObjectError. The option-button sink below sends its
    /// own onerror to OnElementError and returns nothing, so changing one error path does not
    /// affect the other.
    /// </summary>
    bool IHTMLObjectElementEvents2.onerror(object pEvtObj){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnObjectError(pEvtObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally {
            if (pEvtObj != null){System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);}
        }
        return false;
    }
}
#endregion HTMLObjectElementEvents_SinkHelper
	
	
#region HTMLOptionButtonElementEvents_SinkHelper
/// <summary>
/// Same interop setup as the object sink, but exposing IHTMLOptionButtonElementEvents instead.
/// </summary>
[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
internal class HTMLOptionButtonElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLOptionButtonElementEvents {

    /// <summary>
    /// Takes the same two arguments as the object sink and passes them straight to the base class.
    /// This sink declares no state of its own.
    /// </summary>
    internal HTMLOptionButtonElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper) : base(module, wrapper){}

    /// <summary>
    /// Reports the IID of IHTMLOptionButtonElementEvents in the same hyphenated form, so the two
    /// sink classes give back different IDs.
    /// </summary>
    internal override string GetGuid(){
        return typeof(IHTMLOptionButtonElementEvents).GUID.ToString("D");
    }
    
    /// <summary>
    /// The methods of this interface receive no event object, so each handler is given the
    /// inherited htmlElemObj member instead. That same member is passed for every event, and
    /// nothing in these methods releases it, unlike pEvtObj in the sink above.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.onhelp(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnHelp(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        // As in the object sink, a handler exception falls through the catch to this false result.
        // There is no finally block here because no per-call COM object needs releasing.
        return false;
    }
    /// <summary>
    /// onclick uses the same cancel mapping. The only object OnClick receives is htmlElemObj,
    /// together with the args.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.onclick(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnClick(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.ondblclick(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnDblClick(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    /// <summary>
    /// onkeypress is cancelable, while onkeydown and onkeyup below are not. Moving a handler
    /// between them changes whether it has a Cancel to set at all.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.onkeypress(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnKeyPress(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    /// <summary>
    /// The key and mouse notifications from onkeydown to onmouseup are void. An exception is
    /// reported through module.DoError, but nothing is returned to the caller.
    /// </summary>
    void IHTMLOptionButtonElementEvents.onkeydown(){
        try {
            wrapper.OnKeyDown(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onkeyup(){
        try {
            wrapper.OnKeyUp(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onmouseout(){
        try {
            wrapper.OnMouseOut(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onmouseover(){
        try {
            wrapper.OnMouseOver(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onmousemove(){
        try {
            wrapper.OnMouseMove(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onmousedown(){
        try {
            wrapper.OnMouseDown(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onmouseup(){
        try {
            wrapper.OnMouseUp(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// onselectstart answers true unless the handler sets Cancel. With a fresh args object each
    /// time, the result depends only on this call's handler.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.onselectstart(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnSelectStart(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    void IHTMLOptionButtonElementEvents.onfilterchange(){
        try {
            wrapper.OnFilterChange(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// ondragstart is the first of the cancelable drag events; see the note at ondrag for how the
    /// drag events split.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.ondragstart(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnDragStart(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    /// <summary>
    /// OnBeforeUpdate is the same wrapper method the object sink calls, but here its first argument
    /// is htmlElemObj rather than a per-call event object that is released afterward. A handler
    /// shared by both sinks therefore gets two different kinds of first argument.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.onbeforeupdate(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeUpdate(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    void IHTMLOptionButtonElementEvents.onafterupdate(){
        try {
            wrapper.OnAfterUpdate(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    bool IHTMLOptionButtonElementEvents.onerrorupdate(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnErrorUpdate(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.onrowexit(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnRowExit(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    void IHTMLOptionButtonElementEvents.onrowenter(){
        try {
            wrapper.OnRowEnter(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.ondatasetchanged(){
        try {
            wrapper.OnDatasetChanged(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.ondataavailable(){
        try {
            wrapper.OnDataAvailable(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.ondatasetcomplete(){
        try {
            wrapper.OnDatasetComplete(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onlosecapture(){
        try {
            wrapper.OnLoseCapture(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// onpropertychange only notifies. The handler gets htmlElemObj and no args, so it has no
    /// result to affect.
    /// </summary>
    void IHTMLOptionButtonElementEvents.onpropertychange(){
        try {
            wrapper.OnPropertyChange(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onscroll(){
        try {
            wrapper.OnScroll(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onfocus(){
        try {
            wrapper.OnFocus(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onblur(){
        try {
            wrapper.OnBlur(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onresize(){
        try {
            wrapper.OnResize(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// The drag events split into cancelable and notification-only. ondragstart, ondrag,
    /// ondragenter, ondragover and ondrop return the inverse of Cancel, while ondragend and
    /// ondragleave only notify.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.ondrag(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnDrag(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    void IHTMLOptionButtonElementEvents.ondragend(){
        try {
            wrapper.OnDragEnd(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    bool IHTMLOptionButtonElementEvents.ondragenter(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnDragEnter(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.ondragover(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnDragOver(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    void IHTMLOptionButtonElementEvents.ondragleave(){
        try {
            wrapper.OnDragLeave(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    bool IHTMLOptionButtonElementEvents.ondrop(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnDrop(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    /// <summary>
    /// The clipboard pairs onbeforecut/oncut, onbeforecopy/oncopy and onbeforepaste/onpaste are all
    /// cancelable. Each call gets its own args object, so cancelling the "before" event does not
    /// set Cancel on the matching second event.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.onbeforecut(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeCut(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.oncut(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnCut(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.onbeforecopy(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeCopy(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.oncopy(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnCopy(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.onbeforepaste(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnBeforePaste(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.onpaste(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnPaste(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    /// <summary>
    /// oncontextmenu returns false when the handler sets Cancel or throws, and true otherwise.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.oncontextmenu(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnContextMenu(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    /// <summary>
    /// The data notifications onrowsdelete, onrowsinserted and oncellchange carry no args object in
    /// this sink either. They reach the same wrapper methods as in the object sink, but with
    /// htmlElemObj as the argument.
    /// </summary>
    void IHTMLOptionButtonElementEvents.onrowsdelete(){
        try {
            wrapper.OnRowsDelete(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onrowsinserted(){
        try {
            wrapper.OnRowsInserted(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.oncellchange(){
        try {
            wrapper.OnCellChange(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onreadystatechange(){
        try {
            wrapper.OnReadyStateChange(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// onlayoutcomplete and onpage only notify, each forwarding htmlElemObj to its own wrapper
    /// method.
    /// </summary>
    void IHTMLOptionButtonElementEvents.onlayoutcomplete(){
        try {
            wrapper.OnLayoutComplete(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onpage(){
        try {
            wrapper.OnPage(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// onmouseenter and onmouseleave are notification-only, in contrast to onmousewheel further
    /// down, which is cancelable.
    /// </summary>
    void IHTMLOptionButtonElementEvents.onmouseenter(){
        try {
            wrapper.OnMouseEnter(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onmouseleave(){
        try {
            wrapper.OnMouseLeave(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onactivate(){
        try {
            wrapper.OnActivate(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.ondeactivate(){
        try {
            wrapper.OnDeactivate(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// onbeforedeactivate and onbeforeactivate are cancelable, while onactivate, ondeactivate,
    /// onfocusin and onfocusout only notify.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.onbeforedeactivate(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeDeactivate(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.onbeforeactivate(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnBeforeActivate(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    void IHTMLOptionButtonElementEvents.onfocusin(){
        try {
            wrapper.OnFocusIn(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onfocusout(){
        try {
            wrapper.OnFocusOut(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// In this group, oncontrolselect, onmovestart, onresizestart and onmousewheel are cancelable,
    /// while onmove, onmoveend and onresizeend are not.
    /// </summary>
    void IHTMLOptionButtonElementEvents.onmove(){
        try {
            wrapper.OnMove(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    bool IHTMLOptionButtonElementEvents.oncontrolselect(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnControlSelect(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    bool IHTMLOptionButtonElementEvents.onmovestart(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnMoveStart(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    void IHTMLOptionButtonElementEvents.onmoveend(){
        try {
            wrapper.OnMoveEnd(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    bool IHTMLOptionButtonElementEvents.onresizestart(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnResizeStart(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    void IHTMLOptionButtonElementEvents.onresizeend(){
        try {
            wrapper.OnResizeEnd(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    bool IHTMLOptionButtonElementEvents.onmousewheel(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnMouseWheel(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    /// <summary>
    /// onload only notifies. An exception from OnLoad is reported but produces no result.
    /// </summary>
    void IHTMLOptionButtonElementEvents.onload(){
        try {
            wrapper.OnLoad(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// Unlike the object sink's onerror, this one is void and calls OnElementError, so its handler
    /// has no Cancel to set.
    /// </summary>
    void IHTMLOptionButtonElementEvents.onerror(){
        try {
            wrapper.OnElementError(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onabort(){
        try {
            wrapper.OnAbort(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    void IHTMLOptionButtonElementEvents.onbeforeeditfocus(){
        try {
            wrapper.OnBeforeEditFocus(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
    /// <summary>
    /// onchange is cancelable in this interface even though onselect below is not. The handler's
    /// Cancel alone decides the bool, and an exception makes it false.
    /// </summary>
    bool IHTMLOptionButtonElementEvents.onchange(){
        try {
            OBDELIXCancelEventArgs _OBDELIXCancelEventArgs = new OBDELIXCancelEventArgs();
            wrapper.OnChange(htmlElemObj, _OBDELIXCancelEventArgs);
            return !_OBDELIXCancelEventArgs.Cancel;
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        return false;
    }
    /// <summary>
    /// onselect, the last event in this sink, is notification-only. As in every method here, an
    /// exception goes to module.DoError with this sink passed as the first argument.
    /// </summary>
    void IHTMLOptionButtonElementEvents.onselect(){
        try {
            wrapper.OnSelect(htmlElemObj);
        }
        catch (System.Exception e){
            module.DoError(this, ADXIEExternalException.Wrap(e));
        }
    }
}
#endregion
}
