using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Drawing;

namespace ObroVik.IE
{
	[ToolboxBitmap(typeof(ADXIECommands), "Commands.bmp")]
	[ToolboxItem(false)]
	[ComVisible(false)]
	[DesignTimeVisible(true)]
	public sealed class ADXIECommands: System.ComponentModel.Component
	{
		private IntPtr handle = IntPtr.Zero;
		private bool disposed = false;
		private ADXIECommandsControlCollection controls;
		private ADXIEModule ieModule;
		/// <summary>
		/// Base command id computed in InitializeCommands; each toolbar command gets this value
		/// plus its index, and Id exposes it.
		/// </summary>
		private short tokenSum = 0;
		private ImageList normalImages;
		private ImageList largeImages;

		public ADXIECommands()
		{
			InitializeComponent();
		}

		public ADXIECommands(System.ComponentModel.IContainer container)
		{
			// Registering with the container lets the container dispose this component along with
			// its other components.
			container.Add(this);
			InitializeComponent();
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// The disposed flag means the control collection is disposed only once, even if
			// Dispose runs again.
			if(disposing && ! disposed)
			{
				disposed = true;
				if(controls != null)
				{
					controls.Dispose();
				}
			}
			base.Dispose(disposing);	
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.controls = new ADXIECommandsControlCollection(this);
		}
		#endregion

		#region Properties
		// The normal-size image list
		[Description("An ImageList component providing images for command bar buttons.")]
		[Browsable(true), DefaultValue((string)null)]
		[RefreshProperties(RefreshProperties.Repaint)]
		public ImageList NormalImages
		{
			get
			{
				// All public property accessors lock on this instance, so reads and writes from
				// different threads are serialized.
				lock(this)
				{
					return this.normalImages;
				}
			}
			set
			{
				lock(this)
				{
					this.normalImages = value;
				}
			}
		}

		// The large-size image list
		[DefaultValue((string)null)]
		[RefreshProperties(RefreshProperties.Repaint)]
		[Description("An ImageList component providing images for command bar buttons.")]
		[Browsable(true)]
		public ImageList LargeImages
		{
			get
			{
				lock(this)
				{
					return this.largeImages;
				}
			}
			set
			{
				lock(this)
				{
					this.largeImages = value;
				}
			}
		}

		// Gets the collection of ADXIECustomCommand controls
		[Description("Controls on the IE Commands toolbar.")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Editor(typeof(ADXIECommandsCollectionEditor2), typeof(UITypeEditor))]
		[TypeConverter(typeof(ADXIECommandsControlCollectionConverter))]
		public ADXIECommandsControlCollection Controls
		{
			get
			{
				lock(this)
				{
					return this.controls; 
				}
			}
			set
			{
				lock(this)
				{
					this.controls = value; 
				}
			}
		}

		[Browsable(false)]
		public IntPtr Handle
		{
			get
			{
				lock(this)
				{
					return this.handle; 
				}
			}
		}
		#endregion

		#region Internal
		/// <summary>
		/// Records the window handle and module, then builds command data only when there are
		/// controls, the main window has a MainThreadWindows entry, and that entry holds no
		/// commands yet.
		/// </summary>
		internal void InitializeCommands(ADXIEModule module, IntPtr handle)
		{
			this.handle = handle;
			this.ieModule = module;
			if(this.controls.Count > 0)
			{
				MainThreadWindows mainWindows = MainThreadWindows.CurrentInstance[this.ieModule.MainWindowHandle.ToInt32()] as MainThreadWindows;
				if(mainWindows != null)
				{
					short guidToken = (short)0;
					this.tokenSum = 0;
					// The base id is a weighted byte sum: byte i is multiplied by i + 1, so token
					// bytes {2, 3} give 2*1 + 3*2 = 8; a null token leaves the sum at 0.
					byte[] publicKey = this.ieModule.GetType().Assembly.GetName().GetPublicKeyToken();
					if(publicKey != null)
					{
						for(int i = 0; i < publicKey.Length; i++)
						{
							this.tokenSum += (short)(publicKey[i] * (i + 1));
						}
					}
					// The module type's GUID bytes are summed the same way, weighting each of the
					// 16 bytes by its position plus one.
					byte[] bGuid = this.ieModule.GetType().GUID.ToByteArray();
					for(int i = 0; i < bGuid.Length; i++)
					{
						guidToken += (short)(bGuid[i] * (i + 1));
					}
					// The GUID sum is added only if the total plus 100 fits in a short; with 30000
					// and 3000, 33100 exceeds 32767, so the base stays 30000.
					if((this.tokenSum + guidToken + 100) <= short.MaxValue)
					{
						this.tokenSum += guidToken;
					}

					if(mainWindows.CommandsInfo.Count == 0)
					{
						for(int i = 0; i < this.Controls.Count; i++)
						{
							ADXIECustomCommand cmd = this.Controls[i];
							// Ids are consecutive from the base: with base 500, three commands get
							// 500, 501 and 502.
							int id = this.tokenSum + i;
							cmd.IEModule = this.ieModule;
							cmd.SetCommandId(id);

							Win32.TBBUTTON btn = new Win32.TBBUTTON();
							btn.fsState = cmd.GetState();
							btn.fsStyle = cmd.GetStyle();
							btn.idCommand = id;
							// The caption is copied to unmanaged memory, and iString holds that
							// pointer cast to int.
							btn.iString = (int)Marshal.StringToHGlobalAuto(cmd.Caption);
							// No image index is assigned to the button here; both iBitmap and
							// defaultImageIndex start at -1.
							btn.iBitmap = -1;

							ADXIECommandInfo cmdInfo = new ADXIECommandInfo();
							cmdInfo.tooltip = cmd.ToolTip;
							cmdInfo.defaultImageIndex = -1;
							cmdInfo.largeImage = cmd.LargeImage;
							cmdInfo.normalImage = cmd.NormalImage;
							cmdInfo.btn = btn;
							
							// The shared table is keyed by command id, which makes it non-empty,
							// so later calls skip this whole setup.
							mainWindows.CommandsInfo[id] = cmdInfo;
						}
						if(this.NormalImages != null)
						{
							for(int i = 0; i < this.NormalImages.Images.Count; i++)
							{
								Bitmap bmp = null;
								try
								{
									// Each image is cloned and converted to a GDI bitmap handle,
									// and the list stores that handle; the managed clone is
									// disposed in finally.
									bmp = this.NormalImages.Images[i].Clone() as Bitmap;
									mainWindows.ImageList16.Add(bmp.GetHbitmap());
								}
								finally
								{
									if(bmp != null)
									{
										bmp.Dispose();
									}
								}
							}
						}
						if(this.LargeImages != null)
						{
							for(int i = 0; i < this.LargeImages.Images.Count; i++)
							{
								Bitmap bmp = null;
								try
								{
									bmp = this.LargeImages.Images[i].Clone() as Bitmap;
									mainWindows.ImageList24.Add(bmp.GetHbitmap());
								}
								finally
								{
									if(bmp != null)
									{
										bmp.Dispose();
									}
								}
							}
						}
						// Pads the shorter list with default face images so both lists have the
						// same count; with 5 normal and 3 large images, diff is 2, so two
						// largeface handles are added to ImageList24.
						if(mainWindows.ImageList16.Count != mainWindows.ImageList24.Count)
						{
							Bitmap bmp = null;
							IList list = null;
							try
							{
								int diff = mainWindows.ImageList16.Count - mainWindows.ImageList24.Count;
								if(diff < 0)
								{
									diff *= -1;
									list = mainWindows.ImageList16;
									bmp = ieresx.smallface.ToBitmap();
								}
								else
								{
									list = mainWindows.ImageList24;
									bmp = ieresx.largeface.ToBitmap();
								}
								for(int i = 0; i < diff; i ++)
								{
									// One Bitmap yields a separate handle on each GetHbitmap call,
									// so each padding entry is its own GDI object.
									list.Add(bmp.GetHbitmap());
								}
							}
							finally
							{
								if(bmp != null)
								{
									bmp.Dispose();
								}
							}
						}
					}
				}
			}
		}

		internal ADXIEModule IEModule
		{
			get
			{
				return this.ieModule;
			}
		}

		/// <summary>
		/// Returns the base id computed by InitializeCommands, which stays 0 until that method runs
		/// with at least one control.
		/// </summary>
		internal short Id
		{
			get
			{
				return this.tokenSum;
			}
		}
		#endregion
	}
}
