/*
 * Routes Internet Explorer callbacks into the add-in's components. The nested sink helper forwards
 * each browser event to a delegate, but only when one is attached. On the first
 * InitializeCommandBar call, ADXIECommandDispatcher creates the ADXIEModule for the calling thread
 * in ADXIEModule.CurrentInstance, using the type name stored in the toolbar registry key. It then
 * builds the command bar's controls and remembers the bar's tag, and the later band-info, click,
 * drop-down, focus and key calls find the same bar again through that tag. Both dispatcher classes
 * register and unregister under CLSID, either machine-wide or per user, and report errors through
 * the same dialog.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Reflection;
using System.Runtime.InteropServices;
using ObroVik.IE;
using System.Globalization;
using System.Windows.Forms;
using Microsoft.Win32;
using System.ComponentModel.Design;

namespace ObroVik.IE 
{
	#region ADXIEModule

	public partial class ADXIEModule : Component, IObjectWithSite, ADXIEWebBrowserEvents_Event 
	{
		internal sealed partial class ADXIEWebBrowserEvents2_SinkHelper : ADXIEWebBrowserEvents
		{
			/// <summary>
			/// Each handler in the sink calls its delegate only when one has been attached, so an
			/// event with no subscriber is dropped without effect; the arguments are passed through
			/// unchanged.
			/// </summary>
			public void OnVisible(bool visible)
			{
				if (m_OnVisibleDelegate != null)
				{
					m_OnVisibleDelegate(visible);
				}
			}

			public void PrintTemplateInstantiation(object pDisp)
			{
				if (m_PrintTemplateInstantiationDelegate != null)
				{
					m_PrintTemplateInstantiationDelegate(pDisp);
				}
			}

			public void PrintTemplateTeardown(object pDisp)
			{
				if (m_PrintTemplateTeardownDelegate != null)
				{
					m_PrintTemplateTeardownDelegate(pDisp);
				}
			}

			public void PrivacyImpactedStateChange(bool impacted)
			{
				if (m_PrivacyImpactedStateChangeDelegate != null)
				{
					m_PrivacyImpactedStateChangeDelegate(impacted);
				}
			}

			public void ProgressChange(int progress, int progressMax)
			{
				if (m_ProgressChangeDelegate != null)
				{
					m_ProgressChangeDelegate(progress, progressMax);
				}
			}

			public void PropertyChange(string property)
			{
				if (m_PropertyChangeDelegate != null) 
				{
					m_PropertyChangeDelegate(property);
				}
			}

			public void SetSecureLockIcon(int secureLockIcon)
			{
				if (m_SetSecureLockIconDelegate != null) 
				{
					m_SetSecureLockIconDelegate(secureLockIcon);
				}
			}

			public void StatusTextChange(string text)
			{
				if (m_StatusTextChangeDelegate != null) 
				{
					m_StatusTextChangeDelegate(text);
				}
			}

			public void TitleChange(string text)
			{
				if (m_TitleChangeDelegate != null) 
				{
					m_TitleChangeDelegate(text);
				}
			}

			/// <summary>
			/// nPage and fDone are passed by ref, so whatever the delegate writes into them goes
			/// back to the caller of the sink.
			/// </summary>
			public void UpdatePageStatus(object pDisp, ref object nPage, ref object fDone)
			{
				if (m_UpdatePageStatusDelegate != null)
				{
					m_UpdatePageStatusDelegate(pDisp, ref nPage, ref fDone);
				}
			}

			/// <summary>
			/// cancel is passed by ref, so a handler that sets it hands that value back to the
			/// caller of the sink.
			/// </summary>
			public void WindowClosing(bool isChildWindow, ref bool cancel)
			{
				if (m_WindowClosingDelegate != null) 
				{
					m_WindowClosingDelegate(isChildWindow, ref cancel);
				}
			}

			public void WindowSetHeight(int height)
			{
				if (m_WindowSetHeightDelegate != null)
				{
					m_WindowSetHeightDelegate(height);
				}
			}

			public void WindowSetLeft(int left)
			{
				if (m_WindowSetLeftDelegate != null) 
				{
					m_WindowSetLeftDelegate(left);
				}
			}

			public void WindowSetResizable(bool resizable)
			{
				if (m_WindowSetResizableDelegate != null) 
				{
					m_WindowSetResizableDelegate(resizable);
				}
			}

			public void WindowSetTop(int top)
			{
				if (m_WindowSetTopDelegate != null)
				{
					m_WindowSetTopDelegate(top);
				}
			}

			public void WindowSetWidth(int width)
			{
				if (m_WindowSetWidthDelegate != null)
				{
					m_WindowSetWidthDelegate(width);
				}
			}

			public void SetPhishingFilterStatus(int phishingFilterStatus)
			{
				if (m_SetPhishingFilterStatusDelegate != null)
				{
					m_SetPhishingFilterStatusDelegate(phishingFilterStatus);
				}
			}

			/// <summary>
			/// Both masks are passed on as raw unsigned flags; the sink does not test them.
			/// </summary>
			public void WindowStateChanged(UInt32 dwWindowStateFlags, UInt32 dwValidFlagsMask)
			{
				if (m_WindowStateChangedDelegate != null)
				{
					m_WindowStateChangedDelegate(dwWindowStateFlags, dwValidFlagsMask);
				}
			}
		}

		/// <summary>
		/// Context menu entry point exposed to COM with a fixed GUID; its error dialog and its
		/// registration steps match those of ADXIECommandDispatcher.
		/// </summary>
		[ComVisible(true)]
		[Guid("F3370091-6392-4710-8D35-16D5EEFA63BB")]
		[ToolboxItem(false)]
		[DesignTimeVisible(false)]
		public class ADXIEContextMenuCommandDispatcher : Component
		{
			private bool disposed = false;
			
			/// <param name="container">The IContainer that contains the ADXIEContextMenuCommandDispatcher.</param>
			public ADXIEContextMenuCommandDispatcher(System.ComponentModel.IContainer container)
			{
				InitializeComponent();
			}

			public ADXIEContextMenuCommandDispatcher()
			{
				InitializeComponent();
			}

			/// <summary>
			/// Disposes of the resources (other than memory) used by the ADXIEContextMenuCommandDispatcher.
			/// </summary>
			/// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
			protected override void Dispose( bool disposing )
			{
				if (disposing)
				{
					if (!disposed)
					{
						disposed = true;
						GC.SuppressFinalize(this);
					}
				}
				base.Dispose( disposing );
			}
			
			private void InitializeComponent()
			{
			}

			/// <summary>
			/// Shows a modal error dialog with an OK button and a hand icon; the exception goes
			/// into the dialog's details along with the fixed text.
			/// </summary>
			internal void DoError(object sender, System.Exception e)
			{
				string strDetails = "An error occured in the code of Add-in Express library. See 'Details' section to get more detailed information about the error.";
				// The dialog title names the runtime type of the sender, for example
				// "ObroVik.IE.ADXIEModule+ADXIECommandDispatcher error: ...".
				string senderType = sender.GetType().FullName;
				string captionFormat = "{0} error: the Browser extension has fired an exception. ";
				ObroVik.IE.OBDELIXExceptionManager.ShowDialog(
					String.Format(captionFormat, senderType), strDetails, e,
					MessageBoxButtons.OK, MessageBoxIcon.Hand, 
					OBDELIXExceptionManager.UserErrorDefaultButton.Default);
			}

			///<summary>
			///This method is for internal use and should not be used in your code.
			///</summary>
			public void ExecuteMenuItem(object htmlWindow, int index)
			{
			}

			[ComRegisterFunction]
			/// <summary>
			/// For internal use
			/// </summary>
			/// <param name="t"><see cref="System.Type"/></param>
			public static void RegisterIEContextMenuCommand(Type t)
			{
				// forAllUsers picks the hive: it becomes true only when a CLSID key for this type
				// already exists under HKEY_CLASSES_ROOT, and otherwise the per-user
				// Software\Classes\CLSID branch is written.
				bool forAllUsers = false;
				// The "B" format yields the GUID in braces and lower case, e.g. this class's GUID
				// becomes "{f3370091-6392-4710-8d35-16d5eefa63bb}", the form used for CLSID subkey
				// names.
				string keyCLSID = t.GUID.ToString("B");
				OBDELIXRegistry key = null;
				// Any exception from the registry work is swallowed, so a failure here never makes
				// the registration call throw.
				try
				{
					// Opened read-only just to test whether the key exists; CurrentKey being
					// non-null is taken as presence.
					using (OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, false))
					{
						if (hkcr.CurrentKey != null)
						{
							forAllUsers = true;
						}
					}

					if (forAllUsers)
					{
						// Reopened writable in the same hive; SetInprocServer then writes the
						// in-process server entries for type t, passing its full name and a fixed
						// GUID string.
						using(key = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, true))
						{
							if (key.CurrentKey != null)
							{
								ADXIEToolbar.SetInprocServer(key, t, t.FullName, "{184A2114-0FCB-4080-852C-F9C72581CBEA}");
							}
						}
					}
					else 
					{
						using (key = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Classes\CLSID\" + keyCLSID, true))
						{
							if (key.CurrentKey != null)
							{
								ADXIEToolbar.SetInprocServer(key, t, t.FullName, "{184A2114-0FCB-4080-852C-F9C72581CBEA}");
							}
						}
					}
				}
				catch{}//end try
			}

			[ComUnregisterFunction]
			/// <summary>
			/// For internal use
			/// </summary>
			/// <param name="t"><see cref="System.Type"/></param>
			public static void UnregisterIEContextMenuCommand(Type t)
			{
				// Unregistration uses the same hive test as registration, so it edits the key that
				// registration wrote to.
				bool forAllUsers = false;
				string keyCLSID = t.GUID.ToString("B");
				OBDELIXRegistry key = null;
				try
				{
					using (OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, false))
					{
						if (hkcr.CurrentKey != null)
						{
							forAllUsers = true;
						}
					}

					if (forAllUsers)
					{
						using(key = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, true))
						{
							if  (key.CurrentKey != null)
							{
								// Only the ObjectType value is removed, not the key; the false
								// argument keeps an absent value from raising an exception.
								key.CurrentKey.DeleteValue("ObjectType", false);
							}							  
						}
					}
					else 
					{
						using (key = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Classes\CLSID\" + keyCLSID, true))
						{
							if (key.CurrentKey != null)
							{
								key.CurrentKey.DeleteValue("ObjectType", false);
							}							  
						}
					}
				}
				catch{}//end try
			}
		}

		/// <summary>
		/// Toolbar dispatcher. InitializeCommandBar has to run first on an instance: it stores
		/// commandBarTag, hToolbar and tbDisp, which the later calls on the same instance rely on.
		/// </summary>
		[ComVisible(true)]
		[Guid("2374AB4C-B356-4380-9328-C575EA3B3700")]
		[DesignTimeVisible(false)]
		[ToolboxItem(false)]
		public class ADXIECommandDispatcher : Component
		{
			/// <summary>
			/// Tag of the bar found by InitializeCommandBar; it stays empty when no bar matched, so
			/// later lookups search with an empty string.
			/// </summary>
			private string commandBarTag = String.Empty;
			private object tbDisp;
			/// <summary>
			/// Window handle of the toolbar, used by HasFocusIO and TranslateAcceleratorIO to tell
			/// whether focus is inside the bar.
			/// </summary>
			private IntPtr hToolbar;
			private int bandID;
			private int viewMode;

			private bool disposed = false;
			
			/// <param name="container">The IContainer that contains the ADXIECommandDispatcher.</param>
			public ADXIECommandDispatcher(System.ComponentModel.IContainer container)
			{
				InitializeComponent();
			}

			public ADXIECommandDispatcher()
			{
				InitializeComponent();
			}

			/// <summary>
			/// Disposes of the resources (other than memory) used by the ADXIECommandDispatcher.
			/// </summary>
			/// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
			protected override void Dispose( bool disposing )
			{
				if (disposing)
				{
					if (!disposed)
					{
						disposed = true;
						GC.SuppressFinalize(this);
					}
				}
				base.Dispose( disposing );
			}
			
			private void InitializeComponent()
			{
			}

			/// <summary>
			/// Same dialog as the context menu dispatcher's DoError; ExecuteCommand passes itself
			/// as sender, so the caption names this dispatcher's full type.
			/// </summary>
			internal void DoError(object sender, System.Exception e)
			{
				string strDetails = "An error occured in the code of Add-in Express library. See 'Details' section to get more detailed information about the error.";
				string senderType = sender.GetType().FullName;
				string captionFormat = "{0} error: the Browser extension has fired an exception. ";
				ObroVik.IE.OBDELIXExceptionManager.ShowDialog(
					String.Format(captionFormat, senderType), strDetails, e,
					MessageBoxButtons.OK, MessageBoxIcon.Hand, 
					OBDELIXExceptionManager.UserErrorDefaultButton.Default);
			}

			///<summary>
			///This method is for internal use and should not be used in your code.
			///</summary>
			public void ExecuteCommand(object htmlWindow, int index)
			{
				// Any failure, including a document property that cannot be read, goes to DoError
				// instead of propagating to the caller.
				try
				{
					int currentThreadId = Win32.GetCurrentThreadId();
					// Modules are keyed by the native thread id, so the command runs against the
					// module created for the thread making the call.
					if (ADXIEModule.CurrentInstance != null && ADXIEModule.CurrentInstance.ContainsKey(currentThreadId))
					{
						ADXIEModule ieMod = ADXIEModule.CurrentInstance[currentThreadId] as ADXIEModule;
						// index is a position in ieMod.Commands; values outside 0..Count-1 are
						// ignored without error.
						if (index >= 0 && index < ieMod.Commands.Count)
						{
							// The window's document property is read by late-bound reflection; the
							// resulting document object is what the command's DoClick receives.
							object htmlDoc = htmlWindow.GetType().InvokeMember("document", BindingFlags.GetProperty, null, htmlWindow, null);
							ADXIECommandItem cmd = ieMod.Commands[index];
							cmd.DoClick(htmlDoc);
						}
					}
				}
				catch (System.Exception e)
				{
					DoError(this, e);
				}
			}

			///<summary>This method is for internal use and should not be used in your code.</summary>
			public void InitializeCommandBar(object pDisp, int parent, string cmbTag)
			{
				// The handle and toolbar object are stored before the try, so they are kept even
				// when the rest of setup fails.
				hToolbar = (IntPtr)parent;
				tbDisp = pDisp;
				try
				{
					// When CurrentInstance is null the whole locked block is skipped and nothing
					// is built; the lock serialises creation of per-thread modules across threads.
					if (ADXIEModule.CurrentInstance != null)
					lock (ADXIEModule.CurrentInstance)
					{
						int currentThreadId = Win32.GetCurrentThreadId();
						if (!ADXIEModule.CurrentInstance.ContainsKey(currentThreadId))
						{
							// The hive is chosen by the same test as in RegisterIECommand: an
							// HKEY_CLASSES_ROOT CLSID key for the bar's tag means the type name is
							// read from HKEY_LOCAL_MACHINE, otherwise from HKEY_CURRENT_USER.
							bool forAllUsers = false;
							using(OBDELIXRegistry keySet = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + cmbTag, false))
							{
								if (keySet.CurrentKey != null)
								{
									forAllUsers = true;
								}
							}

							OBDELIXRegistry baseKey = null;
							if (forAllUsers)
							{
								baseKey = OBDELIXRegistry.LocalMachine;
							}
							else 
							{
								baseKey = OBDELIXRegistry.CurrentUser;
							}

							using (OBDELIXRegistry keySet = OBDELIXRegistry.OpenSubKey(baseKey, @"SOFTWARE\Microsoft\Internet Explorer\Toolbar", false))
							{
								if (keySet.CurrentKey != null)
								{
									// The value named after the tag holds the module's type name;
									// it is resolved only within this assembly, and a missing
									// value or unknown type creates no module for this thread.
									string moduleType = (string)keySet.CurrentKey.GetValue(cmbTag, string.Empty);
									Type typeIEModule = this.GetType().Assembly.GetType(moduleType, false);
									if (typeIEModule != null)
									{
										// Created through the parameterless constructor; the as
										// cast yields null if the type is not an ADXIEModule.
										ADXIEModule.CurrentInstance[currentThreadId] = Activator.CreateInstance(typeIEModule) as ADXIEModule;
									}
								}
							}
						}

						if (ADXIEModule.CurrentInstance.ContainsKey(currentThreadId))
						{
							ADXIEModule ieMod = ADXIEModule.CurrentInstance[currentThreadId] as ADXIEModule;
							// Command bars are collected before the lookup so FindCommandBarByTag
							// sees the module's current bars.
							ieMod.CollectCommandBars();
							// The tag is normalised to the bare upper-case "D" form, e.g.
							// "{1a2b3c4d-5e6f-4a1b-9c8d-7e6f5a4b3c2d}" becomes
							// "1A2B3C4D-5E6F-4A1B-9C8D-7E6F5A4B3C2D".
							ADXIECommandBar cmdBar = ieMod.FindCommandBarByTag(
								new Guid(cmbTag).ToString("D").ToUpper(CultureInfo.InvariantCulture));
							if (cmdBar != null)
							{
								cmdBar.IEModule = ieMod;
								// The bar receives the host window and toolbar object before any
								// control is added; each control's SetId also receives pDisp and
								// the bar.
								cmdBar.SetHandle(parent, pDisp);
								commandBarTag = cmdBar.CommandBarTag;
								for (int i = 0; i < cmdBar.Controls.Count; i++)
								{
									ADXIECommandBarControl ctrl = cmdBar.Controls[i];
									if (ctrl is ADXIECommandBarButton)
									{
										ADXIECommandBarButton btn = ctrl as ADXIECommandBarButton;
										btn.IEModule = ieMod;
										// Each button is added to the host toolbar by a late-bound
										// AddButton call with caption, tooltip, style and state;
										// the returned id is assigned only when it is positive.
										int iId = Convert.ToInt32(pDisp.GetType().InvokeMember("AddButton", BindingFlags.InvokeMethod, null, pDisp, 
											new object[] { btn.Caption, btn.ToolTip, (int)btn.GetStyle(), (int)btn.GetState() }));
										if (iId > 0)
										{
											btn.SetId(pDisp, iId, cmdBar);
										}
									}
									else if (ctrl is ADXIECommandBarPopup)
									{
										ADXIECommandBarPopup pop = ctrl as ADXIECommandBarPopup;
										pop.IEModule = ieMod;
										int iId = Convert.ToInt32(pDisp.GetType().InvokeMember("AddButton", BindingFlags.InvokeMethod, null, pDisp, 
											new object[] { pop.Caption, pop.ToolTip, (int)pop.GetStyle(), (int)pop.GetState() }));
										if (iId > 0)
										{
											pop.SetId(pDisp, iId, cmdBar);
										}
									}
									else if (ctrl is ADXIECommandBarAdvancedControl)
									{
										// Advanced controls whose Control is null are skipped;
										// otherwise only the control's width is sent to the host's
										// AddAdvancedControl.
										ADXIECommandBarAdvancedControl adv = ctrl as ADXIECommandBarAdvancedControl;
										adv.IEModule = ieMod;
										if (adv.Control != null)
										{
											int iId = Convert.ToInt32(pDisp.GetType().InvokeMember("AddAdvancedControl", BindingFlags.InvokeMethod, null, pDisp, 
												new object[] { adv.Control.Width }));
											if (iId > 0)
											{
												adv.SetId(pDisp, iId, cmdBar);
											}
										}
									}
								}
								// Refresh runs once, after all controls have been added.
								cmdBar.Refresh();
							}
						}
					}
				}
				catch (Exception ex)
				{
					// Setup errors are shown as a plain message box with only the exception
					// message.
					MessageBox.Show(ex.Message);
				}
			}

			///<summary>This method is for internal use and should not be used in your code.</summary>
			public void GetCommandBarInfo(int bandID, int viewMode, int lpInfo)
			{
				// lpInfo holds the address of a DESKBANDINFO: the structure is copied in, only the
				// fields whose DBIM bits are set in dwMask are filled, and the copy is written
				// back at the end.
				this.bandID = bandID;
				this.viewMode = viewMode;
				int currentThreadId = Win32.GetCurrentThreadId();
				// Looks up the bar by the tag saved in InitializeCommandBar; when there is no
				// module for this thread or no matching bar, the structure at lpInfo is left
				// untouched.
				if (ADXIEModule.CurrentInstance.ContainsKey(currentThreadId))
				{
					ADXIEModule ieMod = ADXIEModule.CurrentInstance[currentThreadId] as ADXIEModule;
					ADXIECommandBar cmdBar = ieMod.FindCommandBarByTag(commandBarTag);
					if (cmdBar != null)
					{
						DESKBANDINFO info = (DESKBANDINFO)Marshal.PtrToStructure((IntPtr)lpInfo, typeof(DESKBANDINFO));
						if ((info.dwMask & DBIM.TITLE) == DBIM.TITLE)
						{
							info.wszTitle = cmdBar.MenuText;
						}						
						if ((info.dwMask & DBIM.ACTUAL) == DBIM.ACTUAL)
						{
							// Only the heights follow the bar's Height; the widths set below are
							// fixed numbers.
							info.ptActual.Y = cmdBar.Height;
						}						
						if ((info.dwMask & DBIM.MAXSIZE) == DBIM.MAXSIZE)
						{
							info.ptMaxSize.X = -1;
							info.ptMaxSize.Y = cmdBar.Height;
						}						
						if ((info.dwMask & DBIM.MINSIZE) == DBIM.MINSIZE)
						{
							info.ptMinSize.X = 22;
							info.ptMinSize.Y = cmdBar.Height;
						}						

						if ((info.dwMask & DBIM.INTEGRAL) == DBIM.INTEGRAL)
						{
							info.ptIntegral.X = 1;
							info.ptIntegral.Y = 1;
						}					

						if ((info.dwMask & DBIM.MODEFLAGS) == DBIM.MODEFLAGS)
						{
							// This assignment replaces the incoming mode flags with the chevron
							// flag; the break and no-gripper flags below are OR-ed on afterwards,
							// even when MODEFLAGS was not requested.
							info.dwModeFlags = DBIMF.DBIMF_USECHEVRON;
						}

						if ((info.dwMask & DBIM.BKCOLOR) == DBIM.BKCOLOR)
						{
							// The BKCOLOR bit is cleared from the mask instead of supplying a
							// colour, so no background colour is reported back.
							info.dwMask = info.dwMask & (~DBIM.BKCOLOR);
						}

						if (cmdBar.Position == ADXIEToolBarPosition.tbpNewRow)
						{
							info.dwModeFlags |= DBIMF.DBIMF_BREAK;
						}
						if (cmdBar.NoGripper)
						{
							info.dwModeFlags |= DBIMF.DBIMF_NOGRIPPER;
						}

						// false means the old contents at lpInfo are not freed before they are
						// overwritten.
						Marshal.StructureToPtr(info, (IntPtr)lpInfo, false);
					}
				}
			}

			///<summary>This method is for internal use and should not be used in your code.</summary>
			public void OnButtonClicked(int id)
			{
				int currentThreadId = Win32.GetCurrentThreadId();
				if (ADXIEModule.CurrentInstance.ContainsKey(currentThreadId))
				{
					ADXIEModule ieMod = ADXIEModule.CurrentInstance[currentThreadId] as ADXIEModule;
					ADXIECommandBar cmdBar = ieMod.FindCommandBarByTag(commandBarTag);
					if (cmdBar != null)
					{
						// id is the host's control id; IndexOf maps it to the control's position
						// in the bar, and -1 for an unknown id is ignored.
						int baseId = cmdBar.Controls.IndexOf(id);
						if (baseId >= 0)
						{
							cmdBar.Controls[baseId].DoClick();
						}
					}
				}
			}

			///<summary>This method is for internal use and should not be used in your code.</summary>
			public void OnDropDown(int id, int x, int y)
			{
				int currentThreadId = Win32.GetCurrentThreadId();
				if (ADXIEModule.CurrentInstance.ContainsKey(currentThreadId))
				{
					ADXIEModule ieMod = ADXIEModule.CurrentInstance[currentThreadId] as ADXIEModule;
					ADXIECommandBar cmdBar = ieMod.FindCommandBarByTag(commandBarTag);
					if (cmdBar != null)
					{
						int baseId = cmdBar.Controls.IndexOf(id);
						if (baseId >= 0)
						{
							// x and y are passed on unchanged as the position for the drop-down
							// menu.
							cmdBar.Controls[baseId].DoCreateMenu(x, y);
						}
					}
				}
			}

			///<summary>This method is for internal use and should not be used in your code.</summary>
			public void UIActivateIO(bool activate, int lpMsg)
			{
				// Deactivation does nothing, and lpMsg is not read.
				if (activate)
				{
					int currentThreadId = Win32.GetCurrentThreadId();
					if (ADXIEModule.CurrentInstance.ContainsKey(currentThreadId))
					{
						ADXIEModule ieMod = ADXIEModule.CurrentInstance[currentThreadId] as ADXIEModule;
						ADXIECommandBar cmdBar = ieMod.FindCommandBarByTag(commandBarTag);
						if (cmdBar != null)
						{
							cmdBar.SetFocus();
							// Without Shift held, traversal goes forward; with Shift alone it goes
							// backward. The comparison is exact, so Ctrl+Shift counts as forward.
							ADXIECommandBarControl ctrl = cmdBar.GetNextControl(
								!(Control.ModifierKeys == Keys.Shift));
							if (ctrl != null)
							{
								ctrl.SetFocus(!(Control.ModifierKeys == Keys.Shift));
							}
						}
					}
				}
			}

			///<summary>This method is for internal use and should not be used in your code.</summary>
			public int HasFocusIO()
			{
				// Returns 0 when the focused window is the toolbar window or a descendant of it,
				// and 1 otherwise, including when no window has focus.
				IntPtr hWnd = Win32.GetFocus();
				if (hWnd != IntPtr.Zero)
				{
					bool isFocus = false;
					if (hWnd == hToolbar)
					{
						isFocus = true;
					}
					else
					{
						IntPtr hWndParent = hWnd;
						do
						{
							// Walks up the parent chain until GetParent returns zero; e.g. an edit
							// box inside a combo box inside the toolbar reaches hToolbar on the
							// second step.
							hWndParent = Win32.GetParent(hWndParent);
							if (hWndParent == hToolbar)
							{
								isFocus = true;
								break;
							}

						} while(hWndParent != IntPtr.Zero);
					}
					
					if (isFocus)
					{
						return 0;
					}
				}
				return 1;
			}

			///<summary>This method is for internal use and should not be used in your code.</summary>
			public int TranslateAcceleratorIO(int lpMsg)
			{
				// wParam carries the key code. Returning 0 marks the key as handled, and every
				// path that does not handle it returns 1.
				MSG msg = (MSG)Marshal.PtrToStructure((IntPtr)lpMsg, typeof(MSG));
				switch (msg.wParam)
				{			
					case (int)Keys.Tab:
						ADXIECommandBar cmdBar = null;
						int currentThreadId = Win32.GetCurrentThreadId();
						if (ADXIEModule.CurrentInstance.ContainsKey(currentThreadId))
						{
							ADXIEModule ieMod = ADXIEModule.CurrentInstance[currentThreadId] as ADXIEModule;
							cmdBar = ieMod.FindCommandBarByTag(commandBarTag);
						}

						// Tab moves to the next control, or backward with Shift alone; if the bar
						// cannot move, focus goes back to the toolbar window and the key is
						// reported as unhandled.
						if (cmdBar != null && 
							cmdBar.SelectNextControl(!(Control.ModifierKeys == Keys.Shift)))
						{
							return 0;
						}
						else
						{
							Win32.SetFocus(hToolbar);
							break;
						}

					case (int)Keys.Back:
						// Backspace is sent to the target window as message 258 rather than its
						// own message; a result of 1 counts as handled.
						if (Win32.SendMessage(msg.hwnd, 258u, msg.wParam, msg.lParam) == 1)
						{
							return 0;
						}
						else
						{
							break;
						}
					case (int)Keys.End:
					case (int)Keys.Home:
					case (int)Keys.Left:
					case (int)Keys.Up:
					case (int)Keys.Right:
					case (int)Keys.Down:
					case (int)Keys.Delete:
						// Navigation keys and Delete are re-sent to their own window with the
						// original message, so the focused control in the bar processes them; they
						// count as handled only when SendMessage returns 1.
						if (Win32.SendMessage(msg.hwnd, (uint)msg.message, msg.wParam, msg.lParam) == 1)
						{
							return 0;
						}
						else
						{
							break;
						}
					default:
						// F6 returns 1, the same result as every other unhandled key.
						if (msg.wParam == (int)Keys.F6)
						{
							return 1;
						}
						break;
				}

				return 1;
			}

			/// <summary>
			/// Same hive test and registry writes as RegisterIEContextMenuCommand, keyed by this
			/// class's GUID, "{2374ab4c-b356-4380-9328-c575ea3b3700}" in "B" form.
			/// </summary>
			[ComRegisterFunction]
			/// <summary>
			/// For internal use
			/// </summary>
			/// <param name="t"><see cref="System.Type"/></param>
			public static void RegisterIECommand(Type t)
			{
				bool forAllUsers = false;
				string keyCLSID = t.GUID.ToString("B");
				OBDELIXRegistry key = null;
				try
				{
					using (OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, false))
					{
						if (hkcr.CurrentKey != null)
						{
							forAllUsers = true;
						}
					}

					if (forAllUsers)
					{
						using(key = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, true))
						{
							if (key.CurrentKey != null)
							{
								ADXIEToolbar.SetInprocServer(key, t, t.FullName, "{184A2114-0FCB-4080-852C-F9C72581CBEA}");
							}
						}
					}
					else 
					{
						using (key = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Classes\CLSID\" + keyCLSID, true))
						{
							if (key.CurrentKey != null)
							{
								ADXIEToolbar.SetInprocServer(key, t, t.FullName, "{184A2114-0FCB-4080-852C-F9C72581CBEA}");
							}
						}
					}
				}
				catch{}//end try
			}

			/// <summary>
			/// Removes only the ObjectType value from the CLSID key chosen by the same hive test,
			/// and any exception is swallowed.
			/// </summary>
			[ComUnregisterFunction]
			/// <summary>
			/// For internal use
			/// </summary>
			/// <param name="t"><see cref="System.Type"/></param>
			public static void UnregisterIECommand(Type t)
			{
				bool forAllUsers = false;
				string keyCLSID = t.GUID.ToString("B");
				OBDELIXRegistry key = null;
				try
				{
					using (OBDELIXRegistry hkcr = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, false))
					{
						if (hkcr.CurrentKey != null)
						{
							forAllUsers = true;
						}
					}

					if (forAllUsers)
					{
						using(key = OBDELIXRegistry.ClassesRoot.OpenKey(@"CLSID\" + keyCLSID, true))
						{
							if  (key.CurrentKey != null)
							{
								key.CurrentKey.DeleteValue("ObjectType", false);
							}							  
						}
					}
					else 
					{
						using (key = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Classes\CLSID\" + keyCLSID, true))
						{
							if (key.CurrentKey != null)
							{
								key.CurrentKey.DeleteValue("ObjectType", false);
							}							  
						}
					}
				}
				catch{}//end try
			}
		}
	}

	#endregion ADXIEModule
}
