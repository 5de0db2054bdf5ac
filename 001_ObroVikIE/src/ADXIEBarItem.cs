using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// Describes one explorer bar: type name, title, menu text, help text and the minimum and
	/// maximum sizes. It also holds the live bar object once one has been attached.
	/// </summary>
	[DesignTimeVisible(false)]
	[ComVisible(false)]
	[ToolboxItem(false)]
	public sealed class ADXIEBarItem : System.ComponentModel.Component
	{
		private bool disposed;
		private ADXIEBarCollection collection;
		private ADXIEModule module;
		private ADXIEBar barObj;
		private string barType = String.Empty;
		private string title = String.Empty;
		private string helpText = String.Empty;
		private string menuText = String.Empty;
		private int minSize = -1;
		private int maxSize = -1;

		public ADXIEBarItem(IContainer container)
		{
			container.Add(this);
		}

		public ADXIEBarItem()
		{
		}

		///<summary>
		/// Releases the unmanaged resources used by the ADXIEBarItem and optionally releases the managed resources.
		///</summary>
		protected override void Dispose(bool disposing)
		{
			// Removes this item from its collection once; later Dispose calls do nothing beyond
			// the base class.
			if (disposing && !disposed)
			{
				disposed = true;
				if (collection != null)
					collection.Remove(this);
			}
			base.Dispose(disposing);
		}

		[Browsable(true)]
		[DefaultValue("")]
		[Category("IE Bar")]
		[Description("The type name of the bar.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[TypeConverter(typeof(ADXIEForCheckingPurposesConverter))]
		[Editor(typeof(ADXIEItemTypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public string BarType
		{
			get { lock (this) { return barType; } }
			set { lock (this) { barType = value; } }
		}

		[Browsable(true)]
		[DefaultValue("")]
		[Category("IE Bar")]
		[Description("The title of the bar.")]
		public string Title
		{
			get { lock (this) { return title; } }
			set { lock (this) { title = value; } }
		}

		[Browsable(true)]
		[DefaultValue("")]
		[Category("IE Bar")]
		[Description("Returns or sets the help string which is shown in the status bar when the user selects the menu item associated with the bar.")]
		public string HelpText
		{
			get { lock (this) { return helpText; } }
			set { lock (this) { helpText = value; } }
		}

		[Browsable(true)]
		[DefaultValue("")]
		[Category("IE Bar")]
		[Description("The text of the menu item associated with the bar. See menu View | Explorer Bars | %BarItem.MenuText%.")]
		public string MenuText
		{
			get { lock (this) { return menuText; } }
			set { lock (this) { menuText = value; } }
		}

		/// <summary>
		/// The smallest size of the bar; -1 leaves it to the browser.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(-1)]
		[Category("IE Bar")]
		[Description("The minimal size of the bar.")]
		public int MinSize
		{
			get { lock (this) { return minSize; } }
			set { lock (this) { minSize = value; } }
		}

		/// <summary>
		/// The largest size of the bar; -1 means no limit.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(-1)]
		[Category("IE Bar")]
		[Description("The maximal size of the bar.")]
		public int MaxSize
		{
			get { lock (this) { return maxSize; } }
			set { lock (this) { maxSize = value; } }
		}

		[Browsable(false)]
		public ADXIEBar BarObj
		{
			get { lock (this) { return barObj; } }
		}

		[Browsable(false)]
		public ADXIEBarCollection Collection
		{
			get { lock (this) { return collection; } }
		}

		/// <summary>
		/// Attaching to a collection also takes that collection's owner as the module. Passing null
		/// clears the collection but keeps the previous module.
		/// </summary>
		internal void SetCollection(ADXIEBarCollection collection)
		{
			this.collection = collection;
			if (collection != null)
				this.module = collection.Owner;
		}

		/// <summary>
		/// The bar object is set only from inside the assembly; BarObj returns null until this has
		/// been called.
		/// </summary>
		internal void SetBarObj(ADXIEBar bar)
		{
			this.barObj = bar;
		}
	}
}
