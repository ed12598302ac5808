/*
 * Draws a line graph onto a System.Drawing surface, with two axes, a list of plots and a centered
 * title, and maps mouse positions back to data values. The parameterless constructor leaves the
 * metrics null, so setGraphDimensions must run before the size setters or drawGraph are used.
 * Callers add plots, which widens the axis limits, and then call drawGraph. drawGraph gives the
 * shared metrics object and graphics context to both axes and every plot, recomputes limits, grid
 * and scale, and then paints. getCursorLocation reads the scale and merge status that the last
 * drawGraph left in the metrics.
 */
namespace sellaro.graph
{
	using System;
	
	public class cmpGraph
	{
		virtual public int GraphWidth
		{
			set
			{
				// Writes straight into the current metrics object, so a later setGraphDimensions
				// call, which replaces that object, discards this width.
				m_objGraphMetrics.MetricsWidth = value;
			}
			
		}
		virtual public int GraphHeight
		{
			set
			{
				m_objGraphMetrics.MetricsHeight = value;
			}
			
		}
		virtual public System.Drawing.Graphics GraphicsContext
		{
			set
			{
				// Passed to the axes and to plots already added; plots added later get the context
				// only when drawGraph runs updateGraph.
				m_objGraphics = value;
				
				m_objXAxis.GraphicsContext = m_objGraphics;
				m_objYAxis.GraphicsContext = m_objGraphics;
				
				for (int i = 0; i < m_vobjPlot.Count; i++)
				{
					((cmpPlot) m_vobjPlot[i]).GraphicsContext = m_objGraphics;
				}
			}
			
		}
		virtual public System.Drawing.Color BackColor
		{
			set
			{
				// Kept for the background fill in drawGraph; as with GraphicsContext, only plots
				// present at this moment receive the color.
				m_objBackColor = value;
				
				m_objXAxis.BackColor = value;
				m_objYAxis.BackColor = value;
				
				for (int i = 0; i < m_vobjPlot.Count; i++)
				{
					((cmpPlot) m_vobjPlot[i]).BackColor = value;
				}
			}
			
		}
		virtual public System.String XTitle
		{
			set
			{
				m_objXAxis.Title = value;
			}
			
		}
		virtual public System.String XUnit
		{
			set
			{
				m_objXAxis.Unit = value;
			}
			
		}
		virtual public System.String YTitle
		{
			set
			{
				m_objYAxis.Title = value;
			}
			
		}
		virtual public System.String YUnit
		{
			set
			{
				m_objYAxis.Unit = value;
			}
			
		}
		virtual public bool MergeStatus
		{
			set
			{
				// Stored only here; it reaches the metrics at the end of updateGraph, so drawGraph
				// and getCursorLocation see a change only after the next draw.
				m_bMerge = value;
			}
			
		}
		virtual public System.Drawing.Color AxisColor
		{
			set
			{
				m_objXAxis.Color = value;
				m_objYAxis.Color = value;
			}
			
		}
		virtual public System.String GraphTitle
		{
			set
			{
				m_strGraphTitle = value;
			}
			
		}
		
		
		private bool m_bMerge;
		/// <summary>
		/// Plots in insertion order. The position sets the 1-based plot numbers used by insertPlot
		/// and setPlotColor, and the index passed to plotGraph when merging is off.
		/// </summary>
		private System.Collections.ArrayList m_vobjPlot;
		
		private cmpAxis m_objXAxis;
		private cmpAxis m_objYAxis;
		private cmpMetrics m_objGraphMetrics;
		
		private System.String m_strCursorPos; // This string will be displayed by the cursor placed at any position of the graph
		private System.String m_strGraphTitle; // Title of the Graph
		
		private System.Drawing.Graphics m_objGraphics;
		private System.Drawing.Color m_objBackColor;
		private System.String m_objFontFamily;
		
		public cmpGraph()
		{
			m_bMerge = true;
			m_vobjPlot = System.Collections.ArrayList.Synchronized(new System.Collections.ArrayList(10));
			m_objGraphMetrics = null;
			
			m_strCursorPos = "";
			m_strGraphTitle = "";
			
			m_objGraphics = null;
			m_objBackColor = System.Drawing.Color.White;
			m_objFontFamily = "Arial";
			
			m_objXAxis = new cmpAxis();
			m_objXAxis.setHorizontal();
			m_objYAxis = new cmpAxis();
			m_objYAxis.setVertical();
		}
		
		public cmpGraph(int intWidth, int intHeight)
		{
			m_bMerge = true;
			m_vobjPlot = System.Collections.ArrayList.Synchronized(new System.Collections.ArrayList(10));
			m_objXAxis = null;
			m_objYAxis = null;
			
			m_strCursorPos = "";
			m_strGraphTitle = "";
			
			m_objGraphics = null;
			m_objBackColor = System.Drawing.Color.White;
			m_objFontFamily = "Arial";
			
			m_objGraphMetrics = new cmpMetrics(intWidth, intHeight);
			
			m_objXAxis = new cmpAxis();
			m_objXAxis.setHorizontal();
			
			m_objYAxis = new cmpAxis();
			m_objYAxis.setVertical();
		}
		
		// Added to include in the values read from database
		public virtual void  setGraphDimensions(ref System.Drawing.Size objDim)
		{
			// Replaces the metrics object; axes and plots keep the previous one until drawGraph
			// passes the new one to them in updateGraph.
			m_objGraphMetrics = new cmpMetrics(ref objDim);
		}
		
		// Added to include in the values read from database
		public virtual void  setGraphDimensions(int dXValue, int dYValue)
		{
			m_objGraphMetrics = new cmpMetrics(dXValue, dYValue);
		}
		
		public virtual void  drawGraph(System.Drawing.Graphics objGraphics)
		{
			m_objGraphics = objGraphics;
			// Must run before painting, because it sets the limits, scale and merge status in the
			// metrics that the fill, the axes and the title read.
			updateGraph();
			
			System.Drawing.Brush brush = new System.Drawing.SolidBrush(m_objBackColor);
			m_objGraphics.FillRectangle(brush, 0, 0, m_objGraphMetrics.ContainerWidth, m_objGraphMetrics.ContainerHeight);
			
			SupportClass.GraphicsManager.manager.GetFont(m_objGraphics);
			
			// Merged: both axes are drawn and every plot gets index 0, sharing one area. Otherwise
			// only the Y grid and the X axis are drawn, and each plot gets its list index, so the
			// third plot receives 2.
			if (m_objGraphMetrics.MergeStatus)
			{
				// Draw Axis and the required grid
				m_objXAxis.drawAxis(true);
				m_objYAxis.drawAxis(true);
				
				// Plot all the plots independent - plotGraph(0)
				for (int i = 0; i < m_vobjPlot.Count; i++)
				{
					((cmpPlot) m_vobjPlot[i]).plotGraph(0);
				}
			}
			else
			{
				m_objYAxis.drawYGrid();
				
				m_objXAxis.drawAxis(true);
				
				for (int i = 0; i < m_vobjPlot.Count; i++)
				{
					((cmpPlot) m_vobjPlot[i]).plotGraph(i);
				}
			}
			
			// Print the Title of the Graph
			SupportClass.GraphicsManager.manager.SetColor(m_objGraphics, System.Drawing.Color.Blue);
			SupportClass.GraphicsManager.manager.SetFont(m_objGraphics, new System.Drawing.Font(m_objFontFamily, (float) m_objGraphMetrics.FontSize, System.Drawing.FontStyle.Regular));
			
			System.Drawing.StringFormat stringformat1 = new System.Drawing.StringFormat();
			stringformat1.Alignment = System.Drawing.StringAlignment.Center;
			
			// The title is centered horizontally above the plot area: with container height 400,
			// graph height 300 and YSpace 40, the text top sits at (400 - 300 - 40) / 2 = 30 minus
			// one font height.
			m_objGraphics.DrawString(m_strGraphTitle, SupportClass.GraphicsManager.manager.GetFont(m_objGraphics), (System.Drawing.Brush) SupportClass.GraphicsManager.manager.GetBrush(m_objGraphics), m_objGraphMetrics.ContainerWidth / 2, (m_objGraphMetrics.ContainerHeight - m_objGraphMetrics.GraphHeight - m_objGraphMetrics.YSpace) / 2 - SupportClass.GraphicsManager.manager.GetFont(m_objGraphics).GetHeight(), stringformat1);
		}

		public virtual void  swapAxes()
		{
			// Swaps the axis objects themselves, with their titles, units and limits, then resets
			// their orientation to match their new roles.
			cmpAxis temp = m_objXAxis;
			m_objXAxis = m_objYAxis;
			m_objYAxis = temp;
			
			m_objXAxis.setHorizontal();
			m_objYAxis.setVertical();
			// Since this is sent by reference the corresponding objects of the plots changed as well.
			for (int i = 0; i < m_vobjPlot.Count; i++)
			{
				((cmpPlot) m_vobjPlot[i]).swapAxes();
			}
		}
		
		public virtual void  addPlot(cmpPlot objCmpPlot)
		{
			m_vobjPlot.Add(objCmpPlot);
			
			updateAxes(objCmpPlot);
		}
		
		public virtual void  insertPlot(cmpPlot objCmpPlot, int intPlotNo)
		{
			// intPlotNo is 1-based: 1 inserts at the front and Count + 1 appends; any other value
			// makes ArrayList.Insert throw ArgumentOutOfRangeException.
			m_vobjPlot.Insert(intPlotNo - 1, objCmpPlot);
			
			// Update the Axes with the extreme values
			updateAxes(objCmpPlot);
		}
		
		/// <summary>
		/// intPlotNo is 1-based and must lie in 1..Count, or the list indexer throws
		/// ArgumentOutOfRangeException.
		/// </summary>
		public virtual void  setPlotColor(ref System.Drawing.Color objColor, int intPlotNo)
		{
			((cmpPlot) m_vobjPlot[intPlotNo - 1]).Color = objColor;
		}
		
		public virtual System.String getCursorLocation(int intX, int intY)
		{
			// Reset on each call; with merge status off no branch below runs and the value is
			// returned as reset here.
			m_strCursorPos = "";
			
			// Modification to conditions of Merge Status
			
			if (m_objGraphMetrics.MergeStatus)
			{
				// The point must lie strictly inside the plot area, from XSpace to XSpace +
				// GraphWidth across and from ContainerHeight - GraphHeight - YSpace to
				// ContainerHeight - YSpace down. Points on the border count as outside and yield a
				// single space.
				if (intX > m_objGraphMetrics.XSpace && intX < m_objGraphMetrics.XSpace + m_objGraphMetrics.GraphWidth && intY > m_objGraphMetrics.ContainerHeight - m_objGraphMetrics.GraphHeight - m_objGraphMetrics.YSpace && intY < m_objGraphMetrics.ContainerHeight - m_objGraphMetrics.YSpace)
				{
					int intTmpX = intX - m_objGraphMetrics.XSpace;
					// Turns screen Y, which grows downward, into a value that grows upward; for
					// example GraphHeight 300, YSpace 40 and intY 200 give 300 - 200 + 40 = 140.
					int intTmpY = m_objGraphMetrics.GraphHeight - intY + m_objGraphMetrics.YSpace;
					
					// The pixel offsets are divided by the scales set in updateGraph to give axis
					// values, then formatted as "( x , y)".
					m_strCursorPos = GraphUtil.makeDisplayString(intTmpX / m_objGraphMetrics.XScale);
					m_strCursorPos = m_strCursorPos + " , " + GraphUtil.makeDisplayString(intTmpY / m_objGraphMetrics.YScale);
					m_strCursorPos = "( " + m_strCursorPos + ")";
				}
				else
				{
					m_strCursorPos = " ";
				}
			}
			
			return m_strCursorPos;
		}
		
		/// <summary>
		/// Only widens the limits. It starts from the axes' current limits and takes each plot's
		/// larger max and smaller min, with index 0 for X and 1 for Y, so limits never shrink here.
		/// For example, X max 10 and plot maxima 8 and 12 give 12.
		/// </summary>
		private void  updateAxesLimits()
		{
			double[] limits = null;
			
			double dMaxX = m_objXAxis.MaxLimit, dMaxY = m_objYAxis.MaxLimit, dMinX = m_objXAxis.MinLimit, dMinY = m_objYAxis.MinLimit;
			
			for (int k = 0; k < m_vobjPlot.Count; k++)
			{
				limits = ((cmpPlot) m_vobjPlot[k]).MaxLimits;
				
				if (limits[0] > dMaxX)
					dMaxX = limits[0];
				if (limits[1] > dMaxY)
					dMaxY = limits[1];
				
				limits = ((cmpPlot) m_vobjPlot[k]).MinLimits;
				if (limits[0] < dMinX)
					dMinX = limits[0];
				if (limits[1] < dMinY)
					dMinY = limits[1];
			}
			
			m_objXAxis.setLimits(dMaxX, dMinX);
			m_objYAxis.setLimits(dMaxY, dMinY);
		}
		
		/// <summary>
		/// Applies the same widening as updateAxesLimits to one newly added plot.
		/// </summary>
		private void  updateAxes(cmpPlot objCmpPlot)
		{
			double[] limits = null;
			
			double dMaxX = m_objXAxis.MaxLimit, dMaxY = m_objYAxis.MaxLimit, dMinX = m_objXAxis.MinLimit, dMinY = m_objYAxis.MinLimit;
			
			limits = objCmpPlot.MaxLimits;
			if (limits[0] > dMaxX)
				dMaxX = limits[0];
			if (limits[1] > dMaxY)
				dMaxY = limits[1];
			
			limits = objCmpPlot.MinLimits;
			if (limits[0] < dMinX)
				dMinX = limits[0];
			if (limits[1] < dMinY)
				dMinY = limits[1];
			
			m_objXAxis.setLimits(dMaxX, dMinX);
			m_objYAxis.setLimits(dMaxY, dMinY);
		}
		
		private void  updateGraph()
		{
			// Every axis and plot shares this one metrics object, so the plot count, grid and
			// scale written below are what they all read when drawing.
			m_objXAxis.Metrics = m_objGraphMetrics;
			m_objYAxis.Metrics = m_objGraphMetrics;
			
			m_objXAxis.GraphicsContext = m_objGraphics;
			m_objYAxis.GraphicsContext = m_objGraphics;
			
			for (int i = 0; i < m_vobjPlot.Count; i++)
			{
				((cmpPlot) m_vobjPlot[i]).Metrics = m_objGraphMetrics;
				((cmpPlot) m_vobjPlot[i]).GraphicsContext = m_objGraphics;
			}
			
			updateAxesLimits();
			
			// The axes are updated from the widened limits before their grid counts and scales are
			// copied into the metrics, and the metrics are updated before the scale is set.
			m_objXAxis.updateAxis(true);
			m_objYAxis.updateAxis(true);
			
			m_objGraphMetrics.PlotCount = m_vobjPlot.Count;
			m_objGraphMetrics.setGridLines(m_objXAxis.GridCount, m_objYAxis.GridCount);
			m_objGraphMetrics.updateMetrics();
			m_objGraphMetrics.setScale(m_objXAxis.findScale(), m_objYAxis.findScale());
			m_objGraphMetrics.MergeStatus = m_bMerge;
		}
		

		public double getXAxisMaxValue()
		{
			// The axis max point divided by 10 to the power of the axis exponent; for example
			// MaxPoint 250 with Exponent 2 gives 2.5.
			return (m_objXAxis.MaxPoint) / System.Math.Pow(10, m_objXAxis.Exponent);
		}
		
		public double getYAxisMaxValue()
		{
			return (m_objYAxis.MaxPoint) / System.Math.Pow(10, m_objYAxis.Exponent);
		}
		
		public double getXAxisMinValue()
		{
			return (m_objXAxis.MinPoint) / System.Math.Pow(10, m_objXAxis.Exponent);
		}
		
		public double getYAxisMinValue()
		{
			return (m_objYAxis.MinPoint) / System.Math.Pow(10, m_objYAxis.Exponent);
		}
		
		public cmpMetrics getGraphMetrics()
		{
			return m_objGraphMetrics;
		}
	}
}
