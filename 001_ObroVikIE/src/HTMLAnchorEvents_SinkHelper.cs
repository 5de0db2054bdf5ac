/*
 * Receives the browser's anchor-element events through the IHTMLAnchorEvents2 COM event interface
 * and forwards each one to the matching method of the ADXIEHTMLEvents wrapper given at
 * construction. Every handler follows one pattern: it locks this instance, calls the wrapper,
 * reports any exception to the module's DoError after wrapping it with
 * ADXIEExternalException.Wrap, and in a finally block releases the event object with
 * Marshal.ReleaseComObject. Handlers whose interface method returns bool create a fresh
 * OBDELIXCancelEventArgs, pass it to the wrapper, and turn its Cancel flag into the answer for the
 * browser. The other handlers pass only the event object. GetGuid supplies the identifier of the
 * event interface in hyphenated text form.
 */
namespace ObroVik.IE {

/// <summary>
///   <para>Provides sink helper class for the HTMLAnchorEvents2.</para>
///  </summary>
[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
internal class HTMLAnchorEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLAnchorEvents2 {
  /// <summary>
  /// Both arguments go straight to the base constructor. The module and wrapper members that every
  /// handler reads are not declared in this class, so they come from ADXIEHTMLEvents_BaseLogic.
  /// </summary>
  internal HTMLAnchorEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper)
      : base(module, wrapper) {}

  /// <summary>
  /// Format "D" gives 32 hexadecimal digits in 8-4-4-4-12 groups joined by hyphens, with no braces.
  /// The value is read from the IHTMLAnchorEvents2 type at run time, so it always matches the
  /// interface this class implements.
  /// </summary>
  internal override string GetGuid() {
    return typeof(IHTMLAnchorEvents2).GUID.ToString("D");
  }

  /// <summary>
  /// This is a cancellable event: the wrapper's OnHelp gets the raw event object together with a
  /// new OBDELIXCancelEventArgs whose Cancel flag decides the result.
  /// </summary>
  bool IHTMLAnchorEvents2.onhelp(object pEvtObj) {
    // Locking this instance makes calls on this sink run one at a time across threads, and the
    // lock is held while the wrapper runs. Monitor locks are reentrant, so an event raised again
    // on the same thread from inside a handler enters at once. Another thread waits until the
    // handler returns. Any other code that locks this same object shares the lock.
    lock(this) {
      try {
        // A new args object is built for every call, so Cancel always starts untouched and nothing
        // carries over from an earlier event.
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnHelp(pEvtObj, e);
        // The value goes back to the browser: true lets the default action go ahead and false
        // cancels it. A handler that sets Cancel to true therefore yields false, while a new
        // OBDELIXCancelEventArgs that no handler touches yields true.
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        // An exception thrown in the try block is wrapped and handed to the module instead of
        // being rethrown here. Control then passes the finally block and reaches the return false
        // below.
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        // This block runs on every path, after the return expression has been evaluated, so
        // e.Cancel is read before the release. ReleaseComObject lowers the reference count of the
        // event object's runtime callable wrapper. Once the count reaches zero, any later use
        // throws InvalidComObjectException, so a handler must not keep pEvtObj for use after it
        // returns. A null event object is still passed to the wrapper; only the release is
        // skipped.
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      // This line is reached only when something in the try block threw. Worked case: OnHelp
      // throws, DoError is called, the finally releases pEvtObj, and the browser gets false. That
      // cancels the default action, the same result as a handler setting Cancel to true.
      return false;
    }
  }

  /// <summary>
  /// This follows the same cancellable pattern as onhelp but is routed to OnClick. Returning false
  /// asks the browser to skip its default handling of the click on this anchor.
  /// </summary>
  bool IHTMLAnchorEvents2.onclick(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnClick(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        // An error while handling the click also ends in the false below, so a failing handler
        // blocks the click's default action instead of letting it go ahead.
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// The double-click event follows the same pattern. Its args object is separate from the one used
  /// for the single click that comes before it, so a Cancel set for the click has no effect here.
  /// </summary>
  bool IHTMLAnchorEvents2.ondblclick(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnDblClick(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// This is a cancellable key event. Its args object is independent of those used for the
  /// non-cancellable onkeydown and onkeyup below.
  /// </summary>
  bool IHTMLAnchorEvents2.onkeypress(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnKeyPress(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// This is a non-cancellable event: the interface method returns nothing, so OnKeyDown receives
  /// only the event object and there is no fallback return after the catch.
  /// </summary>
  void IHTMLAnchorEvents2.onkeydown(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnKeyDown(pEvtObj);
      }
      catch(System.Exception exception) {
        // With no return value, a reported error changes nothing for the browser beyond the
        // DoError call. The release in the finally block still runs.
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onkeyup(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnKeyUp(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// Mouse movement events from here through onmouseup are all void forwards with the same lock,
  /// report and release steps.
  /// </summary>
  void IHTMLAnchorEvents2.onmouseout(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnMouseOut(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onmouseover(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnMouseOver(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onmousemove(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnMouseMove(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onmousedown(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnMouseDown(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onmouseup(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnMouseUp(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// When Cancel is set to true the browser gets false, which refuses the selection start. An
  /// untouched args object lets the selection begin.
  /// </summary>
  bool IHTMLAnchorEvents2.onselectstart(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnSelectStart(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// This void forward uses the same lock, report and release steps as the other void handlers.
  /// </summary>
  void IHTMLAnchorEvents2.onfilterchange(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnFilterChange(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// This is cancellable like ondragstart's siblings below. Each drag phase gets its own args
  /// object, so a veto here does not carry into ondrag or ondrop.
  /// </summary>
  bool IHTMLAnchorEvents2.ondragstart(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnDragStart(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// The wrapper can veto this "before" update through Cancel. The matching onafterupdate further
  /// down is void and cannot change the outcome.
  /// </summary>
  bool IHTMLAnchorEvents2.onbeforeupdate(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnBeforeUpdate(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  void IHTMLAnchorEvents2.onafterupdate(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnAfterUpdate(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// This is cancellable. An exception thrown while handling an update error is itself only
  /// reported through DoError and produces false.
  /// </summary>
  bool IHTMLAnchorEvents2.onerrorupdate(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnErrorUpdate(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// Leaving a row can be vetoed through Cancel, while the onrowenter handler that follows is void
  /// and only forwards the event object.
  /// </summary>
  bool IHTMLAnchorEvents2.onrowexit(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnRowExit(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  void IHTMLAnchorEvents2.onrowenter(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnRowEnter(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// The dataset notifications from here through ondatasetcomplete are void forwards and give the
  /// wrapper no way to affect the browser.
  /// </summary>
  void IHTMLAnchorEvents2.ondatasetchanged(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnDatasetChanged(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.ondataavailable(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnDataAvailable(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.ondatasetcomplete(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnDatasetComplete(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onlosecapture(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnLoseCapture(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// This void forward releases the event object after the wrapper returns, so the wrapper must
  /// read any changed-property details during the call.
  /// </summary>
  void IHTMLAnchorEvents2.onpropertychange(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnPropertyChange(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onscroll(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnScroll(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onfocus(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnFocus(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onblur(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnBlur(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onresize(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnResize(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// This is cancellable during the drag itself. A Cancel value of true or a thrown exception both
  /// make this call return false.
  /// </summary>
  bool IHTMLAnchorEvents2.ondrag(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnDrag(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// The end of a drag cannot be vetoed; only the event object is forwarded.
  /// </summary>
  void IHTMLAnchorEvents2.ondragend(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnDragEnd(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  bool IHTMLAnchorEvents2.ondragenter(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnDragEnter(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// This uses the same cancellable pattern as ondragenter. A new args object is built on every
  /// call, so repeated drag-over events each start with Cancel untouched.
  /// </summary>
  bool IHTMLAnchorEvents2.ondragover(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnDragOver(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// Leaving a drop target is reported without an args object, so the wrapper cannot affect it
  /// through the return value.
  /// </summary>
  void IHTMLAnchorEvents2.ondragleave(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnDragLeave(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// This is the last cancellable step of the drag sequence. An untouched args object yields true
  /// and lets the browser's default drop handling proceed.
  /// </summary>
  bool IHTMLAnchorEvents2.ondrop(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnDrop(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// The before and main clipboard events are both cancellable here. Each gets its own args object,
  /// so a Cancel set in onbeforecut does not carry into oncut, and the same holds for the copy and
  /// paste pairs below.
  /// </summary>
  bool IHTMLAnchorEvents2.onbeforecut(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnBeforeCut(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  bool IHTMLAnchorEvents2.oncut(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnCut(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  bool IHTMLAnchorEvents2.onbeforecopy(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnBeforeCopy(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  bool IHTMLAnchorEvents2.oncopy(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnCopy(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  bool IHTMLAnchorEvents2.onbeforepaste(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnBeforePaste(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  bool IHTMLAnchorEvents2.onpaste(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnPaste(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// Setting Cancel to true returns false, which asks the browser to skip its default context-menu
  /// handling for this anchor.
  /// </summary>
  bool IHTMLAnchorEvents2.oncontextmenu(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnContextMenu(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// The row and cell data notifications from here through oncellchange are void forwards.
  /// </summary>
  void IHTMLAnchorEvents2.onrowsdelete(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnRowsDelete(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onrowsinserted(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnRowsInserted(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.oncellchange(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnCellChange(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// This void forward is called once per notification the browser sends, and each call releases
  /// its own event object.
  /// </summary>
  void IHTMLAnchorEvents2.onreadystatechange(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnReadyStateChange(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onlayoutcomplete(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnLayoutComplete(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onpage(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnPage(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// The enter and leave handlers are void forwards, unlike the cancellable onmousewheel at the
  /// end.
  /// </summary>
  void IHTMLAnchorEvents2.onmouseenter(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnMouseEnter(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onmouseleave(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnMouseLeave(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onactivate(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnActivate(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.ondeactivate(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnDeactivate(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// The "before" activation events can be vetoed through Cancel, while onactivate and ondeactivate
  /// above cannot.
  /// </summary>
  bool IHTMLAnchorEvents2.onbeforedeactivate(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnBeforeDeactivate(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  bool IHTMLAnchorEvents2.onbeforeactivate(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnBeforeActivate(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// The focus-in and focus-out handlers are void forwards, separate from the onfocus and onblur
  /// handlers earlier in this class.
  /// </summary>
  void IHTMLAnchorEvents2.onfocusin(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnFocusIn(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onfocusout(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnFocusOut(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  void IHTMLAnchorEvents2.onmove(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnMove(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// This is cancellable. A thrown exception returns false, the same as a vetoed control selection.
  /// </summary>
  bool IHTMLAnchorEvents2.oncontrolselect(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnControlSelect(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  /// <summary>
  /// The start of a move can be vetoed; onmove and onmoveend are void and only report the move.
  /// </summary>
  bool IHTMLAnchorEvents2.onmovestart(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnMoveStart(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  void IHTMLAnchorEvents2.onmoveend(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnMoveEnd(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// The start of a resize can be vetoed, while onresize and onresizeend forward without an args
  /// object.
  /// </summary>
  bool IHTMLAnchorEvents2.onresizestart(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnResizeStart(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }

  void IHTMLAnchorEvents2.onresizeend(object pEvtObj) {
    lock(this) {
      try {
        this.wrapper.OnResizeEnd(pEvtObj);
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
    }
  }

  /// <summary>
  /// This is the last handler and uses the same cancellable pattern: Cancel set to true or an
  /// exception thrown in the try block both make the browser receive false.
  /// </summary>
  bool IHTMLAnchorEvents2.onmousewheel(object pEvtObj) {
    lock(this) {
      try {
        OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
        this.wrapper.OnMouseWheel(pEvtObj, e);
        return !e.Cancel;
      }
      catch(System.Exception exception) {
        this.module.DoError(this, ADXIEExternalException.Wrap(exception));
      }
      finally {
        // Even here the release runs after e.Cancel has been read, so the return value never
        // depends on the event object once it has been released.
        if (pEvtObj != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(pEvtObj);
      }
      return false;
    }
  }
}
}
