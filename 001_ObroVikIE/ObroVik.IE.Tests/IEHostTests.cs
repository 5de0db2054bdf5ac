/*
 * Opens IEHost's test window on a module with one explorer bar, picks the bar from the window's
 * menu and closes the window. The shared Raised list records the order of the bar's show and hide
 * events and the module's disconnect.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ObroVik.IE;
using Xunit;

namespace ObroVik.IE.Tests
{
	public class IEHostTests
	{
		static readonly List<string> Raised = new List<string>();

		public class TestBar : ADXIEBar
		{
			public TestBar()
			{
				OnBeforeShow += delegate { Raised.Add("show"); };
				OnBeforeHide += delegate { Raised.Add("hide"); };
			}
		}

		/// <summary>A module with one explorer bar, as an add-on writes one.</summary>
		public class TestModule : ADXIEModule
		{
			private readonly IContainer components = new Container();

			public TestModule()
			{
				Bars.Add(new ADXIEBarItem(components) { BarType = typeof(TestBar).FullName, MenuText = "Test bar" });
				OnDisconnect += delegate { Raised.Add("disconnect"); };
			}

			public override IContainer GetContainer() => components;
		}

		[Fact]
		public void ChosenBarIsShownAndClosingTheWindowHidesItAndDisconnectsTheModule()
		{
			IEHost.HostWindow window = new IEHost.HostWindow(typeof(TestModule));
			window.Show();
			ToolStripMenuItem view = (ToolStripMenuItem)window.MainMenuStrip.Items[0];
			((ToolStripMenuItem)view.DropDownItems[0]).DropDownItems[0].PerformClick();
			Assert.Equal(new[] { "show" }, Raised);
			window.Close();
			Assert.Contains("hide", Raised);
			Assert.Equal("disconnect", Raised[Raised.Count - 1]);
		}
	}
}
