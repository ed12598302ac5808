using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace sellaro.graph
{
	/// <summary>
	/// Works out the limits, exponent, grid count and labels of one chart axis, and draws it onto a
	/// supplied Graphics using cmpMetrics for the pixel layout.
	/// </summary>
	public class cmpAxis
	{
		/// <summary>
		/// Sets axis title.
		/// </summary>
		virtual public System.String Title
		{
			
			set
			{
				m_strTitle = value;
			}
			
		}
		/// <summary>
		/// Sets axis title unit.
		/// </summary>
		virtual public System.String Unit
		{
			
			set
			{
				m_strUnit = value;
			}
			
		}
		/// <summary>
		/// Retrieves number of grid lines.
		/// </summary>
		virtual public int GridCount
		{
			
			get
			{
				return m_intNoOfGridLines;
			}
			
		}
		/// <summary>
		/// Retrieves grid space between the grid lines.
		/// </summary>
		virtual public int GridSpace
		{
			
			get
			{
				return m_intSpace;
			}
			
		}
		/// <summary>
		/// Retrieves maximum limit of the axis.
		/// </summary>
		virtual public double MaxLimit
		{
			
			get
			{
				return m_dMaxima;
			}
			
		}
		/// <summary>
		/// Retrieves minimum limit of the axis.
		/// </summary>
		virtual public double MinLimit
		{
			
			get
			{
				return m_dMinima;
			}
			
		}
		/// <summary>
		/// Retrieves maximum axis limit based on the number of grid lines.
		/// </summary>
		virtual public double MaxPoint
		{
			
			get
			{
				return m_dMaxPoint;
			}
			
		}
		/// <summary>
		/// Retrieves minimum axis limit based on the number of grid lines.
		/// </summary>
		virtual public double MinPoint
		{
			
			get
			{
				return m_dMinPoint;
			}
			
		}
		/// <summary>
		/// Retreives the exponent of the axis, if the axes limit is really large.
		/// </summary>
		virtual public double Exponent
		{
			
			get
			{
				return m_intExponent;
			}
			
		}
		/// <summary>
		/// Sets the graph's background color.
		/// </summary>
		virtual public System.Drawing.Color BackColor
		{
			
			set
			{
				m_objBackColor = value;
			}
			
		}
		/// <summary>
		/// Sets the grid color.
		/// </summary>
		virtual public System.Drawing.Color GridColor
		{
			
			set
			{
				m_objGridColor = value;
			}
			
		}
		/// <summary>
		/// Sets the graph's pixel reference.
		/// </summary>
		virtual public cmpMetrics Metrics
		{
			
			set
			{
				m_objGraphMetrics = value;
			}
			
		}
		/// <summary>
		/// Sets a graphics object to draw on.
		/// </summary>
		virtual public System.Drawing.Graphics GraphicsContext
		{
			
			set
			{
				m_objGraphics = value;
			}
			
		}
		/// <summary>
		/// Sets axis coloring.
		/// </summary>
		virtual public System.Drawing.Color Color
		{
			
			set
			{
				m_objColor = value;
			}
			
		}
		
		// Holds number of grid lines.
		private int m_intNoOfGridLines;
		// Holds the exponent of the axis if the limit is really large.
		private int m_intExponent;
		// Holds strings for the axis.
		private System.String m_strTitle;
		private System.String m_strUnit;
		private System.String m_objAxesFontFamily;
		// Holds the axis Scale
		private double m_dScale;
		// Holds the axis minmax -> passed in by calling object.
		private double m_dMaxima;
		private double m_dMinima;
		/// <summary>
		/// Set by findExponent when the minimum's magnitude sets the exponent on a vertical axis.
		/// It is never reset to false here.
		/// </summary>
		internal bool m_bUseMinima;
		// Indicates that this axis is vertical then 1 otherwise 0.
		private bool m_bVertical;
		// Holds the metrics.
		private cmpMetrics m_objGraphMetrics;
		// Holds the graphics object to draw on.
		private System.Drawing.Graphics m_objGraphics;
		// Holds the axis colors.
		private System.Drawing.Color m_objColor;
		// Holds the axis back color.
		private System.Drawing.Color m_objBackColor;
		// Holds the grid color
		private System.Drawing.Color m_objGridColor;
		// Holds the maximum and minimum limit of the axis.
		private double m_dMaxPoint;
		private double m_dMinPoint;
		// Holds the grid space between grid lines.
		private int m_intSpace;
		
		// Holds the grid labels for the axis.
		private float[] m_fltMarking = new float[]{0.0f, 1.0f, 2.0f, 3.0f, 4.0f, 5.0f, 6.0f, 7.0f, 8.0f, 9.0f, 10.0f, 11.0f, 12.0f, 13.0f, 14.0f, 15.0f, 16.0f, 17.0f, 18.0f, 19.0f, 20.0f};
		
		/// <summary>
		/// Constructor.  Initialize default values.
		/// </summary>
		public cmpAxis()
		{			
			// Initialize defaults.
			m_intNoOfGridLines = 6;
			m_intExponent = 0;
			m_strTitle = " ";
			m_strUnit = " ";
			m_dScale = 0.0;
			m_dMaxima = 0.0;
			m_dMinima = 0.0;
			m_bUseMinima = false;
			m_bVertical = false;
			m_objGraphMetrics = null;
			m_objGraphics = null;
			m_objColor = System.Drawing.Color.Black;
			m_objBackColor = System.Drawing.Color.White;
			m_objGridColor = System.Drawing.Color.LightGray;
			m_objAxesFontFamily = "Arial";
		}

		/// <summary>
		/// Maximum limit for the axis.
		/// </summary>
		/// <param name="dMax"></param>
		public virtual void  setLimits(double dMax)
		{
			m_dMaxima = dMax;
		}
		
		/// <summary>
		/// Sets the maximum and minimum limit for the axis.
		/// </summary>
		/// <param name="dMax"></param>
		/// <param name="dMin"></param>
		public virtual void  setLimits(double dMax, double dMin)
		{
			m_dMaxima = dMax;
			m_dMinima = dMin;
		}
		
		/// <summary>
		/// Updates the axis.
		/// </summary>
		/// <param name="bCalGrid"></param>
		public virtual void updateAxis(bool bCalGrid)
		{
			// Find exponent based on the maximum limit of the axis.
			findExponent();
			
			// With bCalGrid false, the grid count and spacing come from the metrics and the
			// markings are left as they were, so the labels may not match the limits.
			if (bCalGrid)
			{
				// Find grid line based on the maximum axes limit.
				findGridLines();
			}
			else
			{
				// Check for vertical axis.                
				if (m_bVertical)
				{
					// Grid line and space for the vertical axis.
					m_intNoOfGridLines = m_objGraphMetrics.YGridCount;
					m_intSpace = m_objGraphMetrics.YGridSpace;
				}
				else
				{
					// Grid line and space for horizontal axis.
					m_intNoOfGridLines = m_objGraphMetrics.XGridCount;
					m_intSpace = m_objGraphMetrics.XGridSpace;
				}
			}
			
			
			if (bCalGrid)
			{
				// Fill the array with the proper labels based on bounds.
				fillMarkings();
			}
		}
		
		/// <summary>
		/// Method describes that its a vertical axis.
		/// </summary>
		public virtual void  setVertical()
		{
			m_bVertical = true;
		}
		
		/// <summary>
		/// Method describes that its a horizontal axis.
		/// </summary>
		public virtual void  setHorizontal()
		{
			m_bVertical = false;
		}
		
		/// <summary>
		/// Draws axis for the graph.
		/// </summary>
		/// <param name="bDrawGrid"></param>
		/// <returns>Returns void</returns>
		public virtual void drawAxis(bool bDrawGrid)
		{
			if (m_bVertical)
			{
				drawYAxis(bDrawGrid, 0);
			}
			else
			{
				drawXAxis();
			}
		}

		/// <summary>
		/// Draw axis for the graph.
		/// </summary>
		/// <param name="intPlotID"></param>
		/// <returns>Returns void</returns>		
		public virtual void drawAxis(int intPlotID)
		{
			if (m_bVertical)
			{
				drawYAxis(false, intPlotID);
			}
			else
			{
				drawXAxis();
			}
		}
		
		/// <summary>
		/// Draws grid for the graph.
		/// </summary>
		public virtual void drawYGrid()
		{
			int x = m_objGraphMetrics.XSpace * m_objGraphMetrics.PlotCount;
			// Integer division, so the lines can stop a few pixels short of the top. Zero grid
			// lines would throw on the division.
			int intSpace = m_objGraphMetrics.GraphHeight / m_intNoOfGridLines;
			int y = m_objGraphMetrics.GraphHeight + m_objGraphMetrics.YSpace;
			
			// Set the gray line color.
			SupportClass.GraphicsManager.manager.SetColor(m_objGraphics, m_objGridColor);
			
			int i;
			for (i = 1; i <= m_intNoOfGridLines; i++)
			{
				y = m_objGraphMetrics.GraphHeight + m_objGraphMetrics.YSpace - (intSpace * i);
				m_objGraphics.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objGraphics), x, y, x + m_objGraphMetrics.GraphWidth, y);
			}
		}
		
		/// <summary>
		/// Finds scale based on axes maximum and minimum.
		/// </summary>
		/// <returns></returns>
		public virtual double findScale()
		{
			if (m_bVertical)
			{
				double diff = m_dMaxPoint - m_dMinPoint;
				// A zero span (for example both points 0 in the all-zero case of fillMarkings)
				// divides to infinity rather than throwing.
				m_dScale = m_objGraphMetrics.GraphHeight / diff;
			}
			else
			{
				double diff = m_dMaxPoint - m_dMinPoint;
				m_dScale = m_objGraphMetrics.GraphWidth / diff;
			}
			return m_dScale;
		}
		
		// Finds the exponent for the axes.
		private void  findExponent()
		{
			double maximaTemp = m_dMaxima;
			double minimaTemp = System.Math.Abs(m_dMinima);
			int intExp = 0;
			
			// With both limits zero the loops below would never end, so the earlier exponent is
			// kept.
			if (maximaTemp == 0 && minimaTemp == 0)
				return ;
			
			// Use the minima when its absolute value is greater.
			if (minimaTemp >= maximaTemp && m_bVertical)
			{
				maximaTemp = minimaTemp;
				m_bUseMinima = true;
			}
			
			// Scales the larger limit into 10..100 and counts the powers of ten. For example, 0.5
			// becomes 50 with exponent −2, and 2500 becomes 25 with exponent 2.
			if (maximaTemp < 10)
			{
				while (maximaTemp < 10)
				{
					maximaTemp *= 10;
					intExp--;
				}
			}
			else
			{
				while (maximaTemp > 100)
				{
					maximaTemp /= 10;
					intExp++;
				}
			}
			m_intExponent = intExp;
		}
		
		// Calculates grid lines.
		private int calcGridLines(double num, int minLines, int maxLines)
		{
			// Check for the custom range problem
			if (m_dMaxima == 0 && m_dMinima == 0)
				return 6;
			
			bool flag = true;
			int intActualGridLines = 5;
			// Holds spacing between actual grid lines.
			int intGridSpacing = 5;
			// Holds the step by which the spacing is increased.
			int intStep = 5;
			
			// Check for constraint. 
			if ((int) (System.Math.Ceiling(num / intGridSpacing)) < minLines)
			{
				intGridSpacing = 1;
				intStep = 1;
			}
			
			// Ends only when some spacing gives a count between minLines and maxLines; for num ≥ 1
			// the count falls by at most one per step, so it reaches that band. For example, num =
			// 60 ends at spacing 10 with 6 lines.
			while (flag)
			{
				//To get desired grid spacing
				intActualGridLines = (int) (System.Math.Ceiling(num / intGridSpacing));
				
				if (intActualGridLines >= minLines && intActualGridLines <= maxLines)
				{
					m_intSpace = intGridSpacing;
					flag = false;
				}
				intGridSpacing = intGridSpacing + intStep;
			}
			return intActualGridLines;
		}
		
		// Finds grid lines for the axis
		private void  findGridLines()
		{
			double num = 0;
			
			num = System.Math.Ceiling(m_dMaxima / System.Math.Pow(10, m_intExponent));
			// The scaled magnitudes of both ends are added, so an axis from −30 to 50 counts a
			// span of 80 units.
			num += System.Math.Ceiling(System.Math.Abs(m_dMinima) / System.Math.Pow(10, m_intExponent));

			m_intNoOfGridLines = calcGridLines(num, 6, 11);
		}
		
		// Fills axis grid labels
		private void  fillMarkings()
		{
			int i;
			
			if (m_dMaxima == 0 && m_dMinima == 0)
			{
				m_fltMarking[0] = 0;
				for (i = 1; i <= m_intNoOfGridLines; i++)
				{
					m_fltMarking[i] = m_fltMarking[i - 1] + 1;
				}
				
				if (m_bVertical)
				{
					m_objGraphMetrics.ZeroAxisValue = 0;
				}
				
				m_dMaxPoint = m_dMinPoint = 0;
				
				findScale();
				
				return ;
			}
			
			int intMin = (int) (System.Math.Floor(m_dMinima / System.Math.Pow(10, m_intExponent)));
			// Rounds the minimum down to a multiple of the grid spacing; this needs m_intSpace >
			// 0, or the modulo throws.
			for ( ; intMin % m_intSpace != 0;intMin--)
			{
			}
			m_dMinPoint = intMin * System.Math.Pow(10, m_intExponent);
			
			if (m_bVertical)
			{
				m_objGraphMetrics.ZeroAxisValue = m_dMinPoint;
			}
			
			int intMax = (int) (System.Math.Ceiling(m_dMaxima / System.Math.Pow(10, m_intExponent)));
			
			for ( ; intMax % m_intSpace != 0;intMax++)
			{
			}
			m_dMaxPoint = intMax * System.Math.Pow(10, m_intExponent);

			m_fltMarking[0] = intMin;
			
			// The count is redone from the rounded ends, so it can differ from what calcGridLines
			// returned. It must stay at or below 20 to fit m_fltMarking.
			m_intNoOfGridLines = (int ) ((intMax - intMin) / m_intSpace);
			
			for (i = 1; i <= m_intNoOfGridLines; i++)
			{
				m_fltMarking[i] = m_fltMarking[i - 1] + m_intSpace;
			}
			
			for (i = 0; i <= m_intNoOfGridLines; i++)
			{
				// Labels are divided by ten and the exponent is raised by one to match. For
				// example, scaled 50 with exponent 1 is shown as 5.0 × 10², which is still 500.
				m_fltMarking[i] /= 10;
			} 
			
			m_intExponent++;
		}
		
		// Draw X Axis
		private void  drawXAxis()
		{
			SupportClass.GraphicsManager.manager.SetFont(m_objGraphics, new Font(m_objAxesFontFamily, (float) (m_objGraphMetrics.FontSize - 2), FontStyle.Regular));
			Font newFont = SupportClass.GraphicsManager.manager.GetFont(m_objGraphics);
			
			SupportClass.GraphicsManager.manager.SetColor(m_objGraphics, m_objColor);
			
			SizeF strSize;
			int a = m_objGraphMetrics.XSpace;
			if (!m_objGraphMetrics.MergeStatus)
			{
				a = m_objGraphMetrics.PlotCount * m_objGraphMetrics.XSpace;
			}
			
			int y = m_objGraphMetrics.GraphHeight + m_objGraphMetrics.YSpace;
			// Uses the metrics' X grid count, not this axis's own count, for the label and tick
			// positions.
			int c = m_objGraphMetrics.GraphWidth / m_objGraphMetrics.XGridCount;
			
			int i, x;
			
			for (i = 1; i <= m_objGraphMetrics.XGridCount; i++)
			{
				x = (c * i) + a;
				m_objGraphics.DrawString(System.String.Concat("", m_fltMarking[i].ToString("f1")), SupportClass.GraphicsManager.manager.GetFont(m_objGraphics), (System.Drawing.Brush) SupportClass.GraphicsManager.manager.GetBrush(m_objGraphics), (float) x - 8, (float) y + 15 - SupportClass.GraphicsManager.manager.GetFont(m_objGraphics).GetHeight());
				m_objGraphics.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objGraphics), x, y - 2, x, y + 1);
				SupportClass.GraphicsManager.manager.SetColor(m_objGraphics, m_objGridColor);
				m_objGraphics.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objGraphics), x, y, x, m_objGraphMetrics.YSpace);
				SupportClass.GraphicsManager.manager.SetColor(m_objGraphics, m_objColor);
			}
			SupportClass.GraphicsManager.manager.SetFont(m_objGraphics, new Font(m_objAxesFontFamily, (float) (m_objGraphMetrics.FontSize - 1), FontStyle.Regular));
			newFont = SupportClass.GraphicsManager.manager.GetFont(m_objGraphics);
			y += 30;
			string buffer;
			int w;
			if (m_intExponent != 0)
			{
				buffer = System.Convert.ToString(System.Convert.ToString(new System.Text.StringBuilder(System.Convert.ToString(System.Convert.ToString(m_strTitle))).Append(System.Convert.ToString(" ( ")).Append(m_strUnit).Append(System.Convert.ToString(" ) x 10")).ToString()));
				strSize = new SizeF(m_objGraphics.MeasureString(buffer, SupportClass.GraphicsManager.manager.GetFont(m_objGraphics)));
				w = (m_objGraphMetrics.ContainerWidth - (int) strSize.Width) / 2;
				m_objGraphics.DrawString(buffer, SupportClass.GraphicsManager.manager.GetFont(m_objGraphics), (System.Drawing.Brush) SupportClass.GraphicsManager.manager.GetBrush(m_objGraphics), (float) w, y - SupportClass.GraphicsManager.manager.GetFont(m_objGraphics).GetHeight());
				strSize = new SizeF(m_objGraphics.MeasureString(buffer, SupportClass.GraphicsManager.manager.GetFont(m_objGraphics)));
				SupportClass.GraphicsManager.manager.SetFont(m_objGraphics, new Font(m_objAxesFontFamily, (float) (m_objGraphMetrics.FontSize - 2), FontStyle.Regular));
				w += (int) strSize.Width;
				m_objGraphics.DrawString(System.String.Concat("", System.Convert.ToString(System.Convert.ToString(m_intExponent))), SupportClass.GraphicsManager.manager.GetFont(m_objGraphics), (System.Drawing.Brush) SupportClass.GraphicsManager.manager.GetBrush(m_objGraphics), (float) w, y - 5 - SupportClass.GraphicsManager.manager.GetFont(m_objGraphics).GetHeight());
			}
			else
			{
				buffer = System.Convert.ToString(System.Convert.ToString(new System.Text.StringBuilder(System.Convert.ToString(System.Convert.ToString(m_strTitle))).Append(System.Convert.ToString(" ( ")).Append(m_strUnit).Append(System.Convert.ToString(" )")).ToString()));
				w = m_objGraphMetrics.ContainerWidth / 2;
				m_objGraphics.DrawString(buffer, SupportClass.GraphicsManager.manager.GetFont(m_objGraphics), (System.Drawing.Brush) SupportClass.GraphicsManager.manager.GetBrush(m_objGraphics), (float) w, y - SupportClass.GraphicsManager.manager.GetFont(m_objGraphics).GetHeight());
			}
		}

		private System.Drawing.Image createRotatedImage()
		{
			string buffer;
			Font newFont = new Font(m_objAxesFontFamily, (float) (m_objGraphMetrics.FontSize - 1), FontStyle.Regular);
			if (m_intExponent != 0)
			{
				buffer = System.Convert.ToString(new System.Text.StringBuilder(m_strTitle).Append(" ( ").Append(m_strUnit).Append(" ) x 10 ").ToString());
			}
			else
			{
				buffer = System.Convert.ToString(new System.Text.StringBuilder(m_strTitle).Append(" ( ").Append(m_strUnit).Append(" ) ").ToString());
			}
			SizeF strSize = m_objGraphics.MeasureString(buffer, newFont);
			// Extra height of half a line leaves room for the raised exponent drawn at the top of
			// the image.
			System.Drawing.Image oImage = new Bitmap((int) strSize.Width + 10, (int) strSize.Height + (int) strSize.Height / 2);
			Graphics gOff = System.Drawing.Graphics.FromImage(oImage);
			SupportClass.GraphicsManager.manager.SetFont(gOff, newFont);
			SolidBrush sb = new SolidBrush(m_objBackColor);
			gOff.FillRectangle(sb, 0, 0, oImage.Width, oImage.Height);
			SupportClass.GraphicsManager.manager.SetColor(gOff, m_objColor);
			gOff.DrawString(buffer, newFont, (System.Drawing.Brush) SupportClass.GraphicsManager.manager.GetBrush(gOff), 0, (float) ((int) strSize.Height / 2));
			if (m_intExponent != 0)
			{
				// Drops the trailing space so that the exponent is drawn right after "x 10".
				buffer = buffer.Substring(0, (buffer.Length - 1) - (0));
				strSize = m_objGraphics.MeasureString(buffer, newFont);
				int offset = (int) strSize.Width;
				SupportClass.GraphicsManager.manager.SetFont(gOff, new Font(m_objAxesFontFamily, (float) (m_objGraphMetrics.FontSize - 2), FontStyle.Regular));
				gOff.DrawString(System.Convert.ToString(m_intExponent), SupportClass.GraphicsManager.manager.GetFont(gOff), (System.Drawing.Brush) SupportClass.GraphicsManager.manager.GetBrush(gOff), (float) offset, (float) 2);
			}
			// Rotating 270° makes the title read bottom-to-top beside the vertical axis.
			oImage.RotateFlip(RotateFlipType.Rotate270FlipNone);
			return oImage;
		}
		
		// Draws Y Axis.  Takes in boolean to determine whether grid lines are drawn.
		private void  drawYAxis(bool bDrawGrid, int intPlotID)
		{
			var strSize = new SizeF();
			Font font;
			var strFormat = new StringFormat();
			Image oImage = createRotatedImage();

			font = new Font(m_objAxesFontFamily, (float) (m_objGraphMetrics.FontSize - 2), FontStyle.Regular);
			// The width of "99" is a fixed allowance for the label column when placing the rotated
			// title.
			strSize = m_objGraphics.MeasureString("99", font);

			int tmp = intPlotID * m_objGraphMetrics.XSpace;

			float x = m_objGraphMetrics.XSpace + tmp - strSize.Width - oImage.Width - 15;
			int y = (int) m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight / 2 - (oImage.Height / 2);

			// text to be written vertically
			m_objGraphics.DrawImage(oImage, x, (float) y);

			// Draws the Y axis line.
			m_objGraphics.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objGraphics), (m_objGraphMetrics.XSpace - 1) + tmp, m_objGraphMetrics.YSpace, (m_objGraphMetrics.XSpace - 1) + tmp, m_objGraphMetrics.GraphHeight + (m_objGraphMetrics.YSpace));

			int offset = m_objGraphMetrics.XSpace + tmp;
			int intSpacing = m_objGraphMetrics.GraphHeight / m_objGraphMetrics.YGridCount;

			y = m_objGraphMetrics.GraphHeight + m_objGraphMetrics.YSpace;

			SupportClass.GraphicsManager.manager.SetColor(m_objGraphics, m_objColor);

			SupportClass.GraphicsManager.manager.SetFont(m_objGraphics, font);

			strFormat.Alignment = StringAlignment.Far;
			// Reads m_fltMarking up to YGridCount, so the metrics' count must not exceed the
			// markings that were filled.
			for (int i = 0; i <= m_objGraphMetrics.YGridCount; i++)
			{
				y = m_objGraphMetrics.GraphHeight + m_objGraphMetrics.YSpace - (intSpacing * i);
				
				// Output the grid label.
				m_objGraphics.DrawString(System.String.Concat("", m_fltMarking[i].ToString("f1")), SupportClass.GraphicsManager.manager.GetFont(m_objGraphics), (System.Drawing.Brush) SupportClass.GraphicsManager.manager.GetBrush(m_objGraphics), (float) offset - 5, (float) y -  SupportClass.GraphicsManager.manager.GetFont(m_objGraphics).GetHeight() + 5, strFormat);

				m_objGraphics.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objGraphics), offset - 2, y, offset + 3, y);
				if (bDrawGrid)
				{
					SupportClass.GraphicsManager.manager.SetColor(m_objGraphics, System.Drawing.Color.LightGray);
					m_objGraphics.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objGraphics), offset, y, offset + m_objGraphMetrics.GraphWidth, y);
					SupportClass.GraphicsManager.manager.SetColor(m_objGraphics, m_objColor);
				}
				// The zero label gets a full-width line in the axis colour, marking the zero level
				// when the range crosses it.
				if (m_fltMarking[i] == 0)
				{
					m_objGraphics.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objGraphics), offset, y, offset + m_objGraphMetrics.GraphWidth, y);
				}
			}
		}
	}
}
