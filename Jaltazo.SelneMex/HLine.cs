/*
 * User control that draws one straight line, horizontal, vertical or diagonal, with a pen built
 * from its colour, width and dash style. For horizontal and vertical lines the thin side is forced
 * to LineWidth on every resize and width change, and changing Direction first swaps or squares the
 * size. Property setters and moves invalidate the control.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace Jaltazo.SelneMex
{
	[System.Drawing.ToolboxBitmapAttribute(typeof(Jaltazo.HDrawingHShape), "HLine.bmp")]
	public class HLine : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.IContainer components;

		[Serializable]
		public enum Directions
		{
			Horizontal = 1,
			Vertical = 2,
			ForwardDiagonal = 3,
			BackwardDiagonal = 4
		}

		private Directions _Direction;
		private System.Drawing.Color _LineColor;
		private System.Drawing.Drawing2D.DashStyle _LineStyle;
		private int _LineWidth;
		private float _Margin;
		private bool _OwnerDraw;

		public HLine()
		{
			Resize += new System.EventHandler(HShape_Resize);
			Move +=new EventHandler(HLine_Move);
			Paint += new System.Windows.Forms.PaintEventHandler(HShape_Paint);
			_Direction = Directions.Horizontal;
			_LineColor = Color.Black;
			_LineStyle = System.Drawing.Drawing2D.DashStyle.Solid;
			_LineWidth = 1;
			_Margin = 0;
			_OwnerDraw = false;
			InitializeComponent();
			// Keeps the line out of the Tab key order.
			TabStop=false;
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
			components=new Container();
		}
		#endregion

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

		public Directions Direction
		{
			get
			{
				return _Direction;
			}
			set
			{
				// The previous direction is kept because the new size depends on where the line
				// turns from. _Direction is set before Size, so the Resize handler trims the
				// control to the new direction.
				Directions oldDir  = _Direction ;

				_Direction=value;
			
				switch(Direction)
				{
					case Directions.Horizontal:

						if(oldDir ==Directions.Vertical)
						{
							// Turning from vertical swaps the sides, so a 3 by 80 control becomes
							// 80 by 3.
							Size=new Size(Height,Width);
						}
						else
						{
							// From a diagonal, the width stays and the height shrinks to
							// LineWidth.
							Size=new Size(Width,LineWidth) ;
						}

						break ;

					case Directions.Vertical :

						if(oldDir ==Directions.Horizontal)
						{
							Size=new Size(Height,Width);
						}
						else 
						{
							Size=new Size(LineWidth,Height) ;
						}
						break ;

					case Directions.ForwardDiagonal :

						if(oldDir  ==Directions.Horizontal)
						{
							// From horizontal, the control becomes a square of its width, so 80 by
							// 1 turns into 80 by 80. Turning between diagonals leaves the size
							// unchanged.
							Size=new Size(Width,Width) ;
						}
						else if(oldDir  ==Directions.Vertical)
						{
							Size=new Size(Height,Height) ;
						}
						break;

					case Directions.BackwardDiagonal :

						if(oldDir ==Directions.Horizontal)
						{
							Size=new Size(Width,Width) ;
						}
						else if(oldDir ==Directions.Vertical)
						{
							Size=new Size(Height,Height) ;
						}
						break ;
				}

				Invalidate() ;
			}
		}


		public int LineWidth
		{
			get
			{
				return _LineWidth;
			}
			set
			{
				_LineWidth = value;
				// Resizes the thin side of a horizontal or vertical line to the new width.
				SetControlSize();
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

		internal System.Drawing.Pen GetMyPen()
		{
			System.Drawing.Pen aPen;
			aPen = new Pen(LineColor, LineWidth);
			aPen.DashStyle = LineStyle;
			return aPen;
		}

		private void HShape_Resize(object sender, System.EventArgs e)
		{
			SetControlSize();
			Invalidate();
		}

		private void SetControlSize()
		{
			// Diagonal lines have no case here, so they keep whatever size they are given.
			switch(Direction)
			{
				case Directions.Horizontal:
					Size = new Size(Width, LineWidth);
					break;
				case Directions.Vertical:
					Size = new Size(LineWidth, Height);
					break;
			}
		}

		private void HShape_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			// With OwnerDraw set, nothing is drawn here.
			if (OwnerDraw == true)
			{
				return;
			}

			System.Drawing.Pen aPen;
			System.Drawing.Drawing2D.GraphicsPath aPath = new System.Drawing.Drawing2D.GraphicsPath();
			float lGap=0, hGap=0, rGap=0, bGap=0;

			aPen = GetMyPen();
			switch(Direction)
			{
				// lGap and hGap are the start point of the line, and rGap and bGap its end point.
				case Directions.Horizontal:
					lGap = 0;
					// A horizontal line runs at mid-height, so Height 4 gives y 2. With Height 1
					// the half-pixel 0.5 is replaced by row 0.
					hGap = Convert.ToSingle(Height / 2.0);
					if (Height == 1)
						hGap = 0;
					rGap = Width;
					bGap = hGap;
					break;
				case Directions.Vertical:
					lGap = Convert.ToSingle(Width / 2.0);
					if (Width == 1)
						lGap = 0;
					hGap = 0;
					rGap = lGap;
					bGap = Height;
					break;
				case Directions.ForwardDiagonal:
					lGap = 0;
					hGap = 0;
					rGap = Width;
					bGap = Height;
					break;
				// The backward diagonal runs from bottom-left to top-right, and the forward one
				// from top-left to bottom-right.
				case Directions.BackwardDiagonal:
					lGap = 0;
					hGap = Height;
					rGap = Width;
					bGap = 0;
					break;
			}	
			e.Graphics.DrawLine(aPen, lGap, hGap, rGap, bGap);
			aPen.Dispose();		

		}

		private void HLine_Move(object sender, System.EventArgs e)
		{
			this.Invalidate();
		}
	}
}
