/*
 * Draws the content of one data cell of the cube grid onto a WPF DrawingContext, on top of the box
 * that vswCubeBox describes. Draw runs four steps in a fixed order: a colour square, a horizontal
 * gradient bar sized by a percentage, a left marker (a circle or a rotated arrow), and then the
 * text. DrawLeftCell stores the marker's area in vLeftImageArea, and DrawCell uses it to push the
 * text to the right. FormatText turns the raw text into a number or a time, and also chooses
 * vTextBrush, the brush that DrawCell uses for the text.
 */
using ReflexCube;
using Microsoft.VisualBasic;
using ReflexClient.Common;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace ReflexClient.Controles.Cube
{
	public class vswCubeCell : vswCubeBox
	{

		#region VARIABLES

		private vswCubeHeader vRowHeader;
		private vswCubeHeader vColumnHeader;
		/// <summary>
		/// -1 means no left marker. 0 draws a circle, 1 to 5 draw an arrow, and other values draw
		/// nothing but still reserve the 16-pixel area.
		/// </summary>
		private int vLeftImageIndex = -1;
		private string vText;
		private System.Windows.Media.Typeface vTypeface;
		private double vFontSize;

		private double vBarWidth = 2;
		/// <summary>
		/// Percentage of the usable cell width that the bar covers. A value of 0 or less (the
		/// default is -1) means no bar.
		/// </summary>
		private int vBarValue = -1;

		/// <summary>
		/// Scratch rectangle reused by DrawSquareCell and DrawBarCell. It holds no state that
		/// matters between draws.
		/// </summary>
		private Rect vArea;

		private AlignmentX vAlignmentX;
		private AlignmentY vAlignmentY;
		private bool vSquareVisible;
		private System.Windows.Media.Color vSquareColor;
		private System.Windows.Media.Color vForeColor;
		private System.Windows.Media.Color vBarDarkColor;
		private System.Windows.Media.Color vBarLightColor;
		private VSCubeFormat vFormat;

		/// <summary>
		/// Sign rule for red text. With -1, positive values turn red. With any other value,
		/// negative values turn red, when the format's Sign asks for red.
		/// </summary>
		private int vColorization;
		private System.Windows.Media.SolidColorBrush vForeBrush;
		/// <summary>
		/// Brush actually used for the text. FormatText resets it to vForeBrush on every call and
		/// may then swap it for the negative or zero brush.
		/// </summary>
		private System.Windows.Media.SolidColorBrush vTextBrush;

		private System.Windows.Media.SolidColorBrush vColorization_NegativeBrush;
		private System.Windows.Media.SolidColorBrush vColorization_ZeroBrush;

		private Rect vLeftImageArea;

		#endregion


		public vswCubeCell() : base()
		{
			this.Text = "";
			this.vLeftImageArea = new Rect(0, 0, 0, 0);
			this.vRowHeader = null;
			this.vColumnHeader = null;
			this.vTypeface = new Typeface(new System.Windows.Media.FontFamily("Lucida Console"), System.Windows.FontStyles.Normal, System.Windows.FontWeights.Regular, System.Windows.FontStretches.Normal);
			this.vFontSize = vswCube.ct_StyleFontSize;
			this.vAlignmentX = System.Windows.Media.AlignmentX.Left;
			this.vAlignmentY = System.Windows.Media.AlignmentY.Top;
			this.vForeColor = System.Windows.Media.Colors.Black;
			this.vForeBrush = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black);
			this.vTextBrush = this.vForeBrush;
			this.vSquareVisible = false;
			this.vSquareColor = System.Windows.Media.Colors.White;
			this.vFormat = new VSCubeFormat(eCubeStyleMesure.Free);
			this.vColorization = 1;
			this.vColorization_NegativeBrush = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Red);
			this.vColorization_ZeroBrush = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Gray);
			this.vBarDarkColor = System.Windows.Media.Colors.Green;
			this.vBarLightColor = System.Windows.Media.Colors.White;
		}


		public override object Clone()
		{
			//Cloner la cellule
			ReflexClient.Controles.Cube.vswCubeCell CloneCell = new ReflexClient.Controles.Cube.vswCubeCell();
			// Copy is the vswCubeBox one, so only the box fields (rect, selection, colours,
			// borders) are carried over. Text, format, headers, font and the other cell fields
			// keep the constructor defaults.
			CloneCell.Copy(this);

			return CloneCell;
		}


		#region PROPERTIES

		public string Text
		{
			get { return vText; }
			set { vText = value; }
		}
		public System.Windows.Media.Typeface Typeface
		{
			get { return vTypeface; }
			set { vTypeface = value; }
		}
		public double FontSize
		{
			get { return vFontSize; }
			set { vFontSize = value; }
		}
		public System.Windows.Media.AlignmentX AlignmentX
		{
			get { return vAlignmentX; }
			set { vAlignmentX = value; }
		}
		public System.Windows.Media.AlignmentY AlignmentY
		{
			get { return vAlignmentY; }
			set { vAlignmentY = value; }
		}
		public virtual System.Windows.Media.Color ForeColor
		{
			get { return vForeColor; }
			set
			{
				vForeColor = value;
				// The brush is rebuilt here and not when drawing. The next FormatText call then
				// copies it into vTextBrush, so a new colour shows at the next Draw.
				vForeBrush = new System.Windows.Media.SolidColorBrush(value);
			}
		}
		public virtual System.Windows.Media.Color BarDarkColor
		{
			get { return vBarDarkColor; }
			set { vBarDarkColor = value; }
		}
		public virtual System.Windows.Media.Color BarLightColor
		{
			get { return vBarLightColor; }
			set { vBarLightColor = value; }
		}
		public virtual System.Windows.Media.Color SquareColor
		{
			get { return vSquareColor; }
			set { vSquareColor = value; }
		}
		public virtual bool SquareVisible
		{
			get { return vSquareVisible; }
			set { vSquareVisible = value; }
		}
		public int Colorization
		{
			get { return vColorization; }
			set { vColorization = value; }
		}
		public int LeftImageIndex
		{
			get { return vLeftImageIndex; }
			set { vLeftImageIndex = value; }
		}
		public int BarValue
		{
			get { return vBarValue; }
			set { vBarValue = value; }
		}
		public vswCubeHeader RowHeader
		{
			get { return vRowHeader; }
			set { vRowHeader = value; }
		}
		public vswCubeHeader ColumnHeader
		{
			get { return vColumnHeader; }
			set { vColumnHeader = value; }
		}
		public VSCubeFormat Format
		{
			get { return vFormat; }
			set { vFormat = value; }
		}


		#endregion

		/// <summary>
		/// Builds a right-pointing arrow whose tail starts at the left edge of vLeftImageArea and
		/// whose tip reaches X+16, the full marker width. The shaft is 9 wide and 6 high (2 × 3),
		/// and the head widens to 7 above and below the middle line. Callers rotate the figure
		/// around the area centre.
		/// </summary>
		private System.Windows.Media.Geometry CreateLeftGeometry()
		{
			float p_WidthArrow = 3;
			double Current_X = 0;
			double Current_Y = 0;

			Current_X = this.vLeftImageArea.X;
			Current_Y = this.vLeftImageArea.Y + this.vLeftImageArea.Height / 2;

            Point ptStart = new Point(Current_X, Current_Y - p_WidthArrow);

            System.Windows.Media.LineSegment[] lineSegmentList = new System.Windows.Media.LineSegment[] {
      new System.Windows.Media.LineSegment(new Point(Current_X + 9, Current_Y - p_WidthArrow),true),
      new System.Windows.Media.LineSegment(new Point(Current_X + 9, Current_Y - (p_WidthArrow + 4)), true),
      new System.Windows.Media.LineSegment(new Point(Current_X + 16, Current_Y), true),
      new System.Windows.Media.LineSegment(new Point(Current_X + 9, Current_Y + (p_WidthArrow + 4)), true),
      new System.Windows.Media.LineSegment(new Point(Current_X + 9, Current_Y + p_WidthArrow), true),
      new System.Windows.Media.LineSegment(new Point(Current_X, Current_Y + p_WidthArrow), true)};

            System.Windows.Media.PathFigure pathFigure = new System.Windows.Media.PathFigure(ptStart, lineSegmentList, true);

			return new System.Windows.Media.PathGeometry(new System.Windows.Media.PathFigure[] { pathFigure});
		}

		private void DrawSquareCell(System.Windows.Media.DrawingContext p_g)
		{
			if (!this.vSquareVisible)
			{
				return;
			}

			double X = 0;
			// Without a left marker the square sits 2 pixels inside the cell. With one, it starts
			// after the bar width and the marker area.
			if (this.vLeftImageIndex == -1)
			{
				this.vArea.X = this.Rect.X + 2;
			}
			else
			{
				X = this.Rect.X + this.vBarWidth + this.vLeftImageArea.Width + 2;
				this.vArea.X = X;
			}
			this.vArea.Y = this.Rect.Y + 2;
			// Both sides use Height - 4, so the square is as wide as the cell is high minus a
			// 2-pixel inset.
			this.vArea.Width = this.Height - 4;
			this.vArea.Height = this.Height - 4;



			p_g.DrawRectangle(new System.Windows.Media.SolidColorBrush(this.vSquareColor), new System.Windows.Media.Pen(System.Windows.Media.Brushes.Gray , 0.5), this.vArea);
		}


		private void DrawBarCell(System.Windows.Media.DrawingContext p_g)
		{
			System.Windows.Media.LinearGradientBrush barBrush = null;

			if (this.vBarValue <= 0)
				return;

			this.vArea.X = this.Rect.X + 2;
			this.vArea.Width = this.vBarWidth;
			// Values 1 and 2 keep the 2-pixel minimum. For example, a Width of 100 and a value of
			// 50 give floor(96 / 100 × 50) = 48 pixels, and Math.Max keeps small results at 2 or
			// more.
			if (this.vBarValue > 2)
			{
				this.vArea.Width = Convert.ToInt32(Math.Max(Math.Floor((this.Width - 4) / 100d * this.vBarValue), 2));
			}

			this.vArea.Y = this.Rect.Y + 2;
			this.vArea.Height = this.Height - 4;
			// The vertical gradient is dark at the top and bottom bands and light in the middle,
			// which gives the bar a rounded look.
			barBrush = new System.Windows.Media.LinearGradientBrush();
			barBrush.StartPoint = new Point(0.5, 0);
			barBrush.GradientStops.Add(new GradientStop(this.vBarDarkColor, 0));
			barBrush.GradientStops.Add(new GradientStop(this.vBarDarkColor, 0.2));
			barBrush.GradientStops.Add(new GradientStop(this.vBarLightColor, 0.5));
			barBrush.GradientStops.Add(new GradientStop(this.vBarDarkColor, 0.8));
			barBrush.GradientStops.Add(new GradientStop(this.vBarDarkColor, 1));
			barBrush.EndPoint = new Point(0.5, 1);

			p_g.DrawRectangle(barBrush, null, this.vArea);

		}

		private void DrawLeftCell(System.Windows.Media.DrawingContext p_g)
		{
			System.Windows.Media.Brush Brush;
			double Angle = default(double);
			int LeftImageIndex = default(int);

			if (this.vLeftImageIndex < 0)
			{
				// The area is cleared so that DrawCell and DrawSquareCell see a zero-width marker
				// when there is none.
				this.vLeftImageArea = new Rect(0, 0, 0, 0);
				return;
			}

			this.vLeftImageArea.Width = 16;
			this.vLeftImageArea.Height = 16;
			// The marker sits after vBarWidth whether or not a bar is drawn, and it is centred
			// vertically in the cell.
			this.vLeftImageArea.X = this.Rect.X + this.vBarWidth;
			this.vLeftImageArea.Y = this.Rect.Y + (this.Height - this.vLeftImageArea.Height) / 2;

			Angle = 0;
			LeftImageIndex = this.vLeftImageIndex;

			// WPF rotates positive angles clockwise on screen, so index 1 points down, 2 points
			// down-right, 3 points right (no rotation), 4 points up-right and 5 points up. Index 0
			// is a blue dot, and any other index draws nothing.
			switch (LeftImageIndex)
			{
				case 0:
					Brush = System.Windows.Media.Brushes.Blue;
					break;
				case 1:
					Angle = 90;
					Brush = System.Windows.Media.Brushes.Red;
					break;
				case 2:
					Angle = 45;
					Brush = System.Windows.Media.Brushes.Orange;
					break;
				case 3:
					Brush = System.Windows.Media.Brushes.Yellow;
					break;
				case 4:
					Angle = -45;
					Brush = System.Windows.Media.Brushes.LightGreen;
					break;
				case 5:
					Angle = -90;
					Brush = System.Windows.Media.Brushes.Green;
					break;
				default:
					return;

			}

			if (!(this.vLeftImageIndex == 0))
			{
				if (!(Angle == 0))
				{
					System.Windows.Media.RotateTransform RotateT = new System.Windows.Media.RotateTransform(Angle, this.vLeftImageArea.X + this.vLeftImageArea.Width / 2, this.vLeftImageArea.Y + this.vLeftImageArea.Height / 2);
					// The transform is pushed only for a non-zero angle. The Pop below uses the
					// same test, so the stack of the DrawingContext stays balanced.
					p_g.PushTransform(RotateT);
				}

			}
			else
			{
				System.Windows.Point Point = new System.Windows.Point(this.vLeftImageArea.X + this.vLeftImageArea.Width / 2, this.vLeftImageArea.Y + this.vLeftImageArea.Height / 2);
				p_g.DrawEllipse(Brush, new System.Windows.Media.Pen(System.Windows.Media.Brushes.Gray, 0.3), Point, 5, 5);
				return;

			}

			p_g.DrawGeometry(Brush, new System.Windows.Media.Pen(System.Windows.Media.Brushes.Gray, 0.3), this.CreateLeftGeometry());

			if (!(Angle == 0))
			{
				p_g.Pop();

			}

		}

		/// <summary>Contenu de la cellule (sa boîte est tracée avant) : carré, barre, image de gauche, puis texte.</summary>
		public void Draw(System.Windows.Media.DrawingContext p_g)
		{
			DrawSquareCell(p_g);
			DrawBarCell(p_g);
			DrawLeftCell(p_g);
			DrawCell(p_g);
		}

		private void DrawCell(System.Windows.Media.DrawingContext p_g)
		{
			Rect textArea = default(Rect);

			// Arguments are evaluated left to right, so FormatText runs and picks vTextBrush
			// before the brush is read for the same call.
			System.Windows.Media.FormattedText Text = vswCube.GetFormattedText(this.FormatText(this.Text), this.vTypeface, this.vFontSize, this.vTextBrush);

			textArea = Rect;

			if (this.vLeftImageIndex != -1)
			{
				double space = 2;
				// The text starts 2 pixels after the marker. Its width drops by the bar width, the
				// marker width and that space.
				textArea = new Rect(this.vLeftImageArea.X + this.vLeftImageArea.Width + space, this.Rect.Y, this.Rect.Width - this.vBarWidth - this.vLeftImageArea.Width - space, this.Rect.Height);
			}

			Point pt = vswCube.GetTextPosition(textArea, Text.Width, Text.Height, this.vAlignmentX, this.vAlignmentY);

			// The limits are measured from the offset returned by GetTextPosition, so text that is
			// too long is kept within the remaining part of the cell.
			Text.MaxTextWidth = textArea.Width - pt.X;
			Text.MaxTextHeight = textArea.Height - pt.Y;

			p_g.DrawText(Text, new Point(textArea.X + pt.X, textArea.Y + pt.Y));
		}


		private void ProcessFunction(string expression)
		{
		}
		private string FormatTextArithmetic(string p_Text)
		{
			string retS = default(string);
			this.vTextBrush = this.vForeBrush;
			// Non-numeric text, such as a header label or an empty string, is returned unchanged
			// and drawn with the plain fore brush.
			if (Microsoft.VisualBasic.Information.IsNumeric(p_Text))
			{
				decimal dText = decimal.Parse(p_Text);

				if (dText > 0)
				{
					// With a parenthesis sign style, positive values get a leading thin space
					// (U+2009) before the formatted number.
					if (this.vFormat.Sign == eCubeSign.NegativeParen || this.vFormat.Sign == eCubeSign.NegativeParenRed)
						retS = "\u2009" + Strings.Format(dText, this.vFormat.FormatString);
					else
						retS = Strings.Format(dText, this.vFormat.FormatString);

					if (this.vColorization == -1 && (this.vFormat.Sign == eCubeSign.Red || this.vFormat.Sign == eCubeSign.NegativeParenRed))
						this.vTextBrush = this.vColorization_NegativeBrush;

				}
				else if (dText == 0)
				{
					// In the zero branch, BlankSpace wins over everything else. DotsLine keeps the
					// formatted text but greys it.
					if (this.vFormat.Zero == eCubeZero.BlankSpace)
					{
						retS = "";
					}
					else if (this.vFormat.Sign == eCubeSign.NegativeParen || this.vFormat.Sign == eCubeSign.NegativeParenRed)
					{
						retS = "\u2009" + Strings.Format(dText, this.vFormat.FormatString);
					}
					else
					{
						retS = Strings.Format(dText, this.vFormat.FormatString);
					}

					if (this.vFormat.Zero == eCubeZero.DotsLine)
						this.vTextBrush = this.vColorization_ZeroBrush;

				}
				else
				{
					// The format string alone decides how a negative value is written (minus sign
					// or parentheses). Only the colour is chosen here.
					retS = Strings.Format(dText, this.vFormat.FormatString);
					if (this.vColorization != -1)
					{
						if (this.vFormat.Sign == eCubeSign.Red)
							this.vTextBrush = this.vColorization_NegativeBrush;
						else if (this.vFormat.Sign == eCubeSign.NegativeParenRed)
							this.vTextBrush = this.vColorization_NegativeBrush;
					}
				}

			}
			else
			{
				retS = p_Text;
			}
			return retS;
		}
		/// <summary>
		/// Reads the value as a number of minutes and writes it as hours:minutes, with hours that
		/// go past 24. For example, 135 becomes "2:15", 1500 becomes "25:00" and -90 becomes
		/// "-1:30".
		/// </summary>
		private string FormatTextTime(string p_Text)
		{
			string retS = default(string);

			decimal dText = default(decimal);
			TimeSpan t = default(TimeSpan);
			double hours = default(double);

			this.vTextBrush = this.vForeBrush;

			if (decimal.TryParse(p_Text, out dText))
			{
				// The absolute value is converted, and the sign is added back as text in the
				// negative branch below.
				t = TimeSpan.FromMinutes(Convert.ToDouble(Math.Abs(dText)));
				hours = Math.Floor(t.TotalHours);

				// Minutes are padded to two digits, so 5 minutes show as "05".
				retS = hours + ":" + t.Minutes.ToString().PadLeft(2, '0');

				if (dText > 0)
				{
					if (this.vFormat.Sign == eCubeSign.NegativeParen || this.vFormat.Sign == eCubeSign.NegativeParenRed)
						retS = "\u2009" + retS;

					if (this.vColorization == -1 && (this.vFormat.Sign == eCubeSign.Red || this.vFormat.Sign == eCubeSign.NegativeParenRed))
						this.vTextBrush = this.vColorization_NegativeBrush;

				}
				else if (dText == 0)
				{
					if (this.vFormat.Zero == eCubeZero.BlankSpace)
					{
						retS = "";
					}
					else if (this.vFormat.Sign == eCubeSign.NegativeParen || this.vFormat.Sign == eCubeSign.NegativeParenRed)
					{
						retS = "\u2009" + retS;
					}

					if (this.vFormat.Zero == eCubeZero.DotsLine)
						this.vTextBrush = this.vColorization_ZeroBrush;
				}
				else
				{
					// A negative time gets a plain minus sign whatever the sign style is. The sign
					// style only affects the colour.
					retS = "-" + retS;
					if (this.vColorization != -1)
					{
						if (this.vFormat.Sign == eCubeSign.Red)
							this.vTextBrush = this.vColorization_NegativeBrush;
						else if (this.vFormat.Sign == eCubeSign.NegativeParenRed)
							this.vTextBrush = this.vColorization_NegativeBrush;
					}
				}

			}
			else
			{
				retS = p_Text;
			}

			return retS;
		}

		protected string FormatText(string p_Text)
		{
			// Only the Time style uses the minutes path. Every other measure style goes through
			// numeric formatting with the format's FormatString.
			if (this.vFormat.StyleMesure == eCubeStyleMesure.Time)
			{
				return FormatTextTime(p_Text);
			}
			else
			{
				return FormatTextArithmetic(p_Text);
			}
		}
	}

}
