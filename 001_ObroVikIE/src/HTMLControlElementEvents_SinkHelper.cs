/*
 * Forwards the control-element events that a COM source raises through IHTMLControlElementEvents2
 * to the same-named methods of the ADXIEHTMLEvents wrapper given at construction. Any exception
 * from the wrapper goes to module.DoError. Each handler runs under a lock on this instance, so
 * events reaching one sink from different threads are handled one at a time. Handlers declared
 * bool create a fresh OBDELIXCancelEventArgs, let the wrapper set Cancel, and return its negation;
 * void handlers only forward. Every handler releases the event object's runtime callable wrapper
 * in a finally block, so wrapper code may use that object only during its own call.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
  /// <summary>
  /// <para>Provides support for the Internet Explorer events according to standards set forth in the Component Object Model (COM) specification.</para>
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  internal class HTMLControlElementEvents_SinkHelper : ADXIEHTMLEvents_BaseLogic, IHTMLControlElementEvents2
  {

    /// <summary>
    /// Passes both arguments unchanged to ADXIEHTMLEvents_BaseLogic; every handler below reads
    /// module and wrapper from the base type, so it depends on what that constructor stores.
    /// Because the class carries ClassInterfaceType.None, COM sees no generated class interface,
    /// only the interfaces it implements, such as IHTMLControlElementEvents2.
    /// </summary>
    internal HTMLControlElementEvents_SinkHelper(ADXIEModule module, ADXIEHTMLEvents wrapper)
      : base(module, wrapper)
    {
    }

    /// <summary>
    /// Reports the identifier of the event interface this sink implements, taken from
    /// IHTMLControlElementEvents2 and not from this class, so it stays correct if the class is
    /// renamed or moved.
    /// </summary>
    internal override string GetGuid()
    {
      // Type.GUID gives the identifier tied to the interface type; the "D" format writes it as 36
      // characters, 32 hex digits in groups of 8-4-4-4-12 joined by four hyphens, with no braces.
      return typeof(IHTMLControlElementEvents2).GUID.ToString("D");
    }

    /// <summary>
    /// Cancelable handler; the other bool handlers follow this same sequence. Lock, build fresh
    /// args, call the wrapper, return !Cancel, release pEvtObj in finally, and return false if the
    /// wrapper threw.
    /// </summary>
    bool IHTMLControlElementEvents2.onhelp(object pEvtObj)
    {
      // A C# lock is reentrant on the same thread. If wrapper code causes another event to be
      // raised synchronously on this sink, the nested handler enters again instead of deadlocking.
      // A call from a different thread waits until the current handler leaves.
      lock (this)
      {
        try
        {
          // A new instance on every call means a Cancel set while handling one help event cannot
          // carry over into the next.
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          // The wrapper receives the live event object plus the args; only what it leaves in
          // Cancel affects the value returned to COM.
          wrapper.OnHelp(pEvtObj, cancelEventArgs);

          // The return inside try still runs the finally block first, so pEvtObj is released
          // before COM sees the value. Trace: wrapper sets Cancel to true, the handler returns
          // false; Cancel left false, it returns true.
          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          // Every System.Exception from the wrapper is wrapped and handed to module.DoError
          // instead of escaping into the COM caller. An exception thrown by DoError itself is not
          // caught here; the finally block still runs as it propagates.
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          // The null check skips the release when COM passes no event object. Otherwise
          // ReleaseComObject decrements the runtime callable wrapper's count; once that reaches
          // zero, further calls through the same reference throw InvalidComObjectException, so
          // wrapper code must not keep pEvtObj.
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        // Reached only after the catch path, so a failed handler reports false, the same value as
        // a handler that set Cancel.
        return false;
      }
    }

    /// <summary>
    /// Same sequence as onhelp, forwarding to OnClick. Example: a handler that sets Cancel makes
    /// this return false; one that ignores the args lets it return the negation of whatever Cancel
    /// held.
    /// </summary>
    bool IHTMLControlElementEvents2.onclick(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnClick(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Double-click counterpart of onclick; the result comes only from Cancel, or is false after an
    /// exception.
    /// </summary>
    bool IHTMLControlElementEvents2.ondblclick(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnDblClick(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Key-press events can be refused through Cancel like clicks. An exception in OnKeyPress
    /// yields false after DoError runs.
    /// </summary>
    bool IHTMLControlElementEvents2.onkeypress(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnKeyPress(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Non-cancelable handler; the void handlers below follow this pattern. No args object is built
    /// and nothing is returned, but the lock, the error routing to DoError and the release of
    /// pEvtObj in finally are the same as in the bool handlers.
    /// </summary>
    void IHTMLControlElementEvents2.onkeydown(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          // OnKeyDown receives only the event object; with no args object, its outcome cannot
          // reach the COM caller.
          wrapper.OnKeyDown(pEvtObj);
        }
        catch (System.Exception e)
        {
          // After DoError, control leaves normally, so COM sees a completed call even when the
          // wrapper failed.
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          // The release happens on both the success and the error path, and before the lock is
          // exited.
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Key-up counterpart of onkeydown; forward only, with pEvtObj released afterwards.
    /// </summary>
    void IHTMLControlElementEvents2.onkeyup(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnKeyUp(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Forwards mouse-out with no cancel result; errors end in module.DoError.
    /// </summary>
    void IHTMLControlElementEvents2.onmouseout(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnMouseOut(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Mouse-over is forwarded the same way; the event object is released even if OnMouseOver
    /// throws.
    /// </summary>
    void IHTMLControlElementEvents2.onmouseover(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnMouseOver(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Mouse-move may arrive often; each call still takes the lock, so a slow OnMouseMove delays
    /// any other event sent to this sink from another thread.
    /// </summary>
    void IHTMLControlElementEvents2.onmousemove(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnMouseMove(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Mouse-down forwards to OnMouseDown with nothing returned to COM.
    /// </summary>
    void IHTMLControlElementEvents2.onmousedown(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnMouseDown(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Mouse-up forwards to OnMouseUp; error and release handling match onkeydown.
    /// </summary>
    void IHTMLControlElementEvents2.onmouseup(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnMouseUp(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Cancelable; OnSelectStart can set Cancel so this returns false, and an exception also yields
    /// false.
    /// </summary>
    bool IHTMLControlElementEvents2.onselectstart(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnSelectStart(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Filter-change is notification only; OnFilterChange gets the event object and no args.
    /// </summary>
    void IHTMLControlElementEvents2.onfilterchange(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnFilterChange(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Cancelable drag start: Cancel true gives false, Cancel false gives true, and an exception
    /// gives false.
    /// </summary>
    bool IHTMLControlElementEvents2.ondragstart(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnDragStart(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Before-update is cancelable; a fresh args object per call keeps earlier outcomes from
    /// leaking in.
    /// </summary>
    bool IHTMLControlElementEvents2.onbeforeupdate(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnBeforeUpdate(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// After-update only notifies; there is no args object, so the wrapper cannot affect the
    /// result.
    /// </summary>
    void IHTMLControlElementEvents2.onafterupdate(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnAfterUpdate(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Error-update is cancelable and follows the onhelp sequence, returning !Cancel or false on an
    /// exception.
    /// </summary>
    bool IHTMLControlElementEvents2.onerrorupdate(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnErrorUpdate(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Row-exit can be refused: OnRowExit setting Cancel makes this return false.
    /// </summary>
    bool IHTMLControlElementEvents2.onrowexit(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnRowExit(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Row-enter is forwarded without a result; pEvtObj is released in finally.
    /// </summary>
    void IHTMLControlElementEvents2.onrowenter(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnRowEnter(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Dataset-changed notification; the wrapper exception goes to DoError and the call still
    /// completes normally.
    /// </summary>
    void IHTMLControlElementEvents2.ondatasetchanged(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnDatasetChanged(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Data-available notification forwarded to OnDataAvailable under the instance lock.
    /// </summary>
    void IHTMLControlElementEvents2.ondataavailable(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnDataAvailable(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Dataset-complete notification; same forward, error and release steps as onkeydown.
    /// </summary>
    void IHTMLControlElementEvents2.ondatasetcomplete(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnDatasetComplete(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Lose-capture notification with no cancel path.
    /// </summary>
    void IHTMLControlElementEvents2.onlosecapture(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnLoseCapture(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Property-change notification; the event object is released after OnPropertyChange returns or
    /// throws.
    /// </summary>
    void IHTMLControlElementEvents2.onpropertychange(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnPropertyChange(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Scroll events are forwarded without any way to cancel them here.
    /// </summary>
    void IHTMLControlElementEvents2.onscroll(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnScroll(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Focus notification forwarded to OnFocus.
    /// </summary>
    void IHTMLControlElementEvents2.onfocus(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnFocus(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Blur notification forwarded to OnBlur; errors end in DoError.
    /// </summary>
    void IHTMLControlElementEvents2.onblur(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnBlur(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Resize notification; only onresizestart below offers a Cancel result for resizing.
    /// </summary>
    void IHTMLControlElementEvents2.onresize(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnResize(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Cancelable drag step; each call builds its own args, so Cancel from one drag event does not
    /// affect the next.
    /// </summary>
    bool IHTMLControlElementEvents2.ondrag(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnDrag(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Drag-end is notification only, forwarded to OnDragEnd.
    /// </summary>
    void IHTMLControlElementEvents2.ondragend(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnDragEnd(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Drag-enter is cancelable: the result is !Cancel, or false after an exception.
    /// </summary>
    bool IHTMLControlElementEvents2.ondragenter(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnDragEnter(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Drag-over is cancelable by the same rule as ondragenter.
    /// </summary>
    bool IHTMLControlElementEvents2.ondragover(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnDragOver(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Drag-leave is forwarded without a result value.
    /// </summary>
    void IHTMLControlElementEvents2.ondragleave(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnDragLeave(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Drop is cancelable; a wrapper exception gives false, the same as Cancel set to true.
    /// </summary>
    bool IHTMLControlElementEvents2.ondrop(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnDrop(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Before-cut is cancelable and is forwarded to OnBeforeCut.
    /// </summary>
    bool IHTMLControlElementEvents2.onbeforecut(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnBeforeCut(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Cut is cancelable: Cancel true gives false, Cancel false gives true.
    /// </summary>
    bool IHTMLControlElementEvents2.oncut(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnCut(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Before-copy follows the cancelable sequence with OnBeforeCopy.
    /// </summary>
    bool IHTMLControlElementEvents2.onbeforecopy(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnBeforeCopy(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Copy is cancelable; pEvtObj is released before the result reaches COM.
    /// </summary>
    bool IHTMLControlElementEvents2.oncopy(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnCopy(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Before-paste is cancelable and forwarded to OnBeforePaste.
    /// </summary>
    bool IHTMLControlElementEvents2.onbeforepaste(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnBeforePaste(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Paste is cancelable: the result depends only on Cancel, or is false after an exception.
    /// </summary>
    bool IHTMLControlElementEvents2.onpaste(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnPaste(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Context-menu is cancelable; OnContextMenu setting Cancel makes this return false.
    /// </summary>
    bool IHTMLControlElementEvents2.oncontextmenu(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnContextMenu(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Rows-delete notification with no cancel path.
    /// </summary>
    void IHTMLControlElementEvents2.onrowsdelete(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnRowsDelete(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Rows-inserted notification forwarded to OnRowsInserted.
    /// </summary>
    void IHTMLControlElementEvents2.onrowsinserted(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnRowsInserted(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Cell-change notification; same steps as onkeydown.
    /// </summary>
    void IHTMLControlElementEvents2.oncellchange(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnCellChange(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Ready-state-change notification; DoError receives any wrapped exception.
    /// </summary>
    void IHTMLControlElementEvents2.onreadystatechange(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnReadyStateChange(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Layout-complete notification forwarded under the instance lock.
    /// </summary>
    void IHTMLControlElementEvents2.onlayoutcomplete(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnLayoutComplete(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Page notification forwarded to OnPage; pEvtObj released in finally.
    /// </summary>
    void IHTMLControlElementEvents2.onpage(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnPage(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Mouse-enter notification with no result value.
    /// </summary>
    void IHTMLControlElementEvents2.onmouseenter(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnMouseEnter(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Mouse-leave notification forwarded to OnMouseLeave.
    /// </summary>
    void IHTMLControlElementEvents2.onmouseleave(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnMouseLeave(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Activate notification; only onbeforeactivate below can refuse activation.
    /// </summary>
    void IHTMLControlElementEvents2.onactivate(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnActivate(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Deactivate notification; refusal is possible only through onbeforedeactivate.
    /// </summary>
    void IHTMLControlElementEvents2.ondeactivate(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnDeactivate(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Before-deactivate is cancelable: Cancel true gives false, and an exception also gives false.
    /// </summary>
    bool IHTMLControlElementEvents2.onbeforedeactivate(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnBeforeDeactivate(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Before-activate is cancelable, with a result built from a fresh args object on each call.
    /// </summary>
    bool IHTMLControlElementEvents2.onbeforeactivate(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnBeforeActivate(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Focus-in notification forwarded to OnFocusIn.
    /// </summary>
    void IHTMLControlElementEvents2.onfocusin(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnFocusIn(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Focus-out notification forwarded to OnFocusOut.
    /// </summary>
    void IHTMLControlElementEvents2.onfocusout(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnFocusOut(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Move notification; only onmovestart offers a Cancel result.
    /// </summary>
    void IHTMLControlElementEvents2.onmove(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnMove(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Control-select is cancelable and forwarded to OnControlSelect.
    /// </summary>
    bool IHTMLControlElementEvents2.oncontrolselect(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnControlSelect(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Move-start is cancelable: !Cancel is returned, or false if OnMoveStart throws.
    /// </summary>
    bool IHTMLControlElementEvents2.onmovestart(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnMoveStart(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Move-end notification with no result value.
    /// </summary>
    void IHTMLControlElementEvents2.onmoveend(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnMoveEnd(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Resize-start is cancelable; OnResizeStart setting Cancel makes this return false.
    /// </summary>
    bool IHTMLControlElementEvents2.onresizestart(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnResizeStart(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }

    /// <summary>
    /// Resize-end notification forwarded to OnResizeEnd.
    /// </summary>
    void IHTMLControlElementEvents2.onresizeend(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          wrapper.OnResizeEnd(pEvtObj);
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }
      }
    }

    /// <summary>
    /// Mouse-wheel is cancelable: Cancel true gives false, Cancel false gives true, and an
    /// exception gives false.
    /// </summary>
    bool IHTMLControlElementEvents2.onmousewheel(object pEvtObj)
    {
      lock (this)
      {
        try
        {
          OBDELIXCancelEventArgs cancelEventArgs = new OBDELIXCancelEventArgs();

          wrapper.OnMouseWheel(pEvtObj, cancelEventArgs);

          return !cancelEventArgs.Cancel;
        }
        catch (System.Exception e)
        {
          module.DoError(this, ADXIEExternalException.Wrap(e));
        }
        finally
        {
          if (pEvtObj != null)
            Marshal.ReleaseComObject(pEvtObj);
        }

        return false;
      }
    }
  }
}
