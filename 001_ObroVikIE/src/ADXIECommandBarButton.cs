using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.IE
{
	/// <summary>
	/// A plain button on an ADXIECommandBar.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	[ComVisible(false)]
	public sealed class ADXIECommandBarButton : ADXIECommandBarControl
	{
		public ADXIECommandBarButton()
		{
		}

		public ADXIECommandBarButton(IContainer container) : base(container)
		{
		}
	}
}
