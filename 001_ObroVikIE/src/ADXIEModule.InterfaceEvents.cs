/*
 * Routes each web-browser event subscription on the module to the browser's COM connection point
 * through per-handler sink helpers, one accessor pair per event of ADXIEWebBrowserEvents_Event.
 * Every add accessor wraps the handler in a new ADXIEWebBrowserEvents2_SinkHelper, appends it to
 * m_aEventSinkHelpers and, when m_ConnectionPoint is set, calls Advise with the helper and stores
 * the returned cookie in it. Every remove accessor finds the first helper whose field for that
 * event equals the handler, removes it from the list and calls Unadvise with its cookie. When that
 * removal empties the list, the connection point wrapper is released and both shared fields are
 * set to null. From then on every accessor in the file returns at its first null check, so no
 * later subscription takes effect.
 */
using System;
using System.Reflection;
using System.Resources;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace ObroVik.IE
{
	//  ***********************************************************************
	/// <summary>
	///   Represents the OBDELIX IE Module which is a main entry point for Internet Explorer extension support
	/// </summary>
	//  ***********************************************************************

	public partial class ADXIEModule : Component, IObjectWithSite, ADXIEWebBrowserEvents_Event
	{
	/// <summary>
	/// Every event in this file repeats this add/remove scheme with only the helper field changed,
	/// so a change to one accessor pair normally belongs in all of them.
	/// </summary>
	event ADXIECommandStateChangeEventHandler_Internal ADXIEWebBrowserEvents_Event.CommandStateChange
	{
		add
		{
			// A null list, as left behind once a remove has emptied it, makes this add a no-op:
			// the handler is dropped without error and will never be called.
			if (m_aEventSinkHelpers == null)
				return;

			// Each subscription gets its own helper holding just this one delegate, so the helper
			// is also the unit that remove later finds, unadvises and discards.
			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_CommandStateChangeDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			// Without a connection point the helper is only kept in the list and gets no cookie;
			// with one, Advise registers the helper as a sink and returns the cookie that Unadvise
			// needs later.
			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		// Detaches one subscription of this handler, matched by delegate equality against this
		// event's field in each helper.
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			// The guard is required because the do-while body runs at least once and would
			// otherwise index entry 0 of an empty list.
			if (nCount <= 0)
				return;
	
			do 
			{
				// The list hands back entries as object, so each is cast back to the helper type
				// before its fields are read.
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				// The null test passes over helpers that carry no CommandStateChange handler;
				// Delegate.Equals compares target, method and invocation list, so a separately
				// created delegate for the same method and instance still matches.
				if ((helper.m_CommandStateChangeDelegate != null && helper.m_CommandStateChangeDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					// nCount is the count taken before RemoveAt, so a value of 1 means the list is
					// now empty; the wrapper is released only then, while other sinks can still
					// need the connection point.
					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					// Stopping at the first match is required: indices have shifted, nCount is
					// stale and the list may now be null; a handler added twice has two helpers,
					// and one remove detaches only the first.
					break;
				}

				// When no helper matches, the loop ends with i equal to nCount and the list and
				// connection point are left unchanged.
				i++;
			}
			while (i < nCount);
		}
	}

	/// <summary>
	/// Uses the same subscription scheme for DocumentComplete, storing the handler in the helper's
	/// DocumentComplete field.
	/// </summary>
	event ADXIEDocumentCompleteEventHandler_Internal ADXIEWebBrowserEvents_Event.DocumentComplete
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_DocumentCompleteDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				// Example: with three helpers where only entry 1 holds this handler, nCount is 3,
				// entry 0 is skipped, entry 1 is removed and unadvised, and since 3 > 1 the
				// connection point stays alive for the other two.
				if ((helper.m_DocumentCompleteDelegate != null && helper.m_DocumentCompleteDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEDownloadBeginEventHandler_Internal ADXIEWebBrowserEvents_Event.DownloadBegin
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			// The helper is appended at the end of the list, so helpers stay in subscription order
			// and remove finds the oldest matching one first.
			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_DownloadBeginDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_DownloadBeginDelegate != null && helper.m_DownloadBeginDelegate.Equals(value))) 
				{
					// Unadvise uses the cookie saved at add time; the connection point identifies
					// the sink by that cookie, not by the helper object.
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	/// <summary>
	/// Uses the same subscription scheme for DownloadComplete.
	/// </summary>
	event ADXIEDownloadCompleteEventHandler_Internal ADXIEWebBrowserEvents_Event.DownloadComplete
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_DownloadCompleteDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				// The cookie is written into the helper only after Advise returns, and it is the
				// only link remove has back to this registration.
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_DownloadCompleteDelegate != null && helper.m_DownloadCompleteDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						// ReleaseComObject drops this module's reference on the runtime callable
						// wrapper; nulling the field afterwards keeps later code from calling into
						// a released wrapper.
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEFileDownloadEventHandler_Internal ADXIEWebBrowserEvents_Event.FileDownload
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			// A new helper is created even when this handler is already subscribed, so each add
			// must be matched by its own remove.
			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_FileDownloadDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				// Only FileDownload handlers are compared here, so the same method subscribed to
				// another event keeps its separate helper.
				if ((helper.m_FileDownloadDelegate != null && helper.m_FileDownloadDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIENavigateComplete2EventHandler_Internal ADXIEWebBrowserEvents_Event.NavigateComplete2
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_NavigateComplete2Delegate = value;
			m_aEventSinkHelpers.Add(helper);

			// Advise is only attempted while a connection point exists; a helper added without one
			// keeps its default cookie.
			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_NavigateComplete2Delegate != null && helper.m_NavigateComplete2Delegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					// Example: a single NavigateComplete2 helper gives nCount 1; after it is
					// removed and unadvised the wrapper is released and the list becomes null.
					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIENavigateErrorEventHandler_Internal ADXIEWebBrowserEvents_Event.NavigateError
	{
		add
		{
			// Once the list is null, NavigateError subscriptions are ignored just like those of
			// every other event in this file.
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_NavigateErrorDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				// A handler that was never added, or already removed, finds no match and the call
				// returns quietly.
				if ((helper.m_NavigateErrorDelegate != null && helper.m_NavigateErrorDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIENewWindow2EventHandler_Internal ADXIEWebBrowserEvents_Event.NewWindow2
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			// Only the NewWindow2 field is set on this helper; the other delegate fields are left
			// as the helper's constructor leaves them.
			helper.m_NewWindow2Delegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				// Matching uses the NewWindow2 field alone, so a helper created by another event's
				// add is skipped here unless it also holds this field.
				if ((helper.m_NewWindow2Delegate != null && helper.m_NewWindow2Delegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIENewWindow3EventHandler_Internal ADXIEWebBrowserEvents_Event.NewWindow3
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			// The NewWindow3 handler is stored separately from NewWindow2, so the two events are
			// subscribed and removed independently.
			helper.m_NewWindow3Delegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_NewWindow3Delegate != null && helper.m_NewWindow3Delegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					// The release is triggered by whichever event removes the last helper,
					// regardless of which event added the earlier ones.
					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEOnFullScreenEventHandler_Internal ADXIEWebBrowserEvents_Event.OnFullScreen
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			// Subscribing OnFullScreen follows the same wrap, append and optionally advise
			// sequence as every other event here.
			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_OnFullScreenDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_OnFullScreenDelegate != null && helper.m_OnFullScreenDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						// After this release the module has no connection point, so further adds
						// only queue into a list that is already null and therefore return at
						// once.
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEOnMenuBarEventHandler_Internal ADXIEWebBrowserEvents_Event.OnMenuBar
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_OnMenuBarDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			// Advise's cookie output is captured in a local first and then copied into the helper.
			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				// Helpers without an OnMenuBar handler fail the null test and are passed over
				// without comparison.
				if ((helper.m_OnMenuBarDelegate != null && helper.m_OnMenuBarDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	/// <summary>
	/// Uses the same subscription scheme for OnQuit.
	/// </summary>
	event ADXIEOnQuitEventHandler_Internal ADXIEWebBrowserEvents_Event.OnQuit
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_OnQuitDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			// nCount is read once before the loop, and the loop relies on breaking right after the
			// single mutation it makes.
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_OnQuitDelegate != null && helper.m_OnQuitDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEOnStatusBarEventHandler_Internal ADXIEWebBrowserEvents_Event.OnStatusBar
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_OnStatusBarDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				// Each Advise call registers a distinct helper, so the connection point can hold
				// several sinks at the same time.
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_OnStatusBarDelegate != null && helper.m_OnStatusBarDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						// Both shared fields are cleared together, keeping the rule that a null
						// list goes with a released connection point.
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEOnTheaterModeEventHandler_Internal ADXIEWebBrowserEvents_Event.OnTheaterMode
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			// The handler is stored as given; the null check in the add accessor is on the list,
			// not on the value.
			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_OnTheaterModeDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				// Delegate equality here means a fresh delegate built from the same method and
				// instance still detaches the earlier subscription.
				if ((helper.m_OnTheaterModeDelegate != null && helper.m_OnTheaterModeDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEOnToolBarEventHandler_Internal ADXIEWebBrowserEvents_Event.OnToolBar
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_OnToolBarDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				// The local cookie starts at zero and is overwritten by Advise before it is stored
				// in the helper.
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_OnToolBarDelegate != null && helper.m_OnToolBarDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						// Releasing happens only on the call that removes the final helper, so
						// earlier removals leave the connection point usable.
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEOnVisibleEventHandler_Internal ADXIEWebBrowserEvents_Event.OnVisible
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			// Uses the same subscription scheme for OnVisible, storing the handler in its own
			// helper field.
			helper.m_OnVisibleDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_OnVisibleDelegate != null && helper.m_OnVisibleDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				// The index advances only past helpers that do not match, since a match always
				// ends the loop.
				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEPrintTemplateInstantiationEventHandler_Internal ADXIEWebBrowserEvents_Event.PrintTemplateInstantiation
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			// PrintTemplateInstantiation handlers get their own helper like every other event,
			// each with a separate connection-point registration.
			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_PrintTemplateInstantiationDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_PrintTemplateInstantiationDelegate != null && helper.m_PrintTemplateInstantiationDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						// The list reference is dropped with the connection point, so this module
						// instance cannot take new subscriptions afterwards.
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEPrintTemplateTeardownEventHandler_Internal ADXIEWebBrowserEvents_Event.PrintTemplateTeardown
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_PrintTemplateTeardownDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				// After Advise, this helper's registration is tied to the cookie stored here until
				// remove unadvises it.
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_PrintTemplateTeardownDelegate != null && helper.m_PrintTemplateTeardownDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					// Example: two PrintTemplateTeardown helpers give nCount 2, so removing one
					// keeps the connection point, and only a later remove with nCount 1 releases
					// it.
					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}

					break;
				}

				i++;
			}
			while (i < nCount);
		}
	}

	event ADXIEPrivacyImpactedStateChangeEventHandler_Internal ADXIEWebBrowserEvents_Event.PrivacyImpactedStateChange
	{
		add
		{
			if (m_aEventSinkHelpers == null)
				return;

			// Uses the same wrap, append and advise steps for PrivacyImpactedStateChange as for
			// the other events.
			ADXIEWebBrowserEvents2_SinkHelper helper = new ObroVik.IE.ADXIEModule.ADXIEWebBrowserEvents2_SinkHelper();
			helper.m_PrivacyImpactedStateChangeDelegate = value;
			m_aEventSinkHelpers.Add(helper);

			if (m_ConnectionPoint != null)
			{
				int dwCookie = 0;
				m_ConnectionPoint.Advise(helper, out dwCookie);
				helper.m_dwCookie = dwCookie;
			}			
		}
		remove
		{
			if (m_aEventSinkHelpers == null)
				return;

			int i = 0;
			int nCount = m_aEventSinkHelpers.Count;

			if (nCount <= 0)
				return;
	
			do 
			{
				ADXIEWebBrowserEvents2_SinkHelper helper = (ADXIEWebBrowserEvents2_SinkHelper) m_aEventSinkHelpers[i];

				if ((helper.m_PrivacyImpactedStateChangeDelegate != null && helper.m_PrivacyImpactedStateChangeDelegate.Equals(value))) 
				{
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(helper.m_dwCookie);

					if (nCount <= 1)
					{
						Marshal.ReleaseComObject(m_ConnectionPoint);
						m_ConnectionPoint = null;
						// Setting the list to null is what makes every later add and remove in
						// this file return at its first check.
						m_aEventSinkHelpers = null;
					}

					break;
				}

				// The do-while condition compares against the count captured before the loop,
				// which is valid only because the list changes just before a break.
				i++;
			}
			while (i < nCount);
		}
	}
	}
}
