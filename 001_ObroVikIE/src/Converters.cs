using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace ObroVik.IE
{
	internal class ADXIECommandMenuTypeConvertor : EnumConverter
	{
		public ADXIECommandMenuTypeConvertor() : base(typeof(ADXIECommandMenuType))
		{
		}
	}

	internal class ADXIEContextsConvertor : EnumConverter
	{
		public ADXIEContextsConvertor() : base(typeof(ADXIEMenuContexts))
		{
		}
	}

	internal class ADXIEExtendedMenuContextsConvertor : EnumConverter
	{
		public ADXIEExtendedMenuContextsConvertor() : base(typeof(ADXIEExtendedMenuContexts))
		{
		}
	}

	internal class ADXIEEventsSetConvertor : EnumConverter
	{
		public ADXIEEventsSetConvertor() : base(typeof(ADXIEHTMLSupportedEvents))
		{
		}
	}

	internal class ADXIELoadBehaviorConvertor : EnumConverter
	{
		public ADXIELoadBehaviorConvertor() : base(typeof(ADXIELoadBehavior))
		{
		}
	}

	internal class ADXIEToolBarPositionConvertor : EnumConverter
	{
		public ADXIEToolBarPositionConvertor() : base(typeof(ADXIEToolBarPosition))
		{
		}
	}

	/// <summary>
	/// Shows ADXIECommands.Controls as "(Collection)".
	/// </summary>
	internal class ADXIECommandsControlCollectionConverter : CollectionConverter
	{
	}

	/// <summary>
	/// Shows the Items of a popup menu item as "(Collection)".
	/// </summary>
	internal class ADXIEMenuItemsCollectionConverter : CollectionConverter
	{
	}

	/// <summary>
	/// Converter of the type-name strings ToolBarType and LoadOnBehalfOf, picked with
	/// ADXIEItemTypeEditor or typed in.
	/// </summary>
	internal class ADXIEForCheckingPurposesConverter : StringConverter
	{
	}

	/// <summary>
	/// Image index of ADXIECustomCommand.NormalImage: "(none)" stands for -1, and the standard
	/// values are -1 and the indices of NormalImages of the ADXIECommands holding the command.
	/// </summary>
	internal class ADXIENormalImageIndexConverter : ImageIndexConverter
	{
		protected virtual bool Large
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// The image list of the ADXIECommands that holds the command being edited, or null.
		/// </summary>
		internal static ImageList GetImages(ITypeDescriptorContext context, bool large)
		{
			ADXIECustomCommand command = context != null ? context.Instance as ADXIECustomCommand : null;
			if (command == null || command.Collection == null || command.Collection.Owner == null)
			{
				return null;
			}
			return large ? command.Collection.Owner.LargeImages : command.Collection.Owner.NormalImages;
		}

		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			ArrayList values = new ArrayList();
			values.Add(-1);
			ImageList images = GetImages(context, Large);
			if (images != null)
			{
				for (int i = 0; i < images.Images.Count; i++)
				{
					values.Add(i);
				}
			}
			return new StandardValuesCollection(values);
		}
	}

	/// <summary>
	/// As ADXIENormalImageIndexConverter, for LargeImage and LargeImages.
	/// </summary>
	internal class ADXIELargeImageIndexConverter : ADXIENormalImageIndexConverter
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
