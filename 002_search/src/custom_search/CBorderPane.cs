/*
 * Hosts one given control inside a UserControl, keeping it inset by a fixed border on every side
 * whenever the pane is resized, and sets the column widths of any ListViewTemplate children of the
 * hosted control.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace custom_search
{
	internal class CBorderPane: UserControl
	{
		#region private fields
				
		private const string LISTVIEW_TEMPLATE_CTRL = "custom_search.ListViewTemplate";
		/// <summary>
		/// Border total for both opposite sides: 3 * 2 = 6 pixels.
		/// </summary>
		private int borderDoubleWidth = (BORDER_WIDTH * 2);
		private const int BORDER_WIDTH = 3;
		private const int COLUMN_WIDTH = 250;		

		private Control containerPane = null;
		#endregion

		#region construtor(s)
		public CBorderPane(Control userControl)
		{			
			this.containerPane = userControl;				
			this.Controls.Add(containerPane);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.TabStop = false;					
		}
		#endregion

		#region override methods
				
		protected override void OnResize(EventArgs e)
		{
			try
			{
				this.SuspendLayout();
				this.containerPane.SuspendLayout();
				Control.ControlCollection ctrlCol = this.containerPane.Controls;
				if (this.containerPane != null)
				{
					Size clintSize = (this.Size);
					int index = 0;
					//Turning on the borders of acquisition pane.
					this.containerPane.Location = new Point((BORDER_WIDTH), (BORDER_WIDTH));
					// For a 200x100 pane, the hosted control sits at (3,3) with size 194x94.
					this.containerPane.Size = new Size(clintSize.Width - this.borderDoubleWidth, clintSize.Height - this.borderDoubleWidth);
					foreach (Control childCtrl in ctrlCol)
					{
						// Matching is by exact full type name, so subclasses of ListViewTemplate
						// are not matched.
						if (childCtrl.GetType().ToString().Equals(LISTVIEW_TEMPLATE_CTRL))
						{
							int listVCnt = ((ListViewTemplate)childCtrl).Columns.Count;
							if (listVCnt > 0)
							{
								// Example: width 400 with 4 columns gives 400 / 5 = 80, and the
								// loop sets columns 0 and 1 to 80.
								int colWidth = childCtrl.Width / (listVCnt + 1);
								for (index = 0; index < listVCnt - 2; index++)
								{
									((ListViewTemplate)childCtrl).Columns[index].Width = colWidth;
								}
								((ListViewTemplate)childCtrl).Invalidate();
							}
						}
					}
				}
				base.OnResize(e);
				this.containerPane.ResumeLayout();
				this.ResumeLayout();
			}
			catch (Exception generalException)
			{
				
			}
		}
		#endregion	
	}
}
