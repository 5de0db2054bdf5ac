using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ObroVik.IE
{
	/// <summary>
	/// Collection editor of the Items of ADXIEContextMenuPopupItem and ADXIEPopupMenuItem; adds menu
	/// items, popup menu items and separators.
	/// </summary>
	internal class ADXIEMenuItemsCollectionEditor : CollectionEditor
	{
		public ADXIEMenuItemsCollectionEditor(Type type) : base(type)
		{
		}

		protected override Type[] CreateNewItemTypes()
		{
			return new Type[] { typeof(ADXIEMenuItem), typeof(ADXIEPopupMenuItem), typeof(ADXIESeparatorMenuItem) };
		}
	}

	/// <summary>
	/// Collection editor of ADXIECommands.Controls.
	/// </summary>
	internal class ADXIECommandsCollectionEditor2 : CollectionEditor
	{
		public ADXIECommandsCollectionEditor2(Type type) : base(type)
		{
		}
	}

	/// <summary>
	/// Drop-down list of check boxes, one for each non-zero member of the property's [Flags] enum;
	/// the value becomes the members checked, or the zero member when none is.
	/// </summary>
	internal class ADXIEFlagsEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.DropDown;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			IWindowsFormsEditorService edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
			if (edSvc == null || value == null)
			{
				return value;
			}
			Type enumType = value.GetType();
			long bits = Convert.ToInt64(value);
			CheckedListBox listBox = new CheckedListBox();
			listBox.CheckOnClick = true;
			listBox.BorderStyle = BorderStyle.None;
			ArrayList members = new ArrayList();
			foreach (object member in Enum.GetValues(enumType))
			{
				long memberBits = Convert.ToInt64(member);
				if (memberBits != 0)
				{
					members.Add(memberBits);
					listBox.Items.Add(Enum.GetName(enumType, member), (bits & memberBits) == memberBits);
				}
			}
			edSvc.DropDownControl(listBox);
			bits = 0;
			foreach (int index in listBox.CheckedIndices)
			{
				bits |= (long)members[index];
			}
			listBox.Dispose();
			return Enum.ToObject(enumType, bits);
		}
	}

	/// <summary>
	/// Edits ADXIECustomContextMenuCommandItem.Contexts (ADXIEMenuContexts).
	/// </summary>
	internal class ADXIEContextsEditor : ADXIEFlagsEditor
	{
	}

	/// <summary>
	/// Edits ADXIECustomContextMenuCommandItem.ExtendedContexts (ADXIEExtendedMenuContexts).
	/// </summary>
	internal class ADXIEExtendedContextsEditor : ADXIEFlagsEditor
	{
	}

	/// <summary>
	/// Edits ADXIEHTMLDocEvents.SupportedEvents (ADXIEHTMLSupportedEvents).
	/// </summary>
	internal class ADXIESupportedEventsEditor : ADXIEFlagsEditor
	{
	}

	/// <summary>
	/// Drop-down list of the full names of the project's toolbar classes (for an ADXIEToolBarItem),
	/// bar classes (for an ADXIEBarItem) or both (otherwise), as found by the designer's type
	/// discovery service.
	/// </summary>
	internal class ADXIEItemTypeEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.DropDown;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			IWindowsFormsEditorService edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
			ITypeDiscoveryService discovery = (ITypeDiscoveryService)provider.GetService(typeof(ITypeDiscoveryService));
			if (edSvc == null || discovery == null)
			{
				return value;
			}
			object instance = context != null ? context.Instance : null;
			ListBox listBox = new ListBox();
			listBox.BorderStyle = BorderStyle.None;
			listBox.Sorted = true;
			listBox.MouseUp += delegate { edSvc.CloseDropDown(); };
			foreach (Type type in discovery.GetTypes(typeof(ADXIEUserControl), false))
			{
				bool toolbar = type.IsSubclassOf(typeof(ADXIEToolbar));
				bool bar = type.IsSubclassOf(typeof(ADXIEBar));
				if (instance is ADXIEToolBarItem ? toolbar : instance is ADXIEBarItem ? bar : toolbar || bar)
				{
					listBox.Items.Add(type.FullName);
				}
			}
			listBox.SelectedItem = value;
			edSvc.DropDownControl(listBox);
			if (listBox.SelectedItem != null)
			{
				value = listBox.SelectedItem;
			}
			listBox.Dispose();
			return value;
		}
	}

	/// <summary>
	/// Shows, next to the index, the image of the command's owner list (NormalImages or
	/// LargeImages of the ADXIECommands holding the command); the index is picked from the
	/// converter's list.
	/// </summary>
	internal class ADXIENormalImageIndexEditor : UITypeEditor
	{
		protected virtual bool Large
		{
			get
			{
				return false;
			}
		}

		public override bool GetPaintValueSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		public override void PaintValue(PaintValueEventArgs e)
		{
			ImageList images = ADXIENormalImageIndexConverter.GetImages(e.Context, Large);
			if (images != null && e.Value is int && (int)e.Value >= 0 && (int)e.Value < images.Images.Count)
			{
				e.Graphics.DrawImage(images.Images[(int)e.Value], e.Bounds);
			}
		}
	}

	internal class ADXIELargeImageIndexEditor : ADXIENormalImageIndexEditor
	{
		protected override bool Large
		{
			get
			{
				return true;
			}
		}
	}
}
