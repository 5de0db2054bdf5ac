// Stands in for the Visual Studio designer: it loads an ADXIEModule on a design surface, as the
// designer does for the module of an add-on project, and shows the module's items in a
// PropertyGrid. The current directory stands for the add-on project folder, whose .resx icons the
// icon editor lists (e.g. run it from 001_ObroVikIE/src).
using System;
using System.Collections;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using ObroVik.IE;

namespace DesignHost
{
	static class Program
	{
		[STAThread]
		static void Main()
		{
			DesignSurface surface = new DesignSurface();
			surface.BeginLoad(typeof(ADXIEModule));
			IDesignerHost host = (IDesignerHost)surface.GetService(typeof(IDesignerHost));
			ADXIEModule module = (ADXIEModule)host.RootComponent;

			// The items a developer drops on the module: a command (icons), a keyboard shortcut
			// (shortcut text) and a context menu popup (Items).
			ADXIECommandItem command = (ADXIECommandItem)host.CreateComponent(typeof(ADXIECommandItem), "adxieCommandItem1");
			module.Commands.Add(command);
			host.CreateComponent(typeof(ADXIEKeyboardShortcut), "adxieKeyboardShortcut1");
			module.ContextMenu.Add((ADXIEContextMenuPopupItem)host.CreateComponent(typeof(ADXIEContextMenuPopupItem), "adxieContextMenuPopupItem1"));

			PropertyGrid grid = new PropertyGrid();
			grid.Dock = DockStyle.Fill;
			Control view = (Control)surface.View;
			view.Dock = DockStyle.Left;
			view.Width = 250;
			ISelectionService selection = (ISelectionService)host.GetService(typeof(ISelectionService));
			selection.SelectionChanged += delegate
			{
				ICollection selected = selection.GetSelectedComponents();
				object[] objects = new object[selected.Count];
				selected.CopyTo(objects, 0);
				grid.SelectedObjects = objects;
			};

			Form form = new Form();
			form.Text = "Design host - " + host.RootComponentClassName;
			form.Size = new Size(720, 520);
			form.Controls.Add(grid);
			form.Controls.Add(view);
			selection.SetSelectedComponents(new object[] { command });
			Application.Run(form);
			surface.Dispose();
		}
	}
}
