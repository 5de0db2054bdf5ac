// Stands in for Internet Explorer: it does IE's part for one add-on and no more. It loads the add-on
// assembly, creates its ADXIEModule subclass and gives it a site (IObjectWithSite.SetSite) whose
// QueryService answers the stand-in browser (stubs/SHDocVw); it shows the module's toolbars as IE's
// rebar does (IDeskBand), an address box, and a page area listing the page's title and links. The
// page's context menu and the Tools menu run the module's commands through the add-on's
// ADXIECommandDispatcher with the page's window object, as IE's script extensions do. Everything runs
// on the UI thread, as on an IE tab's thread. Usage: IEHost <add-on assembly> [url]
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;
using SHDocVw;
using mshtml;
using ObroVik.IE;

namespace IEHost
{
	/// <summary>The DWebBrowserEvents2 events the window follows (DISPIDs from exdispid.h).</summary>
	[ComImport, Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface DWebBrowserEvents2
	{
		[DispId(259)] void DocumentComplete(object pDisp, ref object URL);
		[DispId(271)] void NavigateError(object pDisp, ref object URL, ref object Frame, ref object StatusCode, ref bool Cancel);
	}

	/// <summary>The site IE gives its helper objects and toolbar bands.</summary>
	public class BandSite : IServiceProviderCOM, IInputObjectSite, IOleWindow
	{
		private static readonly Guid SID_SWebBrowserApp = new Guid("0002DF05-0000-0000-C000-000000000046");
		private readonly object browser;
		private readonly Control rebar;

		public BandSite(object browser, Control rebar = null)
		{
			this.browser = browser;
			this.rebar = rebar;
		}

		/// <summary>Answers the browser. There is no other service: no shell browser, so no tab window.</summary>
		public void QueryService(ref Guid guidService, ref Guid riid, out object ppvObject)
		{
			ppvObject = guidService == SID_SWebBrowserApp ? browser : null;
		}

		public void OnFocusChangeIS(object punkObj, int fSetFocus)
		{
		}

		public void GetWindow(out IntPtr hwnd)
		{
			hwnd = rebar == null ? IntPtr.Zero : rebar.Handle;
		}

		public void ContextSensitiveHelp(bool enterMode)
		{
		}
	}

	public class HostWindow : Form, DWebBrowserEvents2
	{
		private readonly WebBrowserClass browser = new WebBrowserClass();
		private readonly ADXIEModule module;
		private readonly Type dispatcherType;
		private readonly TextBox address = new TextBox();
		private readonly Panel rebar = new Panel();
		private readonly ListBox page = new ListBox();

		public HostWindow(Type moduleType)
		{
			Text = "IE stand-in";
			ClientSize = new Size(800, 560);
			MenuStrip menu = new MenuStrip();
			ToolStripMenuItem tools = new ToolStripMenuItem("Tools");
			menu.Items.Add(tools);
			rebar.Dock = DockStyle.Top;
			rebar.Height = 0;
			address.Dock = DockStyle.Top;
			address.KeyDown += delegate(object sender, KeyEventArgs e) { if (e.KeyCode == Keys.Enter) Navigate(address.Text); };
			page.Dock = DockStyle.Fill;
			page.ContextMenuStrip = new ContextMenuStrip();
			// The first line is the title; a double click on a link follows it.
			page.DoubleClick += delegate { if (page.SelectedIndex > 0) Navigate((string)page.SelectedItem); };
			Controls.AddRange(new Control[] { page, rebar, address, menu });
			MainMenuStrip = menu;

			IConnectionPoint point;
			Guid events = typeof(DWebBrowserEvents2).GUID;
			int cookie;
			((IConnectionPointContainer)browser).FindConnectionPoint(ref events, out point);
			point.Advise(this, out cookie);

			BandSite site = new BandSite(browser, rebar);
			module = (ADXIEModule)Activator.CreateInstance(moduleType);
			((IObjectWithSite)module).SetSite(site);
			dispatcherType = Array.Find(moduleType.GetNestedTypes(), t => t.IsSubclassOf(typeof(ADXIEModule.ADXIECommandDispatcher)));
			for (int i = 0; i < module.ToolBars.Count; i++)
				AddBand(moduleType.Assembly.GetType(module.ToolBars[i].ToolBarType), i, site);
			AddCommands(page.ContextMenuStrip.Items, ADXIECommandMenuType.ShowInContextMenu);
			AddCommands(tools.DropDownItems, ADXIECommandMenuType.cmtShowInToolsMenu);
		}

		public void Navigate(string url)
		{
			object none = null;
			browser.Navigate(url, ref none, ref none, ref none, ref none);
		}

		/// <summary>As IE's rebar: create the band, give it the site, ask its size, take its window, show it.</summary>
		private void AddBand(Type type, int bandID, BandSite site)
		{
			IDeskBand band = (IDeskBand)Activator.CreateInstance(type);
			((IObjectWithSite)band).SetSite(site);
			DESKBANDINFO info = new DESKBANDINFO();
			info.dwMask = DBIM.MINSIZE | DBIM.MAXSIZE | DBIM.INTEGRAL | DBIM.ACTUAL | DBIM.TITLE | DBIM.MODEFLAGS | DBIM.BKCOLOR;
			band.GetBandInfo(bandID, 0, ref info);
			IntPtr hwnd;
			band.GetWindow(out hwnd);
			Control control = Control.FromHandle(hwnd);
			control.Dock = DockStyle.Top;
			control.Height = info.ptActual.Y;
			rebar.Controls.Add(control);
			rebar.Height += control.Height;
			ClientSize = new Size(Math.Max(ClientSize.Width, info.ptActual.X), ClientSize.Height);
			band.ShowDW(true);
		}

		private void AddCommands(ToolStripItemCollection items, ADXIECommandMenuType shownIn)
		{
			for (int i = 0; i < module.Commands.Count; i++)
				if (module.Commands[i].ShowInMenu == shownIn)
				{
					int index = i;
					// Run once the menu has closed and let go of the mouse, as IE runs the command's script.
					items.Add(module.Commands[i].Caption, null, delegate { BeginInvoke((MethodInvoker)delegate { RunCommand(index); }); });
				}
		}

		/// <summary>As IE's script extension for a command: the add-on's dispatcher gets the page's window.</summary>
		private void RunCommand(int index)
		{
			HTMLDocumentClass document = browser.Document as HTMLDocumentClass;
			if (document != null)
				((ADXIEModule.ADXIECommandDispatcher)Activator.CreateInstance(dispatcherType)).ExecuteCommand(document.parentWindow, index);
		}

		public void DocumentComplete(object pDisp, ref object URL)
		{
			HTMLDocumentClass document = (HTMLDocumentClass)browser.Document;
			address.Text = browser.LocationURL;
			Text = browser.LocationName + " - IE stand-in";
			List<object> lines = new List<object>();
			lines.Add("Title: " + document.title);
			foreach (IHTMLElement link in document.getElementsByTagName("a"))
			{
				object href = link.getAttribute("href", 0);
				if (href != null)
					lines.Add(href.ToString());
			}
			page.Items.Clear();
			page.Items.AddRange(lines.ToArray());
		}

		public void NavigateError(object pDisp, ref object URL, ref object Frame, ref object StatusCode, ref bool Cancel)
		{
			address.Text = URL.ToString();
			Text = "Cannot display " + URL + " (" + StatusCode + ") - IE stand-in";
		}
	}

	internal static class Program
	{
		[STAThread]
		private static int Main(string[] args)
		{
			if (args.Length == 0)
			{
				Console.Error.WriteLine("usage: IEHost <add-on assembly> [url]");
				return 2;
			}
			Assembly addOn = Assembly.LoadFrom(args[0]);
			Type moduleType = Array.Find(addOn.GetTypes(), t => t.IsSubclassOf(typeof(ADXIEModule)) && !t.IsAbstract);
			HostWindow window = new HostWindow(moduleType);
			if (args.Length > 1)
				window.Shown += delegate { window.Navigate(args[1]); };
			Application.Run(window);
			return 0;
		}
	}
}
