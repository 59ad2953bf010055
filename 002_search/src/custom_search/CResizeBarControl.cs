using System;
using System.Drawing;
using System.Windows.Forms;

namespace custom_search
{
	/// <summary>
	/// Summary description for CResizeBarControl.
	/// </summary>
	internal partial class CResizeBarControl : UserControl
	{
		/// <summary>
		/// Docks the bar on the given side, FIXED_LENGTH pixels thick.
		/// </summary>
		public CResizeBarControl(DockStyle ds)
		{
			this.Dock = ds;
			if (ds == DockStyle.Top || ds == DockStyle.Bottom)
			{
				this.Height = FIXED_LENGTH;
			}
			else
			{
				this.Width = FIXED_LENGTH;
			}
		}
	}
}
