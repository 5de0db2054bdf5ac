using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.IO;
using System.Resources;
using System.Windows.Forms;

namespace ObroVik.IE
{
	/// <summary>
	/// Root designer of an ADXIEModule. Its view lists the components of the module; selecting one
	/// selects it in the designer.
	/// </summary>
	internal class IEModuleDesigner : ComponentDesigner, IRootDesigner
	{
		private ListBox view;

		ViewTechnology[] IRootDesigner.SupportedTechnologies
		{
			get
			{
				return new ViewTechnology[] { ViewTechnology.Default };
			}
		}

		object IRootDesigner.GetView(ViewTechnology technology)
		{
			if (view == null)
			{
				view = new ListBox();
				view.IntegralHeight = false;
				view.SelectedIndexChanged += new EventHandler(view_SelectedIndexChanged);
				IComponentChangeService changes = (IComponentChangeService)GetService(typeof(IComponentChangeService));
				if (changes != null)
				{
					changes.ComponentAdded += new ComponentEventHandler(component_Added);
					changes.ComponentRemoved += new ComponentEventHandler(component_Removed);
				}
				foreach (IComponent component in Component.Site.Container.Components)
				{
					if (component != Component)
					{
						view.Items.Add(component);
					}
				}
			}
			return view;
		}

		private void component_Added(object sender, ComponentEventArgs e)
		{
			view.Items.Add(e.Component);
		}

		private void component_Removed(object sender, ComponentEventArgs e)
		{
			view.Items.Remove(e.Component);
		}

		private void view_SelectedIndexChanged(object sender, EventArgs e)
		{
			ISelectionService selection = (ISelectionService)GetService(typeof(ISelectionService));
			if (selection != null && view.SelectedItem != null)
			{
				selection.SetSelectedComponents(new object[] { view.SelectedItem });
			}
		}

		/// <summary>
		/// Adds "ResxBaseName.Key" for every icon and image held by the .resx files of the project,
		/// i.e. below the current directory, e.g. "Icons.SampleIcon1" for SampleIcon1 in Icons.resx.
		/// </summary>
		public void ScanResxs(ListBox listBox)
		{
			foreach (string file in Directory.GetFiles(Directory.GetCurrentDirectory(), "*.resx", SearchOption.AllDirectories))
			{
				using (ResXResourceReader reader = new ResXResourceReader(file))
				{
					// File references in the .resx are relative to its folder.
					reader.BasePath = Path.GetDirectoryName(file);
					foreach (DictionaryEntry entry in reader)
					{
						if (entry.Value is Icon || entry.Value is Image)
						{
							listBox.Items.Add(Path.GetFileNameWithoutExtension(file) + "." + entry.Key);
						}
					}
				}
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && view != null)
			{
				IComponentChangeService changes = (IComponentChangeService)GetService(typeof(IComponentChangeService));
				if (changes != null)
				{
					changes.ComponentAdded -= new ComponentEventHandler(component_Added);
					changes.ComponentRemoved -= new ComponentEventHandler(component_Removed);
				}
				view.Dispose();
				view = null;
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Root designer of an ADXIEBar: the design surface of a user control.
	/// </summary>
	internal class IEBarDesigner : System.Windows.Forms.Design.DocumentDesigner
	{
	}

	/// <summary>
	/// Root designer of an ADXIEToolbar: the design surface of a user control.
	/// </summary>
	internal class IEToolBarDesigner : System.Windows.Forms.Design.DocumentDesigner
	{
	}

	internal class ADXIECommandItemDesigner : ComponentDesigner
	{
	}

	internal class ADXIEContextMenuCommandItemDesigner : ComponentDesigner
	{
	}

	internal class ADXIEMenuItemDesigner : ComponentDesigner
	{
	}

	internal class ADXIEToolBarItemDesigner : ComponentDesigner
	{
	}

	internal class IEShortcutsDesigner : ComponentDesigner
	{
	}

	/// <summary>
	/// Shows the Items collection, hidden from the property browser by its Browsable(false), so
	/// the items are edited with the collection editor named on the property.
	/// </summary>
	internal class ADXIEContextMenuPopupItemDesigner : ComponentDesigner
	{
		protected override void PreFilterProperties(IDictionary properties)
		{
			base.PreFilterProperties(properties);
			ShowItems(properties, typeof(ADXIEContextMenuPopupItem));
		}

		internal static void ShowItems(IDictionary properties, Type componentType)
		{
			PropertyDescriptor items = (PropertyDescriptor)properties["Items"];
			if (items != null)
			{
				properties["Items"] = TypeDescriptor.CreateProperty(componentType, items, BrowsableAttribute.Yes);
			}
		}
	}

	internal class ADXIEPopupMenuItemDesigner : ComponentDesigner
	{
		protected override void PreFilterProperties(IDictionary properties)
		{
			base.PreFilterProperties(properties);
			ADXIEContextMenuPopupItemDesigner.ShowItems(properties, typeof(ADXIEPopupMenuItem));
		}
	}
}

namespace ObroVik.Editors.UtilityForms
{
	/// <summary>
	/// Designer of ADXIESeparatorMenuItem (named through this namespace's using in that file).
	/// </summary>
	internal class ADXIESeparatorMenuItemDesigner : System.ComponentModel.Design.ComponentDesigner
	{
	}
}
