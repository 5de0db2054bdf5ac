/*
 * Tests for the property editors and converters the designer uses, run without an IDE. A Browser
 * object plays the property grid's context, drop-down service and type discovery. Edit fetches a
 * property's UITypeEditor through TypeDescriptor and calls EditValue with it. Each editor shows
 * its list through DropDownControl, where the test's pick callback checks and changes the
 * selection before the editor reads it back.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.IO;
using System.Linq;
using System.Resources;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using ObroVik.IE;
using Xunit;

namespace ObroVik.IE.Tests
{
	/// <summary>
	/// Public so that the item type editor, which gets the test assembly's types from
	/// Browser.GetTypes, can offer it as a toolbar class.
	/// </summary>
	public class DesignTimeToolbar : ADXIEToolbar
	{
	}

	public class DesignTimeBar : ADXIEBar
	{
	}

	public class DesignTimeTests
	{
		/// <summary>
		/// What the property browser hands an editor; Pick acts on the drop-down while it is open.
		/// </summary>
		class Browser : ITypeDescriptorContext, IWindowsFormsEditorService, ITypeDiscoveryService
		{
			public object Instance { get; set; }
			public IServiceProvider Services;
			public Action<Control> Pick;
			/// <summary>
			/// Answers for the three interfaces Browser implements itself and passes any other
			/// request to Services, giving null when none is set.
			/// </summary>
			public object GetService(Type t) => t.IsInstanceOfType(this) ? this : Services?.GetService(t);
			/// <summary>
			/// Calls Pick at once, before EditValue returns, so the selection Pick makes is what
			/// the editor reads afterwards.
			/// </summary>
			public void DropDownControl(Control control) => Pick(control);
			public void CloseDropDown() { }
			public DialogResult ShowDialog(Form dialog) => DialogResult.OK;
			public ICollection GetTypes(Type baseType, bool excludeGlobalTypes) => typeof(DesignTimeTests).Assembly.GetTypes();
			public IContainer Container => null;
			public PropertyDescriptor PropertyDescriptor => null;
			public bool OnComponentChanging() => true;
			public void OnComponentChanged() { }
		}

		static object Edit(object component, string property, object value, Action<Control> pick, IServiceProvider services = null)
		{
			UITypeEditor editor = (UITypeEditor)TypeDescriptor.GetProperties(component)[property].GetEditor(typeof(UITypeEditor));
			Browser browser = new Browser { Instance = component, Pick = pick, Services = services };
			return editor.EditValue(browser, browser, value);
		}

		static string[] Texts(Control list) => ((ListBox)list).Items.Cast<object>().Select(i => i.ToString()).ToArray();

		[Fact]
		public void ShortcutEditorNoneGivesEmptyText()
		{
			// Index 0 is the entry that clears the shortcut, so the previous Ctrl+A becomes an
			// empty string.
			object result = Edit(new ADXIEKeyboardShortcut(), "ShortcutText", "Ctrl+A", list => ((ListBox)list).SelectedIndex = 0);
			Assert.Equal(string.Empty, result);
		}

		[Fact]
		public void IconEditorListsTheImagesOfTheProjectResx()
		{
			string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
			Directory.CreateDirectory(folder);
			string current = Directory.GetCurrentDirectory();
			using (ResXResourceWriter writer = new ResXResourceWriter(Path.Combine(folder, "Icons.resx")))
			{
				// One image and one string resource: only the image should be listed, named after
				// the resx file and the resource, as Icons.Picture.
				writer.AddResource("Picture", new Bitmap(1, 1));
				writer.AddResource("Title", "not an image");
			}
			DesignSurface surface = new DesignSurface();
			try
			{
				// Loading a module on the surface gives the editor a designer host as a service;
				// Icons.resx is found only after the current directory moves to folder.
				surface.BeginLoad(typeof(ADXIEModule));
				Directory.SetCurrentDirectory(folder);
				object result = Edit(new ADXIECommandItem(), "ActiveIcon", string.Empty, list =>
				{
					Assert.Equal(new[] { "Icons.Picture" }, Texts(list));
					((ListBox)list).SelectedIndex = 0;
				}, surface);
				Assert.Equal("Icons.Picture", result);
			}
			finally
			{
				// The old directory is restored before the folder is deleted, since a process's
				// current directory cannot be removed on Windows.
				Directory.SetCurrentDirectory(current);
				surface.Dispose();
				Directory.Delete(folder, true);
			}
		}

		[Fact]
		public void ItemTypeEditorListsToolbarClassesForAToolbarItem()
		{
			string toolbar = typeof(DesignTimeToolbar).FullName;
			object result = Edit(new ADXIEToolBarItem(), "ToolBarType", string.Empty, list =>
			{
				Assert.Contains(toolbar, Texts(list));
				Assert.DoesNotContain(typeof(DesignTimeBar).FullName, Texts(list));
				((ListBox)list).SelectedItem = toolbar;
			});
			Assert.Equal(toolbar, result);
		}

		[Fact]
		public void ContextsEditorGivesTheCheckedContexts()
		{
			object result = Edit(new ADXIEContextMenuCommandItem(), "Contexts", ADXIEMenuContexts.mcImages | ADXIEMenuContexts.mcTables, control =>
			{
				CheckedListBox list = (CheckedListBox)control;
				// The list opens with the incoming flags checked; unchecking mcImages and checking
				// mcAnchor turns mcImages | mcTables into mcTables | mcAnchor.
				Assert.Equal(new[] { "mcImages", "mcTables" }, list.CheckedItems.Cast<string>());
				list.SetItemChecked(list.Items.IndexOf("mcImages"), false);
				list.SetItemChecked(list.Items.IndexOf("mcAnchor"), true);
			});
			Assert.Equal(ADXIEMenuContexts.mcTables | ADXIEMenuContexts.mcAnchor, result);
		}

		[Fact]
		public void ImageIndexConverterOffersNoneAndTheOwnerImages()
		{
			ADXIECommands commands = new ADXIECommands();
			commands.NormalImages = new ImageList();
			commands.NormalImages.Images.Add(new Bitmap(16, 16));
			commands.NormalImages.Images.Add(new Bitmap(16, 16));
			ADXIECustomCommand command = new ADXIECustomCommand();
			commands.Controls.Add(command);
			TypeConverter converter = TypeDescriptor.GetProperties(command)["NormalImage"].Converter;
			Browser context = new Browser { Instance = command };
			// -1 comes first and stands for no image, followed by one index per image in the
			// owning ADXIECommands' NormalImages.
			Assert.Equal(new object[] { -1, 0, 1 }, converter.GetStandardValues(context).Cast<object>());
			Assert.Equal("(none)", converter.ConvertToString(context, -1));
		}

		[Fact]
		public void PopupDesignerShowsItems()
		{
			using (DesignSurface surface = new DesignSurface())
			{
				surface.BeginLoad(typeof(ADXIEModule));
				IDesignerHost host = (IDesignerHost)surface.GetService(typeof(IDesignerHost));
				// Created through the designer host so the popup gets its designer, which must
				// leave Items browsable.
				IComponent popup = host.CreateComponent(typeof(ADXIEPopupMenuItem));
				Assert.True(TypeDescriptor.GetProperties(popup)["Items"].IsBrowsable);
			}
		}
	}
}
