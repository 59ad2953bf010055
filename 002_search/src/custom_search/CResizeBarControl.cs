using System;
using System.Drawing;
using System.Windows.Forms;

namespace custom_search
{
	/// <summary>
	/// Summary description for CResizeBarControl.
	/// </summary>
	internal class CResizeBarControl : UserControl
	{
		/* Field declarations */
		private const int FIXED_LENGTH = 4;
		private const int END_POINT = 350;
		private const int MIN_CLIENTHEIGHT = 10;
		
		private Point startPoint;
		private Point endPoint;		
		private Size size;

		private Point previousPoint;
		private Rectangle rectDragImage;
		
		protected override void OnMouseDown(MouseEventArgs e)				
		{
			this.startPoint =
				this.endPoint =
				this.previousPoint = this.PointToScreen(new Point(e.X, e.Y));
			this.size = this.Parent.ClientSize;						
			base.OnMouseDown(e);
		}				
		
		protected override void OnMouseMove(MouseEventArgs e)
		{
			try
			{
				this.Parent.SuspendLayout();
				this.SuspendLayout();

				// If the splitter is horizontal, resize the cursor.
				if (this.Dock == DockStyle.Bottom || this.Dock == DockStyle.Top)
				{
					this.Cursor = Cursors.HSplit;
				}
				else
				{
					this.Cursor = Cursors.VSplit;
				}
				// Handles mouse move.
				// Draw a new resize bar if we have the mouse captured.
				if (this.Capture)
				{
					Size clintSize = this.ClientSize;
					Rectangle panelRec = this.Parent.RectangleToScreen(this.Parent.ClientRectangle);
					Point clientPoint = this.PointToScreen(new Point(e.X, e.Y));
					
					this.endPoint = clientPoint;

					if (clientPoint.Y <= CSearch.TopPosition)
					{
						this.endPoint = this.previousPoint;
						if (this.endPoint.Y >= panelRec.Bottom || panelRec.Bottom < this.endPoint.Y)
						{
							this.endPoint.Y = panelRec.Bottom - MIN_CLIENTHEIGHT;
							this.previousPoint = this.endPoint;
						}
					}
					else if (clientPoint.Y >= (panelRec.Y + panelRec.Height))
					{
						this.endPoint.Y = (panelRec.Y + panelRec.Height) - MIN_CLIENTHEIGHT;
						this.previousPoint = this.endPoint;
					}
					else
					{
						this.previousPoint = clientPoint;
					}
					Graphics g = this.CreateGraphics();					
					SolidBrush brush = new SolidBrush (Color.Gray);
					Point[] pts = new Point[2];
					Point[] pts_ = new Point[2];		
					Rectangle rect = new Rectangle ();					
					pts_[0].Y = pts_[1].Y = this.endPoint.Y;					
					pts[1].X = pts_[1].X = clintSize.Width;					
					rect.Width = clintSize.Width;
					rect.Height = clintSize.Height - 2;
					rect.X = 0;
					rect.Y = 1;
					g.DrawLine(CSearch.LightPen, pts[0], pts[1]);
					g.DrawLine(CSearch.DarkPen, pts_[0], pts_[1]);
					g.FillRectangle(brush, rect);
					brush.Dispose();
					g.Dispose();
				}
				base.OnMouseMove(e);
				this.ResumeLayout();
				this.Parent.ResumeLayout();
			}
			catch (Exception generalException)
			{				
				
			}
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			try
			{
				ResizeOnMouseUp(e);
				base.OnMouseUp(e);
			}
			catch(Exception generalException)
			{				
				
			}
		}
		protected override void OnPaint(PaintEventArgs pe)
		{
			try
			{	
				Parent.SuspendLayout();
				DrawResizeBar(pe);
				base.OnPaint(pe);
				Parent.ResumeLayout();
			}
			catch (Exception generalException)
			{				
				
			}
		}

		private void ResizeOnMouseUp(MouseEventArgs e)
		{
			if (this.Capture)
			{
				if (this.startPoint != this.endPoint)
				{
					int length = endPoint.X - startPoint.X;
					int width = endPoint.Y - startPoint.Y;
					if (this.Dock == DockStyle.Top || this.Dock == DockStyle.Left)
					{
						length = -length;
						width = -width;
					}     
					if (this.Dock == DockStyle.Top || this.Dock == DockStyle.Bottom)
					{						
						this.Parent.Top = this.Parent.Top + width;
						this.Parent.ClientSize = new Size (this.size.Width,this.size.Height + width);
					}
					else
					{
						this.Parent.ClientSize = new Size (this.size.Width + length,this.size.Height);
					}
				}
				Parent.Refresh();
			}
		}

		private void DrawResizeBar(PaintEventArgs pe)
		{
			Point[] pts = new Point[2];
			Point[] pts_ = new Point[2];
			Rectangle rect = new Rectangle ();
			Size clSize = this.ClientSize;
			if (this.Dock == DockStyle.Top || this.Dock == DockStyle.Bottom)
			{					
				pts_[0].Y = pts_[1].Y = clSize.Height - 1;
				pts[1].X = pts_[1].X = clSize.Width;
				rect.Width = clSize.Width;
				rect.Height = clSize.Height - 2;
				rect.X = 0;
				rect.Y = 1;
				pe.Graphics.FillRectangle(CSearch.PlainBrush, rect);
			}
			else if (this.Dock == DockStyle.Left || this.Dock == DockStyle.Right)
			{		
				pts_[0].X = pts_[1].X = clSize.Width - 1;
				pts[1].Y = pts_[1].Y = clSize.Height;
				rect.Width = clSize.Width - 2;
				rect.Height = clSize.Height;
				rect.X = 1;
				rect.Y = 0;
			}
			pe.Graphics.DrawLine(CSearch.LightPen, pts[0], pts[1]);
			pe.Graphics.DrawLine(CSearch.DarkPen, pts_[0], pts_[1]);
			pe.Graphics.FillRectangle(CSearch.PlainBrush, rect);
		}
	}
}
