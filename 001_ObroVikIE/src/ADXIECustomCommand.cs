/*
 * Describes one command on an IE toolbar and keeps its settings in fields that the live toolbar
 * state can override. Each property setter first stores the value. Then, once SetCollection has
 * attached the command to a collection whose owner has a window handle, the setter sends that
 * window a message with the new value and an 8-byte block holding the AppDomain id and CommandId.
 * The getters of ShowCaption, Caption, Enabled and Visible prefer the button data that
 * MainThreadWindows holds for the IEModule's main window, and fall back to the fields. GetStyle
 * and GetState turn the fields into toolbar style and state bits, and subclasses may override
 * them.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// The base class for custom IE6 commands: the IE6 button, combo box, drop-down menu, and menu item.
	/// </summary>
	[DesignTimeVisible(false)]
	[ComVisible(false)]
	[ToolboxItem(false)]
	public class ADXIECustomCommand : Component
	{
		/// <summary>
		/// Message codes sent to the owner's window handle by the property setters; each setter
		/// uses exactly one of them.
		/// </summary>
		private const uint xmcIEEnable = 11806;
		private const uint xmcIEVisible = 11807;
		private const uint xmcIESetToolTip = 11808;
		private const uint xmcIESetShowCaption = 11809;
		private const uint xmcIESetCaption = 11811;
		private const uint xmcIEChangeButtonNormalImage = 11812;
		private const uint xmcIEChangeButtonLargeImage = 11813;

		/// <summary>
		/// Toolbar button style bits (first three) and state bits (last two), combined by GetStyle
		/// and GetState and tested by the getters against the live button's fsStyle and fsState.
		/// </summary>
		private const byte BTNS_AUTOSIZE = 0x10;
		private const byte BTNS_NOPREFIX = 0x20;
		private const byte BTNS_SHOWTEXT = 0x40;
		private const byte TBSTATE_ENABLED = 0x04;
		private const byte TBSTATE_HIDDEN = 0x08;

		/// <summary>
		/// Set on the first disposing call, so the command removes itself from its collection only
		/// once.
		/// </summary>
		private bool disposed;
        private ADXIECommandsControlCollection collection;
		private ADXIEModule ieModule;
		/// <summary>
		/// Recomputed from the module assembly's public key token whenever a non-null IEModule is
		/// assigned; see the IEModule setter.
		/// </summary>
		protected uint defaultId;

		/// <summary>
		/// Occurs when the user clicks the button.
		/// </summary>
		[Description("Occurs when the user clicks the button.")]
		public event EventHandler OnClick;

		private bool autoSize = true;
		private bool showCaption = true;
		private string caption = String.Empty;
		private string toolTip = String.Empty;
		private bool enabled = true;
		private bool visible = true;
		/// <summary>
		/// -1 means no image; the image setters reject anything below -1.
		/// </summary>
		private int normalImage = -1;
		private int largeImage = -1;
		/// <summary>
		/// Stays -1 until SetCommandId assigns an id; it keys the live entry in
		/// MainThreadWindows.CommandsInfo and is written into every setter's message block.
		/// </summary>
		private int commandId = -1;

		public ADXIECustomCommand()
		{
			InitializeComponent();
		}

		public ADXIECustomCommand(IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			// Only the first managed dispose does the removal; later calls and calls with
			// disposing false go straight to the base.
			if (disposing && !disposed)
			{
				disposed = true;
				if (collection != null)
				{
					collection.Remove(this);
				}
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
		}

		/// <summary>
		/// Returns or sets the bitmap displayed on the control.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(-1)]
		[Description("Returns or sets the bitmap displayed on the control.")]
		[TypeConverter(typeof(ADXIENormalImageIndexConverter))]
		[Editor(typeof(ADXIENormalImageIndexEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public int NormalImage
        {
            get
            {
                lock (this)
                {
                    return normalImage;
                }
            }
            set
            {
                lock (this)
                {
                    // Values below -1 are ignored without error, and the old index stays in place.
                    if (value >= -1)
                    {
                        normalImage = value;
                        // Without a collection, an owner or a non-zero owner handle, the value is
                        // only stored and nothing is sent.
                        if (this.collection != null && this.collection.Owner != null)
                        {
                            IntPtr parent = this.collection.Owner.Handle;
                            if (parent != IntPtr.Zero)
                            {
                                // Builds the 8-byte block passed as lParam: the current AppDomain
                                // id at offset 0 and CommandId at offset 4, so the receiver can
                                // identify this command; the new index goes as wParam.
                                IntPtr par = Marshal.AllocHGlobal(8);
                                Marshal.WriteInt32(par, AppDomain.CurrentDomain.Id);
                                Marshal.WriteInt32((IntPtr)(par.ToInt32() + 4), CommandId);
                                Win32.SendMessage(parent, xmcIEChangeButtonNormalImage, normalImage, par.ToInt32());
                            }
                        }
                    }
                }
            }
        }
		/// <summary>
		/// Returns or sets the bitmap displayed on the control.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(-1)]
		[Description("Returns or sets the bitmap displayed on the control.")]
		[TypeConverter(typeof(ADXIELargeImageIndexConverter))]
		[Editor(typeof(ADXIELargeImageIndexEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public int LargeImage
        {
            get
            {
                lock (this)
                {
                    return largeImage;
                }
            }
            set
            {
                lock (this)
                {
                    // Same range rule and message layout as NormalImage, but sent with the
                    // large-image message code.
                    if (value >= -1)
                    {
                        largeImage = value;
                        if (this.collection != null && this.collection.Owner != null)
                        {
                            IntPtr parent = this.collection.Owner.Handle;
                            if (parent != IntPtr.Zero)
                            {
                                IntPtr par = Marshal.AllocHGlobal(8);
                                Marshal.WriteInt32(par, AppDomain.CurrentDomain.Id);
                                Marshal.WriteInt32((IntPtr)(par.ToInt32() + 4), CommandId);
                                Win32.SendMessage(parent, xmcIEChangeButtonLargeImage, largeImage, par.ToInt32());
                            }
                        }
                    }
                }
            }
        }

		[Browsable(true)]
		[DefaultValue(true)]
		[Description("")]
        public bool ShowCaption
        {
            get
            {
                lock (this)
                {
                    // Starts from the stored field; when an IEModule is set and the main window's
                    // CommandsInfo has an entry for commandId, the live button's BTNS_SHOWTEXT bit
                    // decides instead.
                    bool result = showCaption;
                    if (ieModule != null)
                    {
                        // Taken while lock(this) is held; the other live getters take the same two
                        // locks in the same order.
                        lock (MainThreadWindows.CurrentInstance)
                        {
                            MainThreadWindows win = MainThreadWindows.CurrentInstance[ieModule.MainWindowHandle.ToInt32()] as MainThreadWindows;
                            if (win != null && win.CommandsInfo.Contains(commandId))
                            {
                                ADXIECommandInfo info = (ADXIECommandInfo)win.CommandsInfo[commandId];
                                // Example: fsStyle 0x50 has the 0x40 bit, so the result is true;
                                // fsStyle 0x30 gives false.
                                result = (info.btn.fsStyle & BTNS_SHOWTEXT) == BTNS_SHOWTEXT;
                            }
                        }
                    }
                    return result;
                }
            }
            set
            {
                lock (this)
                {
                    showCaption = value;
                    if (this.collection != null && this.collection.Owner != null)
                    {
                        IntPtr parent = this.collection.Owner.Handle;
                        if (parent != IntPtr.Zero)
                        {
                            IntPtr par = Marshal.AllocHGlobal(8);
                            Marshal.WriteInt32(par, AppDomain.CurrentDomain.Id);
                            Marshal.WriteInt32((IntPtr)(par.ToInt32() + 4), CommandId);
                            // Booleans are sent as wParam 1 or 0.
                            Win32.SendMessage(parent, xmcIESetShowCaption, showCaption ? 1 : 0, par.ToInt32());
                        }
                    }
                }
            }
        }

		[Browsable(true)]
		[DefaultValue("")]
		[Description("")]
        public string Caption
        {
            get
            {
                lock (this)
                {
                    // Same lookup as ShowCaption: the stored text is returned unless a live button
                    // entry exists for commandId.
                    string result = caption;
                    if (ieModule != null)
                    {
                        lock (MainThreadWindows.CurrentInstance)
                        {
                            MainThreadWindows win = MainThreadWindows.CurrentInstance[ieModule.MainWindowHandle.ToInt32()] as MainThreadWindows;
                            if (win != null && win.CommandsInfo.Contains(commandId))
                            {
                                ADXIECommandInfo info = (ADXIECommandInfo)win.CommandsInfo[commandId];
                                // A non-zero iString is read as a pointer to a string in memory;
                                // zero means the live button has no text, so the result is empty
                                // even when the field holds text.
                                if (info.btn.iString != 0)
                                {
                                    result = Marshal.PtrToStringAuto((IntPtr)info.btn.iString);
                                }
                                else
                                {
                                    result = String.Empty;
                                }
                            }
                        }
                    }
                    return result;
                }
            }
            set
            {
                lock (this)
                {
                    caption = value;
                    if (this.collection != null && this.collection.Owner != null)
                    {
                        IntPtr parent = this.collection.Owner.Handle;
                        if (parent != IntPtr.Zero)
                        {
                            IntPtr par = Marshal.AllocHGlobal(8);
                            Marshal.WriteInt32(par, AppDomain.CurrentDomain.Id);
                            Marshal.WriteInt32((IntPtr)(par.ToInt32() + 4), CommandId);
                            // Null or empty text is sent as 0; otherwise the text is copied into
                            // unmanaged memory and its address is sent as wParam.
                            Win32.SendMessage(parent, xmcIESetCaption, string.IsNullOrEmpty(caption) ? 0 : Marshal.StringToHGlobalAuto(caption).ToInt32(), par.ToInt32());
                        }
                    }
                }
            }
        }

		[Browsable(true)]
		[DefaultValue("")]
		[Description("")]
        public string ToolTip
        {
            get
            {
                lock (this)
                {
                    // Returns only the stored field; unlike Caption there is no live lookup.
                    return toolTip;
                }
            }
            set
            {
                lock (this)
                {
                    toolTip = value;
                    if (this.collection != null && this.collection.Owner != null)
                    {
                        IntPtr parent = this.collection.Owner.Handle;
                        if (parent != IntPtr.Zero)
                        {
                            IntPtr par = Marshal.AllocHGlobal(8);
                            Marshal.WriteInt32(par, AppDomain.CurrentDomain.Id);
                            Marshal.WriteInt32((IntPtr)(par.ToInt32() + 4), CommandId);
                            // Same null-or-empty rule and block layout as the Caption setter.
                            Win32.SendMessage(parent, xmcIESetToolTip, string.IsNullOrEmpty(toolTip) ? 0 : Marshal.StringToHGlobalAuto(toolTip).ToInt32(), par.ToInt32());
                        }
                    }
                }
            }
        }

		[Browsable(true)]
		[DefaultValue(true)]
		[Description("")]
        public bool Enabled
        {
            get
            {
                lock (this)
                {
                    bool result = enabled;
                    if (ieModule != null)
                    {
                        lock (MainThreadWindows.CurrentInstance)
                        {
                            MainThreadWindows win = MainThreadWindows.CurrentInstance[ieModule.MainWindowHandle.ToInt32()] as MainThreadWindows;
                            if (win != null && win.CommandsInfo.Contains(commandId))
                            {
                                ADXIECommandInfo info = (ADXIECommandInfo)win.CommandsInfo[commandId];
                                // True when the live fsState has TBSTATE_ENABLED (0x04).
                                result = (info.btn.fsState & TBSTATE_ENABLED) == TBSTATE_ENABLED;
                            }
                        }
                    }
                    return result;
                }
            }
            set
            {
                lock (this)
                {
                    enabled = value;
                    if (this.collection != null && this.collection.Owner != null)
                    {
                        IntPtr parent = this.collection.Owner.Handle;
                        if (parent != IntPtr.Zero)
                        {
                            IntPtr par = Marshal.AllocHGlobal(8);
                            Marshal.WriteInt32(par, AppDomain.CurrentDomain.Id);
                            Marshal.WriteInt32((IntPtr)(par.ToInt32() + 4), CommandId);
                            Win32.SendMessage(parent, xmcIEEnable, enabled ? 1 : 0, par.ToInt32());
                        }
                    }
                }
            }
        }

		[Browsable(true)]
		[DefaultValue(true)]
		[Description("")]
        public bool Visible
        {
            get
            {
                lock (this)
                {
                    bool result = visible;
                    if (ieModule != null)
                    {
                        lock (MainThreadWindows.CurrentInstance)
                        {
                            MainThreadWindows win = MainThreadWindows.CurrentInstance[ieModule.MainWindowHandle.ToInt32()] as MainThreadWindows;
                            if (win != null && win.CommandsInfo.Contains(commandId))
                            {
                                ADXIECommandInfo info = (ADXIECommandInfo)win.CommandsInfo[commandId];
                                // Inverted test: visible unless the live fsState carries
                                // TBSTATE_HIDDEN (0x08); for example, fsState 0x0C gives false.
                                result = (info.btn.fsState & TBSTATE_HIDDEN) != TBSTATE_HIDDEN;
                            }
                        }
                    }
                    return result;
                }
            }
            set
            {
                lock (this)
                {
                    visible = value;
                    if (this.collection != null && this.collection.Owner != null)
                    {
                        IntPtr parent = this.collection.Owner.Handle;
                        if (parent != IntPtr.Zero)
                        {
                            IntPtr par = Marshal.AllocHGlobal(8);
                            Marshal.WriteInt32(par, AppDomain.CurrentDomain.Id);
                            Marshal.WriteInt32((IntPtr)(par.ToInt32() + 4), CommandId);
                            Win32.SendMessage(parent, xmcIEVisible, visible ? 1 : 0, par.ToInt32());
                        }
                    }
                }
            }
        }

        [Browsable(false)]
        public ADXIECommandsControlCollection Collection
        {
            get
            {
                lock (this)
                {
                    return collection;
                }
            }
        }

		[Browsable(false)]
        public int CommandId
        {
            get { 
                lock(this)
                {
                    return commandId;
                }
            }
        }

        /// <summary>
        /// True only when a subclass's GetItems returns a collection; the base version always
        /// returns null.
        /// </summary>
        internal bool IsParent { get { return GetItems() != null; } }
        internal virtual ADXIEMenuItemCollection GetItems()
        {
            return null;
        }

		internal virtual byte GetStyle()
		{
            // Example: with autoSize and showCaption true and caption "&Open", the result is 0x10
            // | 0x40 = 0x50; caption "Open" adds BTNS_NOPREFIX for 0x70; with showCaption false it
            // is 0x10 | 0x20 = 0x30. It reads the Caption property, so the live button text
            // decides the ampersand test when it exists.
            return (byte)((autoSize ? BTNS_AUTOSIZE : 0) |
                   (showCaption ? BTNS_SHOWTEXT : 0) |
                   ((Caption.IndexOf('&') == -1 || !showCaption) ? BTNS_NOPREFIX : 0));
		}

        internal virtual byte GetState()
        {
            // Example: enabled but hidden gives 0x04 | 0x08 = 0x0C; the default, enabled and
            // visible, gives 0x04.
            return (byte)((enabled ? TBSTATE_ENABLED : 0) |
                   (visible ? 0 : TBSTATE_HIDDEN));
        }
        #region events
        /// <summary>
        /// Exceptions thrown by OnClick handlers do not propagate; they are wrapped and passed to
        /// the module's DoError.
        /// </summary>
        internal virtual void DoOnClick(bool fromShortcut)
        {
            try
            {
                if (OnClick != null)
                    OnClick(this, EventArgs.Empty);
            }
            catch (Exception ex)
            {
                IEModule.DoError(this, ADXIEExternalException.Wrap(ex));
            }
        }

        /// <summary>
        /// Empty hooks that subclasses override to build a drop-down menu and to react to its
        /// items.
        /// </summary>
        internal virtual void DoOnCreateMenu(int lpHMenu)
        {
        } 
        internal virtual void DoOnClickMenuItem(uint itemId)
        {
        }
        #endregion
        #region IEModule
        internal ADXIEModule IEModule
        {
            get { return ieModule; }
            set { 
                ieModule = value;
                if (ieModule != null)
                {
                    // defaultId becomes the sum of each public key token byte times its index, so
                    // byte 0 never counts; for example, bytes {5, 3, 2} give 0 + 3 + 4 = 7. With
                    // no token it stays 0, and assigning null leaves defaultId unchanged.
                    defaultId = 0;
                    byte[] bytes = ieModule.GetType().Assembly.GetName().GetPublicKeyToken();
                    if (bytes != null)
                    {
                        for (int i = 0; i < bytes.Length; i++)
                        {
                            defaultId += bytes[i] * (uint)i;
                        }
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// Called by the owning collection; the setters send messages only while this is non-null.
        /// </summary>
        internal void SetCollection(ADXIECommandsControlCollection collection)
        {
            this.collection = collection;
        }
        /// <summary>
        /// Set this before properties change on a live toolbar, because the getters look up this id
        /// and the setters send it.
        /// </summary>
        internal void SetCommandId(int id)
        {
            commandId = id;
        }
    }
}
