// Stands in for Internet Explorer: it does IE's part for one add-on and no more. It loads the add-on
// assembly, creates its ADXIEModule subclass and gives it a site (IObjectWithSite.SetSite) whose
// QueryService answers the stand-in browser (stubs/SHDocVw); it shows the module's toolbars as IE's
// rebar does (IDeskBand) and its explorer bars beside the page when chosen under View > Explorer Bars,
// an address box, and a page area listing the page's title and links. The page's context menu and the
// Tools menu run the module's commands through the add-on's ADXIECommandDispatcher with the page's
// window object, as IE's script extensions do. When the window closes, it closes the bands and takes
// the site from them and the module. Everything runs on the UI thread, as on an IE tab's thread.
// Usage: IEHost <add-on assembly> [url]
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
		private readonly List<IDeskBand> bands = new List<IDeskBand>();
		private readonly BandSite site;

		public HostWindow(Type moduleType)
		{
			Text = "IE stand-in";
			ClientSize = new Size(800, 560);
			MenuStrip menu = new MenuStrip();
			ToolStripMenuItem tools = new ToolStripMenuItem("Tools");
			ToolStripMenuItem explorerBars = new ToolStripMenuItem("Explorer Bars");
			menu.Items.Add(new ToolStripMenuItem("View", null, explorerBars));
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

			site = new BandSite(browser, rebar);
			module = (ADXIEModule)Activator.CreateInstance(moduleType);
			((IObjectWithSite)module).SetSite(site);
			dispatcherType = Array.Find(moduleType.GetNestedTypes(), t => t.IsSubclassOf(typeof(ADXIEModule.ADXIECommandDispatcher)));
			for (int i = 0; i < module.ToolBars.Count; i++)
				AddBand(moduleType.Assembly.GetType(module.ToolBars[i].ToolBarType), i);
			for (int i = 0; i < module.Bars.Count; i++)
			{
				ToolStripMenuItem item = new ToolStripMenuItem(module.Bars[i].MenuText);
				Type type = moduleType.Assembly.GetType(module.Bars[i].BarType);
				int bandID = i;
				item.Click += delegate { ChooseBar(item, type, bandID); };
				explorerBars.DropDownItems.Add(item);
			}
			AddCommands(page.ContextMenuStrip.Items, ADXIECommandMenuType.ShowInContextMenu);
			AddCommands(tools.DropDownItems, ADXIECommandMenuType.cmtShowInToolsMenu);
		}

		public void Navigate(string url)
		{
			object none = null;
			browser.Navigate(url, ref none, ref none, ref none, ref none);
		}

		/// <summary>As IE: create the band, give it the site, ask its size, take its window.</summary>
		private IDeskBand CreateBand(Type type, int bandID, ref DESKBANDINFO info, out Control control)
		{
			IDeskBand band = (IDeskBand)Activator.CreateInstance(type);
			bands.Add(band);
			((IObjectWithSite)band).SetSite(site);
			info.dwMask = DBIM.MINSIZE | DBIM.MAXSIZE | DBIM.INTEGRAL | DBIM.ACTUAL | DBIM.TITLE | DBIM.MODEFLAGS | DBIM.BKCOLOR;
			band.GetBandInfo(bandID, 0, ref info);
			IntPtr hwnd;
			band.GetWindow(out hwnd);
			control = Control.FromHandle(hwnd);
			return band;
		}

		/// <summary>As IE's rebar: place the toolbar above the page and show it.</summary>
		private void AddBand(Type type, int bandID)
		{
			DESKBANDINFO info = new DESKBANDINFO();
			Control control;
			IDeskBand band = CreateBand(type, bandID, ref info, out control);
			control.Dock = DockStyle.Top;
			control.Height = info.ptActual.Y;
			rebar.Controls.Add(control);
			rebar.Height += control.Height;
			ClientSize = new Size(Math.Max(ClientSize.Width, info.ptActual.X), ClientSize.Height);
			band.ShowDW(true);
		}

		/// <summary>As IE's View > Explorer Bars: the first choice creates the bar beside the page; each choice shows or hides it.</summary>
		private void ChooseBar(ToolStripMenuItem item, Type type, int bandID)
		{
			if (item.Tag == null)
			{
				DESKBANDINFO info = new DESKBANDINFO();
				Control control;
				item.Tag = CreateBand(type, bandID, ref info, out control);
				control.Dock = DockStyle.Left;
				control.Width = Math.Max(control.Width, info.ptMinSize.X);
				Controls.Add(control);
				Controls.SetChildIndex(control, 1);
			}
			item.Checked = !item.Checked;
			((IDeskBand)item.Tag).ShowDW(item.Checked);
		}

		/// <summary>As IE when its window closes: hide and close the bands, then take the site from them and the module.</summary>
		protected override void OnFormClosed(FormClosedEventArgs e)
		{
			foreach (IDeskBand band in bands)
			{
				band.ShowDW(false);
				band.CloseDW(0);
				Unsite(band);
			}
			Unsite(module);
			base.OnFormClosed(e);
		}

		/// <summary>IE takes no notice of what SetSite(null) returns; here the framework's ReleaseComObject of the managed stand-ins throws after its handlers.</summary>
		private static void Unsite(object unit)
		{
			try
			{
				((IObjectWithSite)unit).SetSite(null);
			}
			catch (ArgumentException)
			{
			}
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
