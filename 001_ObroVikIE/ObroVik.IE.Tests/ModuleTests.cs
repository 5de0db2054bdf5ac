/*
 * Tests that connect a module to a browser object through SetSite and check that browser events,
 * command execution, errors, tab messages and registration reach the module's handlers and the
 * registry. Open creates the browser, sites the module on it and writes a temporary page. Each
 * test navigates to that page, then disposes the module and deletes the page in finally. The Guid
 * attributes of TestModule, TestToolBar and TestBar supply the CLSIDs that the registration keys
 * are named after.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using Interop.SHDocVw;
using Microsoft.Win32;
using mshtml;
using ObroVik.IE;
using SHDocVw;
using Xunit;

namespace ObroVik.IE.Tests
{
	public class ModuleTests
	{
		/// <summary>A module as an add-on writes one: its components live in the container GetContainer returns.</summary>
		[Guid("6A1C2E7B-3D4F-4B8A-9C0D-1E2F3A4B5C6D")]
		public class TestModule : ADXIEModule
		{
			private readonly IContainer components = new Container();
			public readonly ADXIECommandItem Command;

			public TestModule()
			{
				// Commands.Add gives Command its collection and owner. CommandGuid names the
				// Extensions key that registration writes, and Caption becomes its MenuText.
				Command = new ADXIECommandItem(components) { Caption = "Test", CommandGuid = "{9D4F5B0E-6A7C-4EBD-8F3A-4B5C6D7E8F90}", ActiveIcon = "Icons.TestIcon", InactiveIcon = "Icons.TestIcon" };
				Commands.Add(Command);
				ToolBars.Add(new ADXIEToolBarItem(components) { ToolBarType = typeof(TestToolBar).FullName, MenuText = "Test toolbar" });
				Bars.Add(new ADXIEBarItem(components) { BarType = typeof(TestBar).FullName, MenuText = "Test bar" });
			}

			public override IContainer GetContainer() => components;

			/// <summary>
			/// Nested dispatcher class whose full name the registered command script creates to run
			/// commands.
			/// </summary>
			public class TestCommands : ADXIEModule.ADXIECommandDispatcher { }
		}

		[Guid("7B2D3F8C-4E5A-4C9B-8D1E-2F3A4B5C6D7E")]
		public class TestToolBar { }

		[Guid("8C3E4A9D-5F6B-4DAC-9E2F-3A4B5C6D7E8F")]
		public class TestBar { }

		/// <summary>Connects the module to a new stand-in browser and hands it a page to load.</summary>
		private static WebBrowserClass Open(ADXIEModule module, out string page)
		{
			WebBrowserClass browser = new WebBrowserClass();
			((IObjectWithSite)module).SetSite(new IEHost.BandSite(browser));
			// A GUID in the name gives each call its own file, so tests never read another test's
			// page.
			page = Path.Combine(Path.GetTempPath(), "moduletests-" + Guid.NewGuid().ToString("N") + ".html");
			File.WriteAllText(page, "<html><head><title>T</title></head><body><a href='x.jpg'>x</a></body></html>");
			return browser;
		}

		// The handler is added before the module has a site (as VB's Handles does); SetSite advises it.
		[Fact]
		public void DocumentCompleteReachesHandlerWithItsUrl()
		{
			TestModule module = new TestModule();
			string url = null;
			object source = null;
			module.DocumentComplete += (pDisp, u) => { source = pDisp; url = u; };
			string page;
			WebBrowserClass browser = Open(module, out page);
			try
			{
				((WebBrowser)browser).Navigate(page);
				// The handler gets the page as a file URI, so the expected value is built from the
				// path with Uri.AbsoluteUri rather than taken as the raw path.
				Assert.Equal(new Uri(page).AbsoluteUri, url);
				Assert.Same(browser, source);
				Assert.Same(browser, module.IEObj);
				// SetSite also registers the module as the current instance of its thread.
				Assert.Same(module, ADXIEModule.CurrentInstance[module.ThreadID]);
			}
			finally
			{
				module.Dispose();
				File.Delete(page);
			}
		}

		[Fact]
		public void ExecuteCommandReachesOnClickWithTheDocument()
		{
			TestModule module = new TestModule();
			object clicked = null;
			module.Command.OnClick += (sender, htmlDoc) => clicked = htmlDoc;
			string page;
			WebBrowserClass browser = Open(module, out page);
			try
			{
				((WebBrowser)browser).Navigate(page);
				// The dispatcher gets the page's window, as the registered script passes
				// external.menuArguments, and OnClick receives that window's document.
				new TestModule.TestCommands().ExecuteCommand(((HTMLDocumentClass)browser.Document).parentWindow, 0);
				Assert.Same(browser.Document, clicked);
			}
			finally
			{
				module.Dispose();
				File.Delete(page);
			}
		}

		[Fact]
		public void HandlerExceptionReachesOnError()
		{
			TestModule module = new TestModule();
			InvalidOperationException thrown = new InvalidOperationException("handler failed");
			Exception reported = null;
			// The throwing handler runs during the navigation; OnError receives the exception
			// wrapped in ADXIEExternalException.
			module.DownloadBegin += () => throw thrown;
			module.OnError += e => { reported = e.Exception; e.Handled = true; };
			string page;
			WebBrowserClass browser = Open(module, out page);
			try
			{
				((WebBrowser)browser).Navigate(page);
				Assert.IsType<ADXIEExternalException>(reported);
				Assert.Same(thrown, reported.InnerException);
			}
			finally
			{
				module.Dispose();
				File.Delete(page);
			}
		}

		// The Cancel a BeforeNavigate2 handler sets goes back to the browser, which then stops.
		[Fact]
		public void BeforeNavigate2CancelStopsTheNavigation()
		{
			TestModule module = new TestModule();
			bool completed = false;
			module.BeforeNavigate2 += e => e.Cancel = true;
			module.DocumentComplete += (pDisp, u) => completed = true;
			string page;
			WebBrowserClass browser = Open(module, out page);
			try
			{
				((WebBrowser)browser).Navigate(page);
				Assert.False(completed);
				// With the navigation cancelled, no document completes and the browser keeps its
				// empty location.
				Assert.Equal(string.Empty, browser.LocationURL);
			}
			finally
			{
				module.Dispose();
				File.Delete(page);
			}
		}

		// The framework's tab messages reach the module's window procedure, which raises the tab events and no OnSendMessage.
		[Fact]
		public void TabMessagesRaiseTheTabEvents()
		{
			TestModule module = new TestModule();
			string events = string.Empty;
			module.OnTabCreated += (s, e) => events += "created ";
			module.OnTabActivated += (s, e) => events += "activated ";
			module.OnTabMoved += (s, e) => events += "moved ";
			module.OnTabClosed += (s, e) => events += "closed ";
			// Any OnSendMessage would add a message number to events, so the exact expected string
			// also proves these messages do not raise it.
			module.OnSendMessage += e => events += e.Message + " ";
			string page;
			Open(module, out page);
			try
			{
				// WndProc is protected, so it is invoked by reflection on the NativeWindow that
				// owns the module's handle, as if the messages arrived from the system.
				var window = System.Windows.Forms.NativeWindow.FromHandle(module.NativeWindowHandle);
				// CheckTabChangedMessage (posted by SetSite), then the tab band's messages.
				foreach (int msg in new int[] { 11782, 11800, 11802, 11803, 11801 })
					typeof(System.Windows.Forms.NativeWindow).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic)
						.Invoke(window, new object[] { System.Windows.Forms.Message.Create(window.Handle, msg, IntPtr.Zero, IntPtr.Zero) });
				Assert.Equal("created activated moved closed ", events);
			}
			finally
			{
				module.Dispose();
				File.Delete(page);
			}
		}

		// Without a CLSID key under HKCR the entries go below HKCU (Mono's registry here). The bands'
		// CLSID keys stand for the ones regasm writes before it calls the register functions.
		[Fact]
		public void RegisterWritesWhatIEAndTheBandsReadAndUnregisterRemovesIt()
		{
			// Class keys under HKCU's Software\Classes, named by each band type's GUID in braces,
			// where the register functions look them up.
			string toolbarClass = @"Software\Classes\CLSID\" + typeof(TestToolBar).GUID.ToString("B");
			string barClass = @"Software\Classes\CLSID\" + typeof(TestBar).GUID.ToString("B");
			string category = @"\Implemented Categories\{00021493-0000-0000-C000-000000000046}";
			string bho = @"Software\Microsoft\Windows\CurrentVersion\Explorer\Browser Helper Objects\" + typeof(TestModule).GUID.ToString("B");
			string toolbars = @"Software\Microsoft\Internet Explorer\Toolbar";
			string bar = @"Software\Microsoft\Internet Explorer\Explorer Bars\" + typeof(TestBar).GUID.ToString("B");
			string toolbarValue = typeof(TestToolBar).GUID.ToString("B");
			string command = @"Software\Microsoft\Internet Explorer\Extensions\{9D4F5B0E-6A7C-4EBD-8F3A-4B5C6D7E8F90}";
			try
			{
				// Default values set to the type names; registration must replace them with the
				// items' MenuText, as the asserts below show.
				Registry.CurrentUser.CreateSubKey(toolbarClass).SetValue(string.Empty, typeof(TestToolBar).FullName);
				Registry.CurrentUser.CreateSubKey(barClass).SetValue(string.Empty, typeof(TestBar).FullName);
				// The toolbar's register function runs before the module's, the bar's after it.
				ADXIEToolbar.RegisterIEToolBarInternal(typeof(TestToolBar));
				ADXIEModule.RegisterIEModuleInternal(typeof(TestModule));
				ADXIEBar.RegisterIEBarInternal(typeof(TestBar));
				Assert.Equal("Test toolbar", Registry.CurrentUser.OpenSubKey(toolbarClass).GetValue(string.Empty));
				Assert.Equal("Test bar", Registry.CurrentUser.OpenSubKey(barClass).GetValue(string.Empty));
				Assert.NotNull(Registry.CurrentUser.OpenSubKey(barClass + category));
				Assert.NotNull(Registry.CurrentUser.OpenSubKey(bho));
				// The Toolbar key holds one value per toolbar, named by the toolbar's GUID, whose
				// data is the module's full type name.
				Assert.Equal(typeof(TestModule).FullName, Registry.CurrentUser.OpenSubKey(toolbars).GetValue(toolbarValue));
				Assert.Equal(typeof(TestModule).FullName, Registry.CurrentUser.OpenSubKey(bar).GetValue(string.Empty));
				// The command: a Tools menu item and a toolbar button whose script runs the module's dispatcher.
				RegistryKey key = Registry.CurrentUser.OpenSubKey(command);
				// The script and HotIcon values are file paths, which the asserts below open.
				Assert.Equal("{1FBA04EE-3024-11D2-8F1F-0000F87ABD16}", key.GetValue("CLSID"));
				Assert.Equal("Test", key.GetValue("MenuText"));
				string script = (string)key.GetValue("Script"), icon = (string)key.GetValue("HotIcon");
				Assert.Contains("new ActiveXObject(\"" + typeof(TestModule.TestCommands).FullName + "\").ExecuteCommand(external.menuArguments, 0)", File.ReadAllText(script));
				Assert.Equal(16, new System.Drawing.Icon(icon).Width);

				// Unregistering the module alone must remove the module's, toolbar's, bar's and
				// command's entries, the script and icon files, and the MenuText values and
				// category key on the band class keys.
				ADXIEModule.UnregisterIEModuleInternal(typeof(TestModule));
				Assert.Null(Registry.CurrentUser.OpenSubKey(bho));
				Assert.Null(Registry.CurrentUser.OpenSubKey(toolbars).GetValue(toolbarValue));
				Assert.Null(Registry.CurrentUser.OpenSubKey(bar));
				Assert.Null(Registry.CurrentUser.OpenSubKey(command));
				Assert.False(File.Exists(script) || File.Exists(icon));
				Assert.Null(Registry.CurrentUser.OpenSubKey(toolbarClass).GetValue("MenuText"));
				Assert.Null(Registry.CurrentUser.OpenSubKey(barClass).GetValue("MenuText"));
				Assert.Null(Registry.CurrentUser.OpenSubKey(barClass + category));
			}
			finally
			{
				// Clean-up passes false so that keys which registration or unregistration already
				// removed cause no exception.
				Registry.CurrentUser.DeleteSubKeyTree(toolbarClass, false);
				Registry.CurrentUser.DeleteSubKeyTree(barClass, false);
				Registry.CurrentUser.DeleteSubKeyTree(bho, false);
				Registry.CurrentUser.DeleteSubKeyTree(bar, false);
				Registry.CurrentUser.DeleteSubKeyTree(command, false);
			}
		}
	}
}
