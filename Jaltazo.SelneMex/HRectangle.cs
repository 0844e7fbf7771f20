using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace Jaltazo.SelneMex
{
	/// <summary>
	/// Base shape control, also the base of HEllipse and HRoundedRectangle. When OwnerDraw is true
	/// its own painter does nothing, and a derived class draws instead.
	/// </summary>
	[System.Drawing.ToolboxBitmapAttribute(typeof(Jaltazo.HDrawingHShape), "HRectangle.bmp")]
    public class HRectangle : UserControl
	{
		private System.ComponentModel.IContainer components;
		private System.Drawing.Color _LineColor;
		private System.Drawing.Color _BackColor2;
		private GradientModes _GradientMode;
		private System.Drawing.Drawing2D.DashStyle _LineStyle;
		private int _LineWidth;
		private bool _TransparentBackColor;
		private float _Margin;
		private bool _OwnerDraw;

		/// <summary>
		/// None gives a solid BackColor fill. Each other value maps to the LinearGradientMode of
		/// the same direction, from BackColor to BackColor2.
		/// </summary>
		[Serializable]
		public enum GradientModes
		{
			None,
			LinearHorizontal,
			LinearVertical,
			LinearForwardDiagonal,
			LinearBackwardDiagonal
		}

		public HRectangle()
		{
			Resize += new System.EventHandler(HShape_Resize);
			Paint += new System.Windows.Forms.PaintEventHandler(HShape_Paint);
			_LineColor = Color.Black;
			_BackColor2 = Color.Blue;
			_GradientMode = GradientModes.None;
			_LineStyle = System.Drawing.Drawing2D.DashStyle.Solid;
			_LineWidth = 1;
			// Defaults to true: Region is cut to the outline band, so the interior shows what lies
			// behind the control.
			_TransparentBackColor = true;
			_Margin = 0;
			_OwnerDraw = false;

			InitializeComponent();
			TabStop = false;
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
				if (components != null) 
					components.Dispose();

			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.Name = "HRectangle";
		}
		#endregion

		/// <summary>
		/// Sets the line color for the shape.  This differes from the .NET BackColor
		/// property in that the shape will be refreshed if this property changes.
		/// </summary>
		public System.Drawing.Color LineColor
		{
			get
			{
				return _LineColor;
			}
			set
			{
				_LineColor = value;
				Invalidate();
			}
		}

		/// <summary>
		/// Sets the second color for gradient fill.  This differes from the .NET 
		/// BackColor property in that the shape will be refreshed if this property changes.
		/// </summary>
		public System.Drawing.Color BackColor2
		{
			get
			{
				return _BackColor2;
			}
			set
			{
				_BackColor2 = value;
				Invalidate();
			}
		}

		/// <summary>
		/// Sets the gradient mode for the BackColor.  By default this is set to none so
		/// that the control will be solid, but can be set to various gradients.
		/// </summary>
		public GradientModes GradientMode
		{
			get
			{
				return _GradientMode;
			}
			set
			{
				_GradientMode = value;
				Invalidate();
			}
		}

		/// <summary>
		/// Sets the line style for the shape.  This differes from the .NET BackColor
		/// property in that the shape will be refreshed if this property changes.
		/// </summary>
		public System.Drawing.Drawing2D.DashStyle LineStyle
		{
			get
			{
				return _LineStyle;
			}
			set
			{
				_LineStyle = value;
				Invalidate();
			}
		}

		/// <summary>
		/// Sets the line width for the shape.  This differes from the .NET BackColor
		/// property in that the shape will be refreshed if this property changes.
		/// </summary>
		public int LineWidth
		{
			get
			{
				return _LineWidth;
			}
			set
			{
				_LineWidth = value;
				Invalidate();
			}
		}

		public bool TransparentBackColor
		{
			get
			{
				return _TransparentBackColor;
			}
			set
			{
				_TransparentBackColor = value;
				Invalidate();
			}
		}

		public bool OwnerDraw
		{
			get
			{
				return _OwnerDraw;
			}
			set
			{
				_OwnerDraw = value;
				Invalidate();
			}
		}

		public float Margin
		{
			get
			{
				return _Margin;
			}
			set
			{
				_Margin = value;
				Invalidate();
			}
		}

		/// <summary>
		/// The caller owns the returned brush and must dispose it. Gradients span the visible clip
		/// bounds of the current paint, not the control's size.
		/// </summary>
		internal System.Drawing.Brush GetMyBrush(System.Windows.Forms.PaintEventArgs e)
		{
			System.Drawing.Brush aBrush;

			switch (GradientMode)
			{
				case GradientModes.None:
					aBrush = new SolidBrush(BackColor);					
					break;
				case GradientModes.LinearVertical:
					aBrush = new System.Drawing.Drawing2D.LinearGradientBrush(e.Graphics.VisibleClipBounds, BackColor, BackColor2, System.Drawing.Drawing2D.LinearGradientMode.Vertical);
					break;
				case GradientModes.LinearHorizontal:
					aBrush = new System.Drawing.Drawing2D.LinearGradientBrush(e.Graphics.VisibleClipBounds, BackColor, BackColor2, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);					
					break;
				case GradientModes.LinearForwardDiagonal:
					aBrush = new System.Drawing.Drawing2D.LinearGradientBrush(e.Graphics.VisibleClipBounds, BackColor, BackColor2, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal);					
					break;
				case GradientModes.LinearBackwardDiagonal:
					aBrush = new System.Drawing.Drawing2D.LinearGradientBrush(e.Graphics.VisibleClipBounds, BackColor, BackColor2, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);					
					break;
				// Values outside the enum fall back to a solid fill.
				default:
					aBrush = new SolidBrush(BackColor);					
					break;
			}
			return aBrush;
		}

		/// <summary>
		/// The caller owns and disposes the returned pen.
		/// </summary>
		internal System.Drawing.Pen GetMyPen()
		{
			System.Drawing.Pen aPen;
			aPen = new Pen(LineColor, LineWidth);
			aPen.DashStyle = LineStyle;
			return aPen;
		}

		/// <summary>
		/// The gaps and the Region depend on Width and Height, so every resize repaints.
		/// </summary>
		private void HShape_Resize(object sender, System.EventArgs e)
		{
			Invalidate();
		}

		private void HShape_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			// A derived class that sets OwnerDraw paints for itself. This handler then leaves
			// Region as it was.
			if (OwnerDraw == true)
			{
				return;
			}

			System.Drawing.Brush aBrush;
			System.Drawing.Pen aPen;
			System.Drawing.Drawing2D.GraphicsPath aPath;
			float lGap, tGap, rGap, bGap;

			aPath = new System.Drawing.Drawing2D.GraphicsPath();

			// LineWidth 4 and Margin 2 give lGap 4. With Width 100, rGap is 100 - 8 - 1 = 91. Here
			// rGap and bGap act as width and height.
			lGap = Convert.ToSingle(LineWidth / 2.0 + Margin);
			tGap = Convert.ToSingle(LineWidth / 2.0 + Margin);

			rGap = Width - (lGap * 2) - 1;
			bGap = Height - (tGap * 2) - 1;

			aBrush = GetMyBrush(e);
			// A solid fill stays inside the outline. Gradients flood the whole clip, and Region
			// later trims them.
			if (GradientMode == GradientModes.None)
				e.Graphics.FillRectangle(aBrush, lGap, tGap, rGap, bGap);
			else
				e.Graphics.FillRectangle(aBrush, e.Graphics.VisibleClipBounds);
			aBrush.Dispose();

			// The inner rectangle is inset by the full pen. With lGap 4 and LineWidth 4 it starts
			// at 6 and is 87 wide. Together with the outer rectangle, the path's default alternate
			// fill makes the Region a ring.
			if (TransparentBackColor == true)
			{
				aPath.AddRectangle(new System.Drawing.Rectangle(Convert.ToInt32(System.Math.Round(lGap + (LineWidth / 2.0))), Convert.ToInt32(System.Math.Round(tGap + (LineWidth / 2.0))), Convert.ToInt32(System.Math.Round(rGap - LineWidth)), Convert.ToInt32(System.Math.Round(bGap - LineWidth))));
			}

			aPen = GetMyPen();
			e.Graphics.DrawRectangle(aPen, lGap, tGap, rGap, bGap);
			aPen.Dispose();

			// The outer rectangle at Margin bounds the Region, clipping anything drawn beyond it.
			aPath.AddRectangle(new System.Drawing.Rectangle(Convert.ToInt32(System.Math.Round(Margin)), Convert.ToInt32(System.Math.Round(Margin)), Convert.ToInt32(System.Math.Round(Width - (Margin * 2) - 1)), Convert.ToInt32(System.Math.Round(Height - (Margin * 2) - 1))));

			// Region is rebuilt on every paint, so setting changes take effect on the next
			// repaint.
			Region = new System.Drawing.Region(aPath);
			aPath.Dispose();

		}
	}
}
