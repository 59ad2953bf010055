using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace custom_search
{
	/// <summary>
	/// Derived list view to handle on layout column auto adjustment.
	/// </summary>
	public class ListViewTemplate : ListView
	{		
		#region fields		
		private Container components = null;
		public const int WS_EX_LAYOUTRTL = 0x400000;
		public const int WS_EX_NOINHERITLAYOUT = 0x100000;
		private const int WM_PAINT = 0x000F;
		private bool rigthToLeft = false;
		private const int AUTOSIZE_LASTCOL = -2;
		public bool IsLastColumAutoSize;
		#endregion
	
		#region constructor(s)
		public ListViewTemplate()
		{
			this.IsLastColumAutoSize = false;
		}
		#endregion

		#region overriden methods		
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		[DefaultValue(false)]
		[Description("Change to the right-to-left layout.")]
		[Browsable(true)]
		[Localizable(true)]
		[Category("Appearance")]
		public bool Mirrored
		{
			get
			{
				return rigthToLeft;
			}
			set
			{
				if (rigthToLeft != value)
				{
					rigthToLeft = value;
				}
				base.OnRightToLeftChanged(EventArgs.Empty);
			}
		}

		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams createParams = base.CreateParams;
				if (Mirrored)
				{
					createParams.ExStyle |= WS_EX_LAYOUTRTL;
				}
				return createParams;
			}
		}
	
		protected override void WndProc(ref Message m)
		{
			if (this.IsLastColumAutoSize)
			{
				int value = m.Msg;
				if (value == WM_PAINT && this.View == View.Details && this.Columns.Count > 0)
				{
					this.Columns[this.Columns.Count - 1].Width = ListViewTemplate.AUTOSIZE_LASTCOL;
				}
			}	
			base.WndProc(ref m);
		}
		#endregion		
	}
}
