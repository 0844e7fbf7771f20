/*
 * Ellipse shape built on HRectangle: Load sets OwnerDraw so the inherited rectangle painter
 * returns at once, and this Paint handler fills and outlines an ellipse with the inherited brush
 * and pen, then clips the control to it through Region.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace Jaltazo.SelneMex
{
	[System.Drawing.ToolboxBitmapAttribute(typeof(Jaltazo.HDrawingHShape), "HEllipse.bmp")]
	public class HEllipse : HRectangle
	{
		public HEllipse()
		{
			Load += new System.EventHandler(HEllipse_Load);
			Paint += new System.Windows.Forms.PaintEventHandler(HShape_Paint);
		}

		private void HEllipse_Load(object sender, System.EventArgs e)
		{
			OwnerDraw = true;
		}

		private void HShape_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			System.Drawing.Brush aBrush;
			System.Drawing.Pen aPen;
			System.Drawing.Drawing2D.GraphicsPath aPath;
			float lGap, tGap, rGap, bGap;

			aPath = new System.Drawing.Drawing2D.GraphicsPath();
		
			lGap = Convert.ToSingle(LineWidth / 2.0 + Margin);
			tGap = Convert.ToSingle(LineWidth / 2.0 + Margin);

			// The inset of half the line width plus Margin keeps the centred stroke inside the
			// control. With Width 100, LineWidth 4 and Margin 1, lGap is 3 and rGap is 100 - 6 - 1
			// = 93, so the box spans 3 to 96.
			rGap = Width - (lGap * 2) - 1;
			bGap = Height - (tGap * 2) - 1;

			aBrush = GetMyBrush(e);
			if (GradientMode == GradientModes.None)
				e.Graphics.FillEllipse(aBrush, lGap, tGap, rGap, bGap);
			else
				e.Graphics.FillEllipse(aBrush, e.Graphics.VisibleClipBounds);
			aBrush.Dispose();

			if (TransparentBackColor == true)
			{
				// An inner ellipse is added only here, and the path's default alternate fill mode
				// then makes the Region a ring. Only the outline band shows, and the fill inside
				// it is cut away.
				aPath.AddEllipse(new System.Drawing.Rectangle(Convert.ToInt32(System.Math.Round(lGap + (LineWidth / 2.0))), Convert.ToInt32(System.Math.Round(tGap + (LineWidth / 2.0))), Convert.ToInt32(System.Math.Round(rGap - LineWidth)), Convert.ToInt32(System.Math.Round(bGap - LineWidth))));
			}

			aPen = GetMyPen();
			e.Graphics.DrawEllipse(aPen, lGap, tGap, rGap, bGap);
			aPen.Dispose();

			aPath.AddEllipse(new System.Drawing.Rectangle(Convert.ToInt32(System.Math.Round(Margin)), Convert.ToInt32(System.Math.Round(Margin)), Convert.ToInt32(System.Math.Round(Width - (Margin * 2) - 1)), Convert.ToInt32(System.Math.Round(Height - (Margin * 2)- 1))));

			Region = new System.Drawing.Region(aPath);
			aPath.Dispose();
		}		

	}
}
