using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
    /// <summary>
    /// ADXIECommandItem represents the Command entry in Add-in Express Internet Explorer Add-in.
    /// Add-in Express Internet Explorer Item lets you have some commands within your Add-in Express Internet Explorer Add-in.
    /// </summary>		
    [ToolboxItem(false),
    DesignerAttribute(typeof(ADXIECommandItemDesigner)),
    DesignTimeVisible(false),	
    ComVisible(false)]
    public sealed class ADXIECommandItem : System.ComponentModel.Component
    {
        #region Private data
        /// <summary>
        /// Set on the first disposing call so the item is removed from its collection only once.
        /// </summary>
        private bool disposed;
        private ADXIECommandCollection collection;
        private string caption = string.Empty;
        private string activeIcon = string.Empty;
        private string inactiveIcon = string.Empty;
        private bool defaultVisible = true;
        private bool showInToolbar = true;
        private ADXIECommandMenuType showInMenu = ADXIECommandMenuType.cmtShowInToolsMenu;
        private string scriptPath = string.Empty;
        private string scriptURL = string.Empty;
        private string execPath= string.Empty;
        private string barProgId = string.Empty;
        private string helpText = string.Empty;
        private string commandType = string.Empty;
        /// <summary>
        /// Replaced in InitializeComponent with a new GUID in registry format, e.g. "{1A2B...}" in
        /// upper case, so every command starts with a distinct identifier.
        /// </summary>
        private string commandGuid = "";
        /// <summary>
        /// Taken from the owning collection in SetCollection; DoClick reports handler errors
        /// through it.
        /// </summary>
        private ADXIEModule module;
        /// <summary>
        /// Guards DoClick against re-entry while a click handler is still running.
        /// </summary>
        private bool inUse = false;

        #endregion
        #region Constructors
        /// <summary>
        /// Creates an instance of the ADXIECommandItem class. Use this constructor if you use the Visual Studio Component Designer
        /// supplied by Add-in Express to create a menu item.
        /// </summary>
        /// <param name="container">This parameter is used by Visual Studio to add the component to a container.
        /// You do not need to provide a value for this parameter in your code; Visual Studio does this automatically at deign time. 
        /// More detailed information can be found at http://msdn.microsoft.com/vstudio/ and by searching for "addinitializingllcomponents".</param>		
        public ADXIECommandItem(System.ComponentModel.IContainer container) : this()
        {
            container.Add(this);
        }
        /// <summary>
        /// Creates an instance of the ADXIECommandItem class.
        /// </summary>		
        public ADXIECommandItem() : base()
        {
            //Required by designer
            InitializeComponent();
        }
        #endregion
        #region Dispose
        /// <summary>
        ///  Release all resources used by the component
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if (disposing && !disposed) 
            {
                // Raised before Remove so that a Remove which disposes the item again does not
                // recurse.
                this.disposed = true;//avoid recursion
                if (this.collection != null)
                    this.collection.Remove(this);
            }
            base.Dispose( disposing ); 
        }
        #endregion
        #region InitializeComponent
        /// <summary>
        /// The "B" format wraps the GUID in braces; ToUpper makes the letters upper case.
        /// </summary>
        private void InitializeComponent()
        {
            this.commandGuid = System.Guid.NewGuid().ToString("B").ToUpper();
        }
        #endregion		
        #region Properties	  
        /// <summary>
        /// Gets or sets caption of Add-in Express Command 
        /// </summary>
        /// <value>Returns or sets the caption of the command</value>
        [Category("Add-in Express IE Command"), 
        DefaultValue("The caption of the command."),
        Browsable(true)]
        public string Caption 
        {
            get
            {
                lock(this)
                    return caption;		
            }
            // A null or empty value is ignored and the previous caption kept.
            set
            {
                lock(this)
                    if (value != null && value != string.Empty)
                        caption = value;		
            }
        }
        /// <summary>
        /// Gets or sets the icon of Add-in Express Command for active state
        /// </summary>
        [Category("Add-in Express IE Command"), 
        DefaultValue(""),
        Browsable(true),
        Editor(typeof(OBDELIXIconEditor), typeof(UITypeEditor)),
        Description(" REQUIRED. The resource name of an icon for the toolbar button associated with the command.")]
        public string ActiveIcon 
        {
            get
            {
                lock(this)
                    return activeIcon;		
            }
            set
            {
                lock(this)
                    activeIcon = value;		
            }
        }
        /// <summary>
        /// Gets or sets the icon of Add-in Express Command for inactive state
        /// </summary>
        [Category("Add-in Express IE Command"), 
        DefaultValue(""),
        Browsable(true),
        Editor(typeof(OBDELIXIconEditor), typeof(UITypeEditor)),
        Description(" REQUIRED. The resource name of an icon for the toolbar button associated with the command.")]
        public string InactiveIcon 
        {
            get
            {
                lock(this)
                    return inactiveIcon;		
            }
            set
            {
                lock(this)
                    inactiveIcon = value;		
            }
        }
        /// <summary>
        /// Gets or sets whether this command is visible
        /// </summary>
        /// <value>True if Add-in Express Command should be visible; otherwise false</value>
        [Category("Add-in Express IE Command"), 
        DefaultValue(true),
        Browsable(true),
        Description(" If true (default), the toolbar button associated with the command is shown. If false, the user can show or hide the toolbar button associated with the command using the Customize Command Bar | Add Or Remove Commands context menu item.")]
        public bool DefaultVisible  
        {
            get
            {
                lock(this)
                    return defaultVisible;		
            }
            set
            {
                lock(this)
                    defaultVisible = value;		
            }
        }
        /// <summary>
        /// Gets or sets whether the button is shown in the toolbar
        /// </summary>
        /// <value>True if the button is to be shown in the toolbar; otherwise false</value>
        [Category("Add-in Express IE Command"), 
        DefaultValue(true),
        Browsable(true),
        Description(" If true, the toolbar button associated with the command is shown according to the value of the DefaultVisible property.")]
        public bool ShowInToolbar 
        {
            get
            {
                lock(this)
                    return showInToolbar;		
            }
            set
            {
                lock(this)
                    showInToolbar = value;		
            }
        }
        /// <summary>
        /// Gets or sets whether and where the button is shown in a menu
        /// </summary>
        /// <value>True if the button is to be shown in a menu; otherwise false</value>
        [Category("Add-in Express IE Command"), 
        DefaultValue(ADXIECommandMenuType.cmtShowInToolsMenu),
        Browsable(true),
        RefreshProperties(RefreshProperties.Repaint),
        TypeConverter(typeof( ADXIECommandMenuTypeConvertor))]
        public ADXIECommandMenuType ShowInMenu 
        {
            get
            {
                lock(this)
                    return showInMenu;		
            }
            set
            {
                lock(this)
                    showInMenu = value;		
            }
        }
        /// <summary>
        /// Gets or sets help text for Add-in Express Command
        /// </summary>
        /// <value>Returns or sets the help string which is shown in the status bar when the user selects the menu item associated with the command</value>
        [Category("Add-in Express IE Command"), 
        DefaultValue(""),
        Browsable(true),
        Description(" Returns or sets the help string which is shown in the status bar when the user selects the menu item associated with the command.")]
        public string HelpText 
        {
            get
            {
                lock(this)
                    return helpText;		
            }
            set
            {
                lock(this)
                    helpText = value;		
            }
        }
        /// <summary>
        /// Returns or sets command GUID
        /// </summary>
        [Browsable(false),
        DefaultValue("")]
        public string CommandGuid
        {
            get
            {
                lock(this)
                    return commandGuid;		
            }
            // A null or empty value is ignored, so the command always keeps a GUID once
            // InitializeComponent has run.
            set
            {
                lock(this)
                    if (value != string.Empty && value != null)
                        commandGuid = value;		
            }
        }
        /// <summary>
        /// Returns ADXIECommandCollection the component belongs to
        /// </summary>
        /// <value>Returns ADXIECommandCollection instance the component belongs to</value>
        [Browsable(false)]
        public ADXIECommandCollection Collection
        {
            get
            {
                lock(this)
                    return collection;		
            }
        }
        #endregion
        /// <summary>
        /// The module is taken from the new collection only when it is not null; detaching keeps
        /// the previous module.
        /// </summary>
        internal void SetCollection(ADXIECommandCollection collection) 
        {
            this.collection = collection;
            if (collection != null )
                this.module = collection.Owner;
        }

        #region DoClick
        /// <summary>
        /// Use this event to perform necessary processing when the user clicks a custom Internet Explorer Command
        /// </summary>
        [Category("Add-in Express IE Comamnd")]
        public event ADXIECommandClick_EventHandler OnClick = null;
        /// <summary>
        /// A click arriving while the handler still runs, for example from a nested message loop,
        /// is dropped rather than queued.
        /// </summary>
        internal void DoClick(object htmlDocument)
        {
            if (this.OnClick != null && !this.inUse)
            {
                this.inUse = true;
                try
                {
                    OnClick(this, htmlDocument);
                }
                catch(System.Exception e)
                {
                    // Handler exceptions are wrapped and passed to the owning module instead of
                    // escaping to the caller.
                    this.module.DoError(this, ADXIEExternalException.Wrap(e));
                }
                finally
                {
                    // Cleared in finally so a throwing handler does not block all later clicks.
                    this.inUse = false;
                }
            }
        }
        #endregion
    }
}
