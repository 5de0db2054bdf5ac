/*
 * Tests for how the module's components link to their collections, how toolbars and bars report to
 * the browser and find each other, and how shortcuts and command-bar buttons get run. A module
 * subclass builds one item of each kind in its own container. Tests whose bands or dispatcher must
 * find a module first register it in ADXIEModule.CurrentInstance under its ThreadID, then remove
 * it again in finally.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using ObroVik.IE;
using Xunit;

namespace ObroVik.IE.Tests
{
	public class ComponentsTests
	{
		public class TestToolbar : ADXIEToolbar
		{
			public readonly Container Components = new Container();
			public override IContainer GetContainer() { return Components; }
		}

		public class TestBar : ADXIEBar { }

		/// <summary>A module whose InitializeComponent adds its components as the designer writes it.</summary>
		public class TestModule : ADXIEModule
		{
			public readonly Container Components = new Container();
			public ADXIEToolBarItem ToolBarItem;
			public ADXIEBarItem BarItem;
			public ADXIECommandItem Command;
			public ADXIEContextMenuPopupItem Popup;
			public ADXIEMenuItem SubItem;
			public ADXIECommandBar CommandBar;
			public ADXIECommandBarButton Button;

			public TestModule()
			{
				InitializeComponent();
			}

			/// <summary>
			/// Every component is created into Components first and then configured and linked to
			/// its popup or command bar. The top-level items are added to the module's collections
			/// last, and that step hands each one its collection and owner.
			/// </summary>
			private void InitializeComponent()
			{
				ToolBarItem = new ADXIEToolBarItem(Components);
				BarItem = new ADXIEBarItem(Components);
				Command = new ADXIECommandItem(Components);
				Popup = new ADXIEContextMenuPopupItem(Components);
				SubItem = new ADXIEMenuItem(Components);
				CommandBar = new ADXIECommandBar(Components);
				Button = new ADXIECommandBarButton(Components);
				ToolBarItem.ToolBarType = typeof(TestToolbar).FullName;
				ToolBarItem.Title = "Test bar";
				ToolBarItem.Position = ADXIEToolBarPosition.tbpNewRow;
				ToolBarItem.NoGripper = true;
				Popup.Items.Add(SubItem);
				CommandBar.CommandBarTag = "{7d5a2c1e-0b4f-4e8a-9c3d-2f6e1a8b5c40}";
				CommandBar.Controls.Add(Button);
				BarItem.BarType = typeof(TestBar).FullName;
				ToolBars.Add(ToolBarItem);
				Bars.Add(BarItem);
				Commands.Add(Command);
				ContextMenu.Add(Popup);
			}

			public override IContainer GetContainer() { return Components; }
		}

		/// <summary>The native command-bar toolbar: every button gets id 7.</summary>
		public class NativeToolbar
		{
			/// <summary>
			/// Every button added gets id 7, so the click test can predict Button.Id and use 8 as
			/// an id that no control has.
			/// </summary>
			public int AddButton(string caption, string toolTip, int style, int state) { return 7; }
		}

		/// <summary>
		/// Looks up a public or non-public instance method by name; an overloaded or missing name
		/// makes the lookup throw.
		/// </summary>
		static object CallInternal(object target, string name, params object[] args)
		{
			return target.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public)
				.Invoke(target, args);
		}

		[Fact]
		public void InitializeComponent_FillsTheCollectionsAndDisposeRemovesTheItems()
		{
			using (TestModule m = new TestModule())
			{
				Assert.Same(m, m.ToolBars.Owner);
				Assert.Same(m.ToolBars, m.ToolBarItem.Collection);
				Assert.Equal(0, m.ToolBars.IndexOf(typeof(TestToolbar).FullName));
				Assert.Equal(-1, m.ToolBars.IndexOf("Other.ToolBar"));
				Assert.Same(m.Commands, m.Command.Collection);
				Assert.Same(m.ContextMenu, m.Popup.Collection);
				Assert.Same(m.Popup.Items, m.SubItem.Collection);

				// Dispose removes each item from its collection, which hands the item null. The
				// later using-Dispose of m finds these items already gone, and Remove ignores
				// that.
				m.SubItem.Dispose();
				m.Command.Dispose();
				Assert.Empty(m.Popup.Items);
				Assert.Empty(m.Commands);
				Assert.Null(m.SubItem.Collection);
			}
		}

		[Fact]
		public void Toolbar_BandInfoComesFromItsItemAndShowDWRaisesTheShowAndHideEvents()
		{
			using (TestModule m = new TestModule())
			{
				// Registered so that the toolbar created below finds m and takes its band settings
				// from the item whose ToolBarType names TestToolbar.
				ADXIEModule.CurrentInstance[m.ThreadID] = m;
				try
				{
					using (TestToolbar tb = new TestToolbar())
					{
						DESKBANDINFO info = new DESKBANDINFO();
						info.dwMask = DBIM.TITLE | DBIM.MINSIZE | DBIM.MODEFLAGS;
						((IDeskBand)tb).GetBandInfo(1, 0, ref info);
						Assert.Equal("Test bar", info.wszTitle);
						Assert.Equal(20, info.ptMinSize.X);
						Assert.Equal(tb.Height, info.ptMinSize.Y);
						// tbpNewRow yields DBIMF_BREAK and NoGripper yields DBIMF_NOGRIPPER.
						Assert.Equal(DBIMF.DBIMF_BREAK | DBIMF.DBIMF_NOGRIPPER, info.dwModeFlags);
						Assert.Same(tb, m.ToolBarItem.ToolBarObj);

						object browser = new object();
						((IObjectWithSite)tb).SetSite(new IEHost.BandSite(browser));
						object seen = null;
						bool hidden = false;
						// IEObj is already the site's browser when OnBeforeShow fires.
						tb.OnBeforeShow += delegate { seen = tb.IEObj; };
						tb.OnBeforeHide += delegate { hidden = true; };
						((IDeskBand)tb).ShowDW(true);
						Assert.Same(browser, seen);
						((IDeskBand)tb).ShowDW(false);
						Assert.True(hidden);
					}
				}
				finally
				{
					ADXIEModule.CurrentInstance.Remove(m.ThreadID);
				}
			}
		}

		/// <summary>Runs find on another thread while this one holds busy's lock, as busy's own thread does inside its methods.</summary>
		static IntPtr[] FindWhileLocked(object busy, Func<IntPtr[]> find)
		{
			// This thread holds busy's lock throughout, so a search that took the same lock would
			// block until Join's 60 seconds run out.
			lock (busy)
			{
				IntPtr[] found = null;
				Thread thread = new Thread(() => found = find());
				thread.Start();
				Assert.True(thread.Join(TimeSpan.FromSeconds(60)), "FindNativeWindows waited for the lock of another thread's band");
				return found;
			}
		}

		// Two browser windows on separate threads: one asks for the process's bands while the other's band is inside its own lock.
		[Fact]
		public void FindNativeWindows_ProcessFilterDoesNotWaitForAnotherThreadsBand()
		{
			TestModule other = null;
			TestToolbar otherToolbar = null;
			TestBar otherBar = null;
			// Built on a thread of its own so that other gets a different ThreadID and its bands
			// count as another browser window in the same process.
			Thread browserThread = new Thread(() =>
			{
				other = new TestModule();
				ADXIEModule.CurrentInstance[other.ThreadID] = other;
				otherToolbar = new TestToolbar();
				otherBar = new TestBar();
			});
			browserThread.Start();
			browserThread.Join();
			using (TestModule m = new TestModule())
			{
				ADXIEModule.CurrentInstance[m.ThreadID] = m;
				try
				{
					using (TestToolbar tb = new TestToolbar())
					using (TestBar bar = new TestBar())
					{
						// tb and otherToolbar make two toolbars in the process; the next line
						// checks the same for bars.
						Assert.Equal(2, FindWhileLocked(otherToolbar, () => tb.FindNativeWindows(ADXIENativeWindowsFilter.nwfProcess)).Length);
						Assert.Equal(2, FindWhileLocked(otherBar, () => bar.FindNativeWindows(ADXIENativeWindowsFilter.nwfProcess)).Length);
					}
				}
				finally
				{
					ADXIEModule.CurrentInstance.Remove(m.ThreadID);
					ADXIEModule.CurrentInstance.Remove(other.ThreadID);
					other.Dispose();
				}
			}
		}

		[Fact]
		public void Toolbar_NavigateErrorOfItsBrowserReachesTheHandler()
		{
			using (TestToolbar tb = new TestToolbar())
			{
				SHDocVw.WebBrowserClass browser = new SHDocVw.WebBrowserClass();
				((IObjectWithSite)tb).SetSite(new IEHost.BandSite(browser));
				ADXIENavigateErrorEventArgs error = null;
				tb.NavigateError += delegate(ADXIENavigateErrorEventArgs e) { error = e; };
				object missing = Type.Missing;
				browser.Navigate("file:///nonexistent/page.html", ref missing, ref missing, ref missing, ref missing);
				Assert.Equal("file:///nonexistent/page.html", error.Url);
				Assert.NotEqual(0, error.StatusCode);
			}
		}

		[Fact]
		public void Toolbar_KeyboardHookRunsTheShortcutOfThePressedKey()
		{
			using (TestToolbar tb = new TestToolbar())
			{
				ADXIEKeyboardShortcut shortcut = new ADXIEKeyboardShortcut(tb.Components);
				shortcut.ShortcutText = " f5 ";
				int actions = 0;
				shortcut.OnAction += delegate { actions++; };
				// Shortcuts are gathered from the container only when this runs, so this call must
				// come after the shortcut is created.
				CallInternal(tb, "CollectShortcuts");

				object result = CallInternal(tb, "GetMsgProc1", 0, (IntPtr)Keys.F5, IntPtr.Zero);
				Assert.Equal(1, result);
				Assert.Equal(1, actions);
			}
		}

		[Fact]
		public void Module_ProcessKeysRunsTheShortcutOfAPressedKeyOnly()
		{
			using (TestModule m = new TestModule())
			{
				ADXIEKeyboardShortcut shortcut = new ADXIEKeyboardShortcut(m.Components);
				shortcut.ShortcutText = "F7";
				int actions = 0;
				shortcut.OnAction += delegate { actions++; };

				// In a Windows keyboard lParam, bits 31 and 30 set mark a released key, so nothing
				// runs. lParam 1 is a fresh press and runs the shortcut once.
				Assert.Equal(false, CallInternal(m, "ProcessKeys", 0, (IntPtr)Keys.F7, (IntPtr)unchecked((int)0xC0000001)));
				Assert.Equal(true, CallInternal(m, "ProcessKeys", 0, (IntPtr)Keys.F7, (IntPtr)1));
				Assert.Equal(1, actions);
			}
		}

		[Fact]
		public void CommandBar_ButtonClickFromTheToolbarRaisesTheButtonsClick()
		{
			using (TestModule m = new TestModule())
			{
				ADXIEModule.CurrentInstance[m.ThreadID] = m;
				try
				{
					int clicks = 0;
					m.Button.OnClick += delegate { clicks++; };
					ADXIEModule.ADXIECommandDispatcher dispatcher = new ADXIEModule.ADXIECommandDispatcher();
					// The tag is given in upper case although CommandBarTag was set in lower case,
					// so tags match regardless of case. The id the toolbar returns is stored in
					// Button.Id.
					dispatcher.InitializeCommandBar(new NativeToolbar(), 0, "{7D5A2C1E-0B4F-4E8A-9C3D-2F6E1A8B5C40}");
					Assert.Equal(7, m.Button.Id);
					Assert.Same(m.CommandBar, m.Button.CommandBar);

					dispatcher.OnButtonClicked(7);
					dispatcher.OnButtonClicked(8);
					Assert.Equal(1, clicks);
				}
				finally
				{
					ADXIEModule.CurrentInstance.Remove(m.ThreadID);
				}
			}
		}
	}
}
