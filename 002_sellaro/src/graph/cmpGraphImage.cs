using System;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;
using System.Collections;
using System.Windows.Forms;

using sellaro.exception;

namespace sellaro.graph
{
	/// <summary> 
	/// The cmpGraphImage class acts as a container for generating a graph with user specified number of points.
	/// </summary>
	public class cmpGraphImage
	{
		/// <summary>
		/// Bitmap that every drawGraph call paints into; generateGif saves this same image, so each
		/// call redraws onto the earlier contents.
		/// </summary>
		private Image objGridImage;
		private	Graphics objGImage;

		private cmpGraph objGraph;
		/// <summary>
		/// Plots are numbered from 1 to this count; every per-plot method reads slot intPlotNo-1.
		/// </summary>
		private int m_intPlotCount = 0;
		/// <summary>
		/// Synchronized wrapper; each slot holds the same cmpPlot instance that was registered with
		/// objGraph, so changes made through this list reach the drawn graph.
		/// </summary>
		private ArrayList m_vPlots = null;

		/// <summary> 
		/// Method to set the background color of the graph.
		/// </summary>
		/// <param name="objBackColor">.NET Color</param>
		public virtual System.Drawing.Color BackColor
		{
			set
			{
				objGraph.BackColor = value;
			}
		}
		
		public virtual bool MergeStatus
		{
			set
			{
				objGraph.MergeStatus = value;
			}
		}

		protected internal cmpGraphImage() : base()
		{
		}

		/// <summary> 
		/// Method to initialise the cmpGraphImage object.
		/// </summary>
		/// <param name="intPlotCount">Number of plot to be created</param>
		///	<param name="intWidth">Width of the graph image</param>
		///	<param name="intHeight">Height of the graph image</param>
		public cmpGraphImage(int intPlotCount, int intWidth, int intHeight) 
		{
			initGraphData(intPlotCount, intWidth, intHeight);
		}

		/// <summary> 
		/// Method to initialize the graph object. 
		/// </summary>
		/// <param name="intPlotCount">Number of plot to be created</param>
		private void initGraphData(int intPlotCount, int intWidth, int intHeight)
		{
			// A form holding a control of the image size is built and then dropped; the graph is
			// drawn only onto the bitmap below.
			Control objControl = null;
			Form objForm = null;
					
			
			objForm = new Form();
			objControl = new Control();
			
			objControl.Size = new Size(intWidth, intHeight);
			objForm.Size = new Size(intWidth, intHeight);

			objForm.Controls.Add(objControl);
			// Width and height must be positive, or the Bitmap constructor throws
			// ArgumentException.
			objGridImage = new Bitmap(intWidth, intHeight);
			objGImage = Graphics.FromImage(objGridImage);

			objGraph = new cmpGraph(intWidth, intHeight);
			
			m_intPlotCount = intPlotCount;
			m_vPlots = ArrayList.Synchronized(new ArrayList(m_intPlotCount));
			// Plots are created up front, so a plot number is valid from construction even if it
			// never gets points; a count of zero leaves every per-plot call failing.
			for (int i = 0; i < m_intPlotCount; i++)
			{
				m_vPlots.Add(new cmpPlot());
				objGraph.addPlot((cmpPlot) m_vPlots[i]);
			}			
		}

		/// <summary> 
		/// Method to add a plot to the graph along with its coordinates.
		/// </summary>
		/// <param name="intPlotNo">Plot Number</param>
		/// <param name="strPoints">String of all the coordinates in the form "-15.23, -3.23, ..., 2.12, 43.23"</param>
		public virtual void addPointParameters(int intPlotNo, String strPoints)
		{
			// Only the upper bound is checked; a plot number of 0 or less gets past this test and
			// fails on the list index instead of raising DataException.
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.addPointParameters: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).addPointParameters(strPoints);
		}

		/// <summary> 
		/// Method to add a plot to the graph along with its coordinates.
		/// </summary>
		/// <param name="intPlotNo"> Plot Number.</param>
		/// <param name="dXValue"> X value of the point to be added to the graph </param>
		/// <param name="dYValue"> Y value of the point to be added to the graph </param>
		/// <exception cref="DataException">
		/// Thrown when <paramref name="intPlotNo"/> value is greater than the number 
		/// of plots declared while instantiating the graph
		/// </exception>	
		public virtual void addPoint(int intPlotNo, double dXValue, double dYValue)
		{		
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.addPoint: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).addPoint(dXValue,dYValue);
		}


		public virtual void insertPoint(int intPlotNo, double dXValue, double dYValue, int intIndex)
		{
			
			// The point is built before the plot number is checked, so a bad number still costs
			// one allocation before it throws.
			dPoint objPoint = new dPoint(dXValue,dYValue);
			if(intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.insertPoint: Invalid Plot Number-" + intPlotNo);
			}
			((cmpPlot) m_vPlots[intPlotNo-1]).insertPoint(objPoint,intIndex);			

		}

		public virtual void deletePoint(int intPlotNo, int intIndex)
		{
			if(intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.deletePoint: Invalid Plot Number-" + intPlotNo);
			}
			((cmpPlot) m_vPlots[intPlotNo-1]).deletePoint(intIndex);
		}

		public virtual void setSpecialPoint(int intPlotNo, double dXValue, double dYValue)
		{
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.setSpecialPoint: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).setSplPt(dXValue, dYValue);
		}
		
		public virtual void HideSpecialPoint(int intPlotNo)
		{
			if (intPlotNo > m_intPlotCount)
			{
				// The message names setSpecialPoint even though this is HideSpecialPoint, so read
				// the stack trace rather than the text.
				throw new DataException("cmpGraphImage.setSpecialPoint: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).hideSplPt();
		}
		/// <summary> 
		/// Method to set the Title of the graph.
		/// </summary>
		/// <param name="strTitle">graph title.</param>
		public virtual void setGraphTitle(String strTitle)
		{
			objGraph.GraphTitle = strTitle;
		}

		/// <summary> 
		/// Method to set the Title of a plot.
		/// </summary>
		/// <param name="strTitle"> plot title.</param>
		/// <exception cref="DataException">
		/// Thrown when <paramref name="intPlotNo"/> value is greater than the number 
		/// of plots declared while instantiating the graph
		/// </exception>	
		public virtual void setGraphTitle(int intPlotNo, String strTitle)
		{
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.setGraphTitle: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).PlotTitle= strTitle; 
		}

		/// <summary> 
		/// Method to set the title of the graph x-axis.
		/// </summary>
		/// <param name="strTitle"> X axis title.</param>
		public virtual void setXTitle(String strTitle)
		{
			objGraph.XTitle = strTitle;
		}

		/// <summary> 
		/// Method to set the Title of the X-axis of a plot.
		/// </summary>
		/// <param name="strTitle">X axis title.</param>
		/// <exception cref="DataException">
		/// Thrown when <paramref name="intPlotNo"/> value is greater than the number 
		/// of plots declared while instantiating the graph
		/// </exception>	
		public virtual void setXTitle(int intPlotNo, String strTitle)
		{
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.setXTitle: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).XTitle= strTitle; 
		}

		/// <summary> 
		/// Method to set the unit of the graph x-axis.
		/// </summary>
		/// <param name="strUnit"> X axis unit.</param>
		public virtual void setXUnit(String strUnit)
		{
			objGraph.XUnit = strUnit;
		}

		public virtual void setXUnit(int intPlotNo, String strUnit)
		{
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.setXUnit: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).XUnit= strUnit; 
		}

		/// <summary> 
		/// Method to set the title of the graph Y-axis.
		/// </summary>
		/// <param name="strTitle"> Y axis title.</param>
		public virtual void setYTitle(String strTitle)
		{
			objGraph.YTitle = strTitle;
		}

		/// <summary> 
		/// Method to set the Title of the Y-axis of a plot.
		/// </summary>
		/// <param name="strTitle">Y axis title.</param>
		/// <exception cref="DataException">
		/// Thrown when <paramref name="intPlotNo"/> value is greater than the number 
		/// of plots declared while instantiating the graph
		/// </exception>	
		public virtual void setYTitle(int intPlotNo, String strTitle)
		{
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.setYTitle: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).YTitle= strTitle; 
		}

		/// <summary> 
		/// Method to set the unit of the graph Y-axis.
		/// </summary>
		/// <param name="strUnit"> Y axis unit.</param>
		public virtual void setYUnit(String strUnit)
		{
			objGraph.YUnit= strUnit;
		}

		/// <summary> 
		/// Method to set the unit of the Y-axis of a plot.
		/// </summary>
		/// <param name="strUnit">Y axis unit.</param>
		/// <exception cref="DataException">
		/// Thrown when <paramref name="intPlotNo"/> value is greater than the number 
		/// of plots declared while instantiating the graph
		/// </exception>	
		public virtual void setYUnit(int intPlotNo, String strUnit)
		{
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.setYUnit: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).YUnit= strUnit; 
		}

		/// <summary> 
		/// Method to set the Color of a plot.
		/// </summary>
		/// <param name="intPlotNo">Plot Number.</param>
		/// <param name="objColor">Color of the plot</param>
		/// <exception cref="DataException">
		/// Thrown when <paramref name="intPlotNo"/> value is greater than the number 
		/// of plots declared while instantiating the graph
		/// </exception>	
		public virtual void setPlotColor(int intPlotNo, ref System.Drawing.Color objColor)
		{
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.setPlotColor: Invalid Plot Number-" + intPlotNo);
			}

			// Unlike the other per-plot setters, the color goes through objGraph with the 1-based
			// number rather than straight to the cmpPlot.
			objGraph.setPlotColor(ref objColor, intPlotNo);
		}


		public virtual void setAxisColor(int r, int g, int b)
		{
			objGraph.AxisColor = Color.FromArgb(r,g,b);
		}

		/// <summary> 
		/// Method to swap the axes.
		/// </summary>
		public virtual void swapAxes()
		{
			objGraph.swapAxes();
		}

		/// <summary> 
		/// Method to highlight a specified segment of the plot.
		/// </summary>
		/// <param name="intPlotNo">Plot Number.</param>
		/// <param name="intSegmentNo">Starting index of the segment to be highlighted</param>
		/// <exception cref="DataException">
		/// Thrown when <paramref name="intPlotNo"/> value is greater than the number 
		/// of plots declared while instantiating the graph
		/// </exception>	
		public virtual void highlightSegment(int intPlotNo, int intSegmentNo)
		{
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.highlightSegment: Invalid Plot Number-" + intPlotNo);
			}

			((cmpPlot) m_vPlots[intPlotNo-1]).setHighlightSegment(intSegmentNo);
		}

		/// <summary> 
		/// Method to remove the highlighting of a plot.
		/// </summary>
		/// <param name="intPlotNo">Plot Number.</param>
		/// <exception cref="DataException">
		/// Thrown when <paramref name="intPlotNo"/> value is greater than the number 
		/// of plots declared while instantiating the graph
		/// </exception>	
		public virtual void stopHighlighting(int intPlotNo)
		{
			if (intPlotNo > m_intPlotCount)
			{
				throw new DataException("cmpGraphImage.stopHighlighting: Invalid Plot Number-" + intPlotNo);
			}
			
			((cmpPlot) m_vPlots[intPlotNo-1]).stopHighlighting();
		}

		/// <summary> 
		/// Method to generate the Graph image and convert it to a Gif image.
		/// </summary>
		/// <param name="os">The stream into which to write the Gif image</param>
		public virtual void generateGif(System.IO.Stream os)
		{
			// Drawing happens on every call, so settings changed after an earlier save appear in
			// the next image.
			objGraph.drawGraph(objGImage);

			try
			{
				objGridImage.Save(os, ImageFormat.Gif);
			} 
			catch(Exception e)
			{
				// Any save failure is rethrown as DataException; the finally block still runs
				// before it leaves.
				throw new DataException(e);
			} 
			finally 
			{
				// The stream is always flushed and closed, even on failure, so the caller cannot
				// write to it again; IOException during close is ignored so it cannot hide the
				// original error.
				try 
				{
					os.Flush();
					os.Close();
				} 
				catch (IOException) 
				{}
			}
		}

		/// <summary> 
		/// Method to get the maximum value of the x axis.
		/// </summary>
		/// <returns>double value of maximum x value</returns>
		public double getXAxisMaxValue()
		{
			// Axis limits come from objGraph and are most useful read after generateGif has drawn
			// the graph.
			return (double)objGraph.getXAxisMaxValue();
		}
		

		/// <summary> 
		/// Method to get the maximum value of the y axis.
		/// </summary>
		/// <returns>double value of maximum y value</returns>
		public double getYAxisMaxValue()
		{
			return (double)objGraph.getYAxisMaxValue();
		}

		/// <summary> 
		/// Method to get the minimum value of the x axis.
		/// </summary>
		/// <returns>double value of minimum x value</returns>
		public double getXAxisMinValue()
		{
			return (double)objGraph.getXAxisMinValue();
		}
		

		/// <summary> 
		/// Method to get the minimum value of the y axis.
		/// </summary>
		/// <returns>double value of minimum y value</returns>
		public double getYAxisMinValue()
		{
			return (double)objGraph.getYAxisMinValue();
		}

		///<summary>
		///Method to get the various axis and graph metrics like width, height, axis_x, axis_y, scale_x, scale_y
		/// or all these values.  
		///</summary>
		public cmpMetrics getGraphMetrics()
		{
			return objGraph.getGraphMetrics();
		}
	}
}
