/*
 * Rounded rectangle shape built on HRectangle: Load sets OwnerDraw so the inherited rectangle
 * painter returns at once. This Paint handler builds one path of four sides joined by quarter
 * arcs, shifts it inward, fills it with the inherited brush and strokes it with the inherited pen.
 * Unlike the other shapes, it sets no Region.
 */
using System;

namespace Jaltazo.SelneMex
{
	[System.Drawing.ToolboxBitmapAttribute(typeof(Jaltazo.HDrawingHShape), "HRoundedRectangle.bmp")]
	public class HRoundedRectangle : HRectangle
	{
		/// <summary>
		/// Corner radius in pixels, 50 by default.
		/// </summary>
		private int _CornerRadius;

		public HRoundedRectangle()
		{
			Load += new System.EventHandler(HRoundedRectangle_Load);
			Paint += new System.Windows.Forms.PaintEventHandler(HShape_Paint);
			_CornerRadius = 50;
		}

		public int CornerRadius
		{
			get {return _CornerRadius;}
			set 
			{
				_CornerRadius = value;
				this.Invalidate();
			}
		}

		private void HRoundedRectangle_Load(object sender, System.EventArgs e)
		{
			OwnerDraw = true;
		}

		private void HShape_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			System.Drawing.Brush aBrush;
			System.Drawing.Pen aPen;
			System.Drawing.Drawing2D.GraphicsPath aPath;
			float lGap, tGap, rGap, bGap;
            const int CORNER = 2;

			aPath = new System.Drawing.Drawing2D.GraphicsPath();

			lGap = Convert.ToSingle(LineWidth / 2.0 + Margin);
			tGap = Convert.ToSingle(LineWidth / 2.0 + Margin);

			// In this painter rGap and bGap are used as right and bottom coordinates of the
			// shape drawn from 0, 0; the whole path is then moved in by lGap and tGap. Width 200
			// with lGap 3.5 gives 192, so the shape spans 3.5 to 195.5.
			rGap = Width - (lGap * 2) - 1;
			bGap = Height - (tGap * 2) - 1;

			System.Drawing.Rectangle rect;
			rect = new System.Drawing.Rectangle();
            // Each corner arc lies in a square of twice the radius, which is 100 by 100 for radius
            // 50.
            rect.Size = new System.Drawing.Size(Convert.ToInt32(CORNER * _CornerRadius), Convert.ToInt32(CORNER * _CornerRadius));

			aPath.StartFigure();
			//Top
			aPath.AddLine(Convert.ToSingle(lGap + _CornerRadius), 0f, Convert.ToSingle(rGap - _CornerRadius), 0f);
            // Top-right corner: with rGap 192 and radius 50 the square spans x 92 to 192. The arc
            // sweeps from 270 to 360 degrees, from the top edge to the right edge.
            rect.Location = new System.Drawing.Point(Convert.ToInt32(System.Math.Round(Convert.ToSingle(rGap - (CORNER * _CornerRadius)))), 0);
			// A CornerRadius of 0 gives square corners, with no arc.
			if (_CornerRadius > 0) aPath.AddArc(rect, 270, 90);

			//Right
			aPath.AddLine(Convert.ToSingle(rGap), Convert.ToSingle(_CornerRadius), Convert.ToSingle(rGap), Convert.ToSingle(bGap - _CornerRadius));
            rect.Location = new System.Drawing.Point(Convert.ToInt32(System.Math.Round(Convert.ToSingle(rGap - (CORNER * _CornerRadius)))), Convert.ToInt32(System.Math.Round(Convert.ToSingle(bGap - (CORNER * _CornerRadius)))));
			if (_CornerRadius > 0) aPath.AddArc(rect, 0, 90);

			//Bottom
			aPath.AddLine(Convert.ToSingle(rGap - _CornerRadius), Convert.ToSingle(bGap), Convert.ToSingle(_CornerRadius), Convert.ToSingle(bGap));
            // The bottom-left arc runs from 90 to 180 degrees. The last arc, at the origin, covers
            // 180 to 270.
            rect.Location = new System.Drawing.Point(0, Convert.ToInt32(System.Math.Round(Convert.ToSingle(bGap - (CORNER * _CornerRadius)))));
			if (_CornerRadius > 0) aPath.AddArc(rect, 90, 90);

			//Left
			aPath.AddLine(0f, Convert.ToSingle(bGap - _CornerRadius), 0f, Convert.ToSingle(_CornerRadius));
            rect.Location = new System.Drawing.Point(0, 0);
			if (_CornerRadius > 0) aPath.AddArc(rect, 180, 90);
			// The translation moves the whole path by lGap and tGap, so the stroke centred on it
			// keeps clear of the control's edges.
			using (System.Drawing.Drawing2D.Matrix move = new System.Drawing.Drawing2D.Matrix())
			{
				move.Translate(lGap, tGap);
				aPath.Transform(move);
			}

			// For gradient modes the brush spans the visible clip bounds, and FillPath paints only
			// inside the path.
			aBrush = GetMyBrush(e);
			e.Graphics.FillPath(aBrush, aPath);
			aBrush.Dispose();
			
			aPen = GetMyPen();
			e.Graphics.DrawPath(aPen, aPath);
			aPen.Dispose();
			aPath.Dispose();
		}
	}
}
