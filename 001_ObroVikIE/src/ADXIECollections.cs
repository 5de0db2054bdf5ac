using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// Common base of the framework's component collections. Adding or inserting an item hands it
	/// this collection through the item's SetCollection, and removing or clearing takes it back (the
	/// item is then given null). Dispose empties the collection and disposes the items it held.
	/// </summary>
	[ComVisible(false)]
	public abstract class ADXIEComponentCollection<T> : CollectionBase, IDisposable where T : Component
	{
		public T this[int index]
		{
			get { return (T)List[index]; }
			set { List[index] = value; }
		}

		public int Add(T item)
		{
			return List.Add(item);
		}

		public void Insert(int index, T item)
		{
			List.Insert(index, item);
		}

		/// <summary>
		/// An item that is not in the collection is ignored, so an item's own Dispose may call this
		/// after the collection has already let it go.
		/// </summary>
		public void Remove(T item)
		{
			if (List.Contains(item))
				List.Remove(item);
		}

		public bool Contains(T item)
		{
			return List.Contains(item);
		}

		public int IndexOf(T item)
		{
			return List.IndexOf(item);
		}

		public void Dispose()
		{
			T[] items = new T[Count];
			InnerList.CopyTo(items);
			Clear();
			foreach (T item in items)
				item.Dispose();
		}

		internal abstract void SetItemCollection(T item, bool attach);

		protected override void OnValidate(object value)
		{
			if (!(value is T))
				throw new ArgumentException("The collection holds " + typeof(T).Name + " objects only.");
		}

		protected override void OnInsertComplete(int index, object value)
		{
			SetItemCollection((T)value, true);
		}

		protected override void OnRemoveComplete(int index, object value)
		{
			SetItemCollection((T)value, false);
		}

		protected override void OnSetComplete(int index, object oldValue, object newValue)
		{
			SetItemCollection((T)oldValue, false);
			SetItemCollection((T)newValue, true);
		}

		protected override void OnClear()
		{
			foreach (T item in InnerList)
				SetItemCollection(item, false);
		}
	}

	/// <summary>
	/// The module's commands (ADXIEModule.Commands).
	/// </summary>
	public sealed class ADXIECommandCollection : ADXIEComponentCollection<ADXIECommandItem>
	{
		private ADXIEModule owner;

		public ADXIECommandCollection(ADXIEModule owner)
		{
			this.owner = owner;
		}

		public ADXIEModule Owner
		{
			get { return owner; }
		}

		internal override void SetItemCollection(ADXIECommandItem item, bool attach)
		{
			item.SetCollection(attach ? this : null);
		}
	}

	/// <summary>
	/// The module's toolbar descriptions (ADXIEModule.ToolBars).
	/// </summary>
	public sealed class ADXIEToolBarCollection : ADXIEComponentCollection<ADXIEToolBarItem>
	{
		private ADXIEModule owner;

		public ADXIEToolBarCollection(ADXIEModule owner)
		{
			this.owner = owner;
		}

		public ADXIEModule Owner
		{
			get { return owner; }
		}

		/// <summary>
		/// The index of the first item whose ToolBarType names the given toolbar class, or -1.
		/// </summary>
		public int IndexOf(string toolBarType)
		{
			for (int i = 0; i < Count; i++)
				if (Globals.CompareOBDELIXStrings(this[i].ToolBarType, toolBarType))
					return i;
			return -1;
		}

		internal override void SetItemCollection(ADXIEToolBarItem item, bool attach)
		{
			item.SetCollection(attach ? this : null);
		}
	}

	/// <summary>
	/// The module's explorer bar descriptions (ADXIEModule.Bars).
	/// </summary>
	public sealed class ADXIEBarCollection : ADXIEComponentCollection<ADXIEBarItem>
	{
		private ADXIEModule owner;

		public ADXIEBarCollection(ADXIEModule owner)
		{
			this.owner = owner;
		}

		public ADXIEModule Owner
		{
			get { return owner; }
		}

		/// <summary>
		/// The index of the first item whose BarType names the given bar class, or -1.
		/// </summary>
		public int IndexOf(string barType)
		{
			for (int i = 0; i < Count; i++)
				if (Globals.CompareOBDELIXStrings(this[i].BarType, barType))
					return i;
			return -1;
		}

		internal override void SetItemCollection(ADXIEBarItem item, bool attach)
		{
			item.SetCollection(attach ? this : null);
		}
	}

	/// <summary>
	/// The module's context-menu items (ADXIEModule.ContextMenu).
	/// </summary>
	public sealed class ADXIEContextMenuCommandCollection : ADXIEComponentCollection<ADXIECustomContextMenuCommandItem>
	{
		private ADXIEModule owner;

		public ADXIEContextMenuCommandCollection(ADXIEModule owner)
		{
			this.owner = owner;
		}

		public ADXIEModule Owner
		{
			get { return owner; }
		}

		/// <summary>
		/// The item, or popup sub-item at any depth, that holds the given menu id; null when no item
		/// does. Id 0 belongs to no item (items not in a menu report 0).
		/// </summary>
		internal IMenuItem GetItemById(short id)
		{
			if (id == 0)
				return null;
			foreach (ADXIECustomContextMenuCommandItem item in this)
			{
				IMenuItem found = FindItem(item.AsMenuItem, id);
				if (found != null)
					return found;
			}
			return null;
		}

		private static IMenuItem FindItem(IMenuItem item, short id)
		{
			if (item.Id == id)
				return item;
			if (item.Items != null)
			{
				foreach (ADXIECustomMenuItem child in item.Items)
				{
					IMenuItem found = FindItem(child.AsMenuItem, id);
					if (found != null)
						return found;
				}
			}
			return null;
		}

		internal override void SetItemCollection(ADXIECustomContextMenuCommandItem item, bool attach)
		{
			item.SetCollection(attach ? this : null);
		}
	}

	/// <summary>
	/// The items of a popup: ADXIEPopupMenuItem.Items (main menu) or ADXIEContextMenuPopupItem.Items
	/// (context menu).
	/// </summary>
	public sealed class ADXIEMenuItemCollection : ADXIEComponentCollection<ADXIECustomMenuItem>
	{
		private Component owner;

		public ADXIEMenuItemCollection(ADXIEPopupMenuItem owner)
		{
			this.owner = owner;
		}

		public ADXIEMenuItemCollection(ADXIEContextMenuPopupItem owner)
		{
			this.owner = owner;
		}

		public Component Owner
		{
			get { return owner; }
		}

		internal override void SetItemCollection(ADXIECustomMenuItem item, bool attach)
		{
			item.SetCollection(attach ? this : null);
		}
	}

	/// <summary>
	/// The buttons that an ADXIECommands component adds to IE's Command Bar (ADXIECommands.Controls).
	/// </summary>
	public sealed class ADXIECommandsControlCollection : ADXIEComponentCollection<ADXIECustomCommand>
	{
		private ADXIECommands owner;

		public ADXIECommandsControlCollection(ADXIECommands owner)
		{
			this.owner = owner;
		}

		public ADXIECommands Owner
		{
			get { return owner; }
		}

		internal override void SetItemCollection(ADXIECustomCommand item, bool attach)
		{
			item.SetCollection(attach ? this : null);
		}
	}

	/// <summary>
	/// The controls of an ADXIECommandBar (ADXIECommandBar.Controls).
	/// </summary>
	public sealed class ADXIECommandBarControlCollection : ADXIEComponentCollection<ADXIECommandBarControl>
	{
		private ADXIECommandBar owner;

		public ADXIECommandBarControlCollection(ADXIECommandBar owner)
		{
			this.owner = owner;
		}

		public ADXIECommandBar Owner
		{
			get { return owner; }
		}

		/// <summary>
		/// The position of the control that the toolbar knows by the given id, or -1.
		/// </summary>
		public int IndexOf(int controlId)
		{
			for (int i = 0; i < Count; i++)
				if (this[i].Id == controlId)
					return i;
			return -1;
		}

		internal override void SetItemCollection(ADXIECommandBarControl item, bool attach)
		{
			item.SetCollection(attach ? this : null);
		}
	}
}
