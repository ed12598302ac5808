/*
 * Holds one plotted series as a list of data points. It keeps the X and Y axis limits widened to
 * fit those points, turns them into pixel coordinates and draws them as connected line segments on
 * a shared Graphics object. Points arrive through addPointParameters, addPoint, insertPoint and
 * deletePoint, and each of these updates the axis limits. plotGraph then scales the data with a
 * convertData overload and draws it with drawPlot or drawMergedPlot, depending on whether the
 * shared metrics report a merged plot. A metrics object and a graphics context must be supplied
 * before plotting; an optional special point and highlighted segments are converted in the same
 * pass and drawn afterwards.
 */
using System;
using cmpAxis = sellaro.graph.cmpAxis;
using dPoint = sellaro.graph.dPoint;
using cmpMetrics = sellaro.graph.cmpMetrics;
namespace sellaro.graph
{
    /// <summary>
    /// Description: This is base class for Bar Charts and Line Charts, 
    /// and inherited the classes having all the common functionality.
    /// All the functions, methods defined in this class are using by 
    /// all chart classes.
    /// 
    /// Setting color for the plot
    /// Setting color for the axis
    /// Adding point parameters
    /// Plotting Graph 
    /// Adding new point
    /// Inserting new point
    /// Deleting a point
    /// Swapping the axes
    /// </summary>
    public class cmpPlot
    {
        /// <summary>
        /// Value stored for the PLUSINF token in addPointParameters, with its negation stored for
        /// MINUSINF, so an infinite sample becomes 1 or -1 in data units.
        /// </summary>
        private const int m_infiniteAxisLimit = 1;
        /// <summary>
        /// Set by addPointParameters once any infinite token is read; while it is true, drawPlot
        /// and drawMergedPlot draw each segment whose pixel height changes as a solid part plus a
        /// dashed tail.
        /// </summary>
        private bool m_bHasInfiniteValues;

        private cmpAxis m_objXAxis;
        private cmpAxis m_objYAxis;

        /// <summary>
        /// Data points in data units, in drawing order; each consecutive pair becomes one segment,
        /// so segment n joins indexes n-1 and n. The Synchronized wrapper locks each single call,
        /// not a sequence of calls.
        /// </summary>
        private System.Collections.ArrayList m_vobjData;
        /// <summary>
        /// Pixel coordinates rebuilt from m_vobjData by a convertData overload on every plot pass
        /// and index-aligned with it; the multi-segment highlight code reads it by the same
        /// indexes, so it reflects the data only after a plot pass.
        /// </summary>
        private System.Collections.ArrayList m_vobjPoints;

        /// <summary>
        /// Count kept alongside m_vobjData.Count; the converters and drawers loop up to this value,
        /// so every method that adds or removes a data point adjusts it by the same amount.
        /// </summary>
        private int m_intPointCount;
        private System.Drawing.Color m_objColor;
        private string m_strTitle;
        /// <summary>
        /// Toggled by swapAxes; when true the converters place each point's Y value on the
        /// horizontal pixel axis and its X value on the vertical one.
        /// </summary>
        private bool m_bSwapped;
        private cmpMetrics m_objGraphMetrics;
        private System.Drawing.Graphics m_objG;

        /// <summary>
        /// Special point state: the flag turns drawing on, m_objSplPt holds the point in data units
        /// and m_objPt holds its pixel position, which a convertData overload fills in during
        /// plotting.
        /// </summary>
        private bool m_bShowSplPt;
        private dPoint m_objSplPt;
        private System.Drawing.Point m_objPt;

        /// <summary>
        /// Single-segment highlight: the U fields hold the segment's two data points and the P
        /// fields hold their pixel positions, which convertData recomputes on each plot pass.
        /// </summary>
        private bool m_bHighlightSeg;
        private dPoint m_objHighlightPtU1;
        private System.Drawing.Point m_objHighlightPtP1;
        private dPoint m_objHighlightPtU2;
        private System.Drawing.Point m_objHighlightPtP2;

        /// <summary>
        /// Multi-segment highlight covers point indexes from the start index to the end index
        /// inclusive and is drawn straight from m_vobjPoints rather than from the U and P fields.
        /// </summary>
        private bool m_bHighlightMultiSeg;
        private int m_intStartHighlightPointIndex;
        private int m_intEndHighlightPointIndex;

        /// <summary>
        /// Blink phase used by highlightSegment: false means the next draw is red, true means it
        /// repaints in the current color, and each highlight draw flips it.
        /// </summary>
        private bool m_bLastHighlighted;

        private string m_strCursorPos;

        ///<summary> Sets the backcolor of the plot. </summary>
        public virtual System.Drawing.Color BackColor
        {
            set
            {
                // Both axes receive the same back color; no plot-level field keeps it.
                m_objXAxis.BackColor = value;
                m_objYAxis.BackColor = value;
            }
        }

        /// <summary> Sets the color for the plot and the Y-Axis. </summary>
        public virtual System.Drawing.Color Color
        {
            set
            {
                // Unlike PlotColor, this also sets the Y axis color, and the Y axis is the only
                // axis that plotGraph(int) draws.
                m_objColor = value;
                m_objYAxis.Color = value;
            }
        }

        ///<summary> Used to get the MaxLimits of the plot. </summary>
        /// <returns> Returns double representing the Max Limits. </returns>
        public virtual double[] MaxLimits
        {
            get
            {
                // Each call returns a new four-slot array in which only index 0 (X) and index 1
                // (Y) are filled; indexes 2 and 3 stay 0.
                double[] a = new double[4];
                a[0] = m_objXAxis.MaxLimit;
                a[1] = m_objYAxis.MaxLimit;
                return a;
            }
        }
        ///<summary> Used to get the MinLimits of the plot. </summary>
        /// <returns> Returns double representing the Min Limits. </returns>
        public virtual double[] MinLimits
        {
            get
            {
                // Same layout as MaxLimits: X minimum at index 0, Y minimum at index 1, and
                // indexes 2 and 3 left at 0.
                double[] a = new double[4];
                a[0] = m_objXAxis.MinLimit;
                a[1] = m_objYAxis.MinLimit;
                return a;
            }
        }

        ///<summary> Used to set the X-Axis title. </summary>
        public virtual string XTitle
        {
            set
            {
                m_objXAxis.Title = value;
            }
        }

        ///<summary> Used to set the X-Axis unit. </summary>
        public virtual string XUnit
        {
            set
            {
                m_objXAxis.Unit = value;
            }
        }

        ///<summary> Used to set Metrics for X-Axis and Y-Axis.</summary>
        public virtual cmpMetrics Metrics
        {
            set
            {
                // The field and both axes hold the same metrics reference, so later setGridLines,
                // updateMetrics or setScale calls on it are seen by all three.
                m_objGraphMetrics = value;
                m_objXAxis.Metrics = m_objGraphMetrics;
                m_objYAxis.Metrics = m_objGraphMetrics;
            }
        }

        ///<summary> Used to set the Y-Axis tile. </summary>
        public virtual string YTitle
        {
            set
            {
                m_objYAxis.Title = value;
            }
        }

        ///<summary> Used to set the Y-Axis unit. </summary>
        public virtual string YUnit
        {
            set
            {
                m_objYAxis.Unit = value;
            }
        }

        ///<summary> Used to set the title of the chart. </summary>
        public virtual string PlotTitle
        {
            set
            {
                m_strTitle = value;
            }
        }

        ///<summary> Sets the color for the plot. </summary>
        public virtual System.Drawing.Color PlotColor
        {
            set
            {
                m_objColor = value;
            }
        }

        ///<summary> Sets the color for the axis. </summary>
        public virtual System.Drawing.Color AxisColor
        {
            set
            {
                m_objXAxis.Color = value;
                m_objYAxis.Color = value;
            }
        }

        ///<summary> Sets the GraphicsContext for the both axes, in this Graphcis object 
        /// will be used in whole the class. </summary>
        public virtual System.Drawing.Graphics GraphicsContext
        {
            set
            {
                // Kept here for the plot's own drawing and passed to both axes so that they draw
                // onto the same surface.
                m_objG = value;
                m_objXAxis.GraphicsContext = m_objG;
                m_objYAxis.GraphicsContext = m_objG;
            }
        }

        /// <summary> cmpPlot Class constructor
        /// Constructor method of the class, instantiating all the member variables
        /// </summary>
        public cmpPlot()
        {
            //Member Variables initialized in order defined      

            m_objXAxis = null;
            m_objYAxis = null;
            // Both lists start with capacity 10 and grow as needed; the Synchronized wrapper
            // serializes individual calls.
            m_vobjData = System.Collections.ArrayList.Synchronized(new System.Collections.ArrayList(10));
            m_vobjPoints = System.Collections.ArrayList.Synchronized(new System.Collections.ArrayList(10));
            m_intPointCount = 0;
            m_objColor = System.Drawing.Color.Blue;
            m_strTitle = " ";
            m_bSwapped = false;
            m_objGraphMetrics = null;
            m_objG = null;

            m_bShowSplPt = false;
            m_objSplPt = null;
            m_objPt = System.Drawing.Point.Empty;

            m_bHighlightSeg = false;
            m_objHighlightPtU1 = null;
            m_objHighlightPtP1 = System.Drawing.Point.Empty;
            m_objHighlightPtU2 = null;
            m_objHighlightPtP2 = System.Drawing.Point.Empty;

            m_bHighlightMultiSeg = false;

            m_bLastHighlighted = false;

            m_strCursorPos = "";

            // The axes are created last, with Y set vertical and X horizontal; swapAxes restores
            // the same orientation after exchanging the two objects.
            m_objYAxis = new cmpAxis();
            m_objYAxis.setVertical();
            m_objXAxis = new cmpAxis();
            m_objXAxis.setHorizontal();
        }

        /// <summary> Adds point parameters to the chart. </summary>
        /// <param name="strPoints"> Represents to string of points, points are separated by comma.
        /// </param>
        public virtual void addPointParameters(string strPoints)
        {
            int pointCount = 0;
            double xVal;
            double yVal;

            double maxXval;
            double maxYval;
            double minXval;
            double minYval;

            // Parsing starts from the axes' current limits, so it can only widen them. After
            // initPlot they start at 0 and 0, which keeps zero inside the range: for example
            // "3,5~7,9" then leaves X at max 7, min 0 and Y at max 9, min 0.
            maxXval = m_objXAxis.MaxLimit;
            maxYval = m_objYAxis.MaxLimit;
            minXval = m_objXAxis.MinLimit;
            minYval = m_objYAxis.MinLimit;

            // Input is split into samples on "~" and each sample on ","; the inner loop takes
            // tokens two at a time as x then y, so "1,2,3,4" inside one sample also yields two
            // points.
            SupportClass.Tokenizer samples = new SupportClass.Tokenizer(strPoints, "~");

            while (samples.HasMoreTokens())
            {
                string xValue, yValue;
                string sample = samples.NextToken();
                SupportClass.Tokenizer point = new SupportClass.Tokenizer(sample, ",");
                while (point.HasMoreTokens())
                {
                    xValue = point.NextToken();
                    // PLUSINF and MINUSINF are matched exactly and case-sensitively; any other
                    // token goes to Double.Parse, which uses the current culture and throws on
                    // text it cannot read.
                    if (xValue.Equals("PLUSINF"))
                    {
                        xVal = m_infiniteAxisLimit;
                        m_bHasInfiniteValues = true;
                    }
                    else if (xValue.Equals("MINUSINF"))
                    {
                        xVal = m_infiniteAxisLimit * -1;
                        m_bHasInfiniteValues = true;
                    }
                    else
                    {
                        xVal = (double) System.Double.Parse(xValue);
                    }
                    yValue = point.NextToken();

                    if (yValue.Equals("PLUSINF"))
                    {
                        yVal = m_infiniteAxisLimit;
                        m_bHasInfiniteValues = true;
                    }
                    else if (yValue.Equals("MINUSINF"))
                    {
                        yVal = m_infiniteAxisLimit * -1;
                        m_bHasInfiniteValues = true;
                    }
                    else
                    {
                        yVal = (double) System.Double.Parse(yValue);
                    }
                    // In each step a value either raises the max or lowers the min, never both.
                    if (xVal > maxXval)
                    {
                        maxXval = xVal;
                    }
                    else if (xVal < minXval)
                    {
                        minXval = xVal;
                    }
                    if (yVal > maxYval)
                    {
                        maxYval = yVal;
                    }
                    else if (yVal < minYval)
                    {
                        minYval = yVal;
                    }

                    // Points are appended in the order they are read and nothing sorts them by X,
                    // so the segments join them in input order.
                    m_vobjData.Add(new dPoint(xVal, yVal));
                    pointCount++;
                }
            }
            // The count is added once after the loop, and each axis receives its widened limits in
            // a single setLimits call, max first and then min.
            m_intPointCount += pointCount;
            m_objYAxis.setLimits(maxYval, minYval);
            m_objXAxis.setLimits(maxXval, minXval);
        }

        /// <summary> Sets the Dimensions of the plot. </summary>
        /// <param name="objDim"> Dimensions of the plot.
        /// </param>
        public virtual void setPlotDimensions(ref System.Drawing.Size objDim)
        {
            // Replaces the metrics object for this plot only; the axes keep their earlier
            // reference until the Metrics property or plotGraph(Graphics) hands them this one.
            m_objGraphMetrics = new cmpMetrics(ref objDim);
        }

        /// <summary> Sets the Dimensions of the plot. </summary>
        /// <param name="dXValue"> Width of the plot.
        /// </param>
        /// <param name="dYValue"> Height of the plot.
        /// </param>
        public virtual void setPlotDimensions(int dXValue, int dYValue)
        {
            // Same as the Size overload, building the metrics from a width and a height; the axes
            // are not updated here either.
            m_objGraphMetrics = new cmpMetrics(dXValue, dYValue);
        }

        /// <summary> Plotting the Graph on Graphcis object, when base_plot_plot(int) is in 
        /// use. 
        /// </summary>
        /// <param name="intPlotID"> 
        /// Used to repaint the plot if plotID is 0
        /// Used to merge the plots if plotID is > 0
        /// </param>
        public virtual void plotGraph(int intPlotID)
        {
            // Non-merged path: the Y axis is rescaled, points are converted with the metrics X
            // scale and the fresh Y scale without a zero-axis shift, the Y axis is drawn for this
            // plot ID, and drawPlot shifts the series right by PlotCount times XSpace.
            if (!m_objGraphMetrics.MergeStatus)
            {
                //Calculate Scale and plot the graph on the same              
                double dYScale;
                m_objYAxis.updateAxis(true);
                dYScale = m_objYAxis.findScale();

                // Conversion must run before drawing because drawPlot, showSpecialPt and
                // highlightSegment read the pixel positions it produces.
                convertData(m_objGraphMetrics.XScale, dYScale);
                m_objYAxis.drawAxis(intPlotID);
                drawPlot();
            }
            else
            {
                //Merge Plot with the existing Axis
                m_objYAxis.updateAxis(false);
                // In merged mode no scale is recomputed here; convertData() uses whatever XScale,
                // YScale and ZeroAxisValue the shared metrics already hold.
                convertData();
                drawMergedPlot();
            }

            // The special point and the highlight are drawn last so that they lie over the series
            // line.
            if (m_bShowSplPt)
            {
                showSpecialPt();
            }

            if (m_bHighlightSeg || m_bHighlightMultiSeg)
            {
                highlightSegment();
            }
        }

        /// <summary> Plotting the Graph on Graphcis object, when base_plot_plot(Graphics) is in 
        /// use. 
        /// </summary>
        /// <param name="objG"> Graphics Object.
        /// </param>
        public virtual void plotGraph(System.Drawing.Graphics objG)
        {
            // Sets up the whole chart for a single plot. It wires the metrics and graphics into
            // both axes, clears the container to white, rescales, draws both axes and the series,
            // and then the title.
            m_objG = objG;

            m_objXAxis.Metrics = m_objGraphMetrics;
            m_objYAxis.Metrics = m_objGraphMetrics;
            m_objXAxis.GraphicsContext = m_objG;
            m_objYAxis.GraphicsContext = m_objG;

            // PlotCount is fixed at 1 here, so later highlight drawing in non-merged mode shifts
            // by a single XSpace.
            m_objGraphMetrics.PlotCount = 1;

            //Filling Container with white color
            SupportClass.GraphicsManager.manager.SetColor(m_objG, System.Drawing.Color.White);
            // The fill uses the white color just set on the graphics manager and covers the whole
            // container from its top-left corner.
            m_objG.FillRectangle(SupportClass.GraphicsManager.manager.GetPaint(m_objG), 0, 0, m_objGraphMetrics.ContainerWidth, m_objGraphMetrics.ContainerHeight);

            m_objYAxis.updateAxis(true);
            m_objXAxis.updateAxis(true);

            // Order matters: grid counts come from the freshly updated axes, updateMetrics uses
            // them, and setScale must run before convertData, which reads XScale and YScale from
            // the metrics.
            m_objGraphMetrics.setGridLines(m_objXAxis.GridCount, m_objYAxis.GridCount);
            m_objGraphMetrics.updateMetrics();
            m_objGraphMetrics.setScale(m_objXAxis.findScale(), m_objYAxis.findScale());

            m_objXAxis.drawAxis(true);
            m_objYAxis.drawAxis(true);

            //PlotGraph
            convertData();
            // This overload always draws the series in merged form, offset by XSpace alone.
            drawMergedPlot();

            System.Drawing.Color color;
            // The current color is saved here and restored after the title, so later drawing
            // continues in the color that was in effect before the title.
            color = SupportClass.GraphicsManager.manager.GetColor(m_objG);
            SupportClass.GraphicsManager.manager.SetColor(m_objG, System.Drawing.Color.Blue);
            SupportClass.GraphicsManager.manager.SetFont(m_objG, new System.Drawing.Font("SansSerif", (float) m_objGraphMetrics.FontSize, System.Drawing.FontStyle.Regular));
            SupportClass.GraphicsManager.manager.GetFont(m_objG);
            // The text's left edge is at half the container width, and its top sits one font
            // height above the middle of the space over the graph. For example, ContainerHeight
            // 400, GraphHeight 300 and YSpace 40 give (400 - 300 - 40) / 2 = 30, so the top is at
            // 30 minus the font height.
            m_objG.DrawString(m_strTitle, SupportClass.GraphicsManager.manager.GetFont(m_objG), (System.Drawing.Brush) SupportClass.GraphicsManager.manager.GetBrush(m_objG), (float) (m_objGraphMetrics.ContainerWidth / 2), (float) ((m_objGraphMetrics.ContainerHeight - m_objGraphMetrics.GraphHeight - m_objGraphMetrics.YSpace) / 2 - SupportClass.GraphicsManager.manager.GetFont(m_objG).GetHeight()));
            SupportClass.GraphicsManager.manager.SetColor(m_objG, color);

            // As in the other overload, the special point and the highlight are drawn over the
            // series and title.
            if (m_bShowSplPt)
            {
                showSpecialPt();
            }

            if (m_bHighlightSeg || m_bHighlightMultiSeg)
            {
                highlightSegment();
            }
        }

        /// <summary> Adding object of dPoint object to the chart data. </summary>
        /// <param name="dNewPoint"> object representing the new point to be added.
        /// </param>
        public virtual void addPoint(dPoint dNewPoint)
        {
            // The point is appended at the end, so it forms a segment with the previous last
            // point, and checkPoint widens the axis limits if it falls outside them.
            m_vobjData.Add(dNewPoint);
            checkPoint(dNewPoint);
            m_intPointCount++;
        }
        /// <summary> Adding object of dPoint object to the chart data. </summary>
        /// <param name="dXValue"> Double representing x-coordinate of new point to be added.
        /// </param>
        /// <param name="dYValue"> Double representing y-coordinate of new point to be added.
        /// </param>
        public virtual void addPoint(double dXValue, double dYValue)
        {
            dPoint objNewPoint = new dPoint(dXValue, dYValue);
            m_vobjData.Add(objNewPoint);
            checkPoint(objNewPoint);
            m_intPointCount++;
        }

        /// <summary> Insert the object of dPoint object to the chart data. </summary>
        /// <param name="dNewPoint"> object representing the new point to be inserted.
        /// </param>
        public virtual void insertPoint(dPoint dNewPoint, int intPtPos)
        {
            // ArrayList.Insert accepts positions from 0 to Count, where Count appends; any other
            // position throws ArgumentOutOfRangeException before the limits or the count change.
            m_vobjData.Insert(intPtPos, dNewPoint);
            checkPoint(dNewPoint);
            m_intPointCount++;
        }

        /// <summary> Deleting the point from the chart data. </summary>
        /// <param name="intIndex"> int representing the index of point to be deleted.
        /// </param>
        public virtual void deletePoint(int intIndex)
        {
            // The point is read before removal so its values can be compared with the current
            // limits. Removal comes first so that the rescan in checkDeletePoint no longer sees
            // it, and an out-of-range index throws before anything changes.
            dPoint objOldPoint = (dPoint) m_vobjData[intIndex];
            m_vobjData.RemoveAt(intIndex);
            checkDeletePoint(objOldPoint);
            m_intPointCount--;
        }

        /// <summary> Reset the default values to the plot. </summary>
        public virtual void initPlot()
        {
            try
            {
                // Clearing happens inside a try whose exceptions are ignored, so the rest of the
                // reset runs regardless.
                m_vobjData.Clear();
                m_vobjPoints.Clear();
            }
            catch (System.Exception)
            {
                // SKIP
            }

            // Resets the count, the special point and both highlight modes; the swap state, title,
            // colors and metrics are left as they are.
            m_intPointCount = 0;
            m_objSplPt = null;
            m_objPt = System.Drawing.Point.Empty;
            m_bShowSplPt = false;
            m_bHighlightMultiSeg = false;
            m_bHighlightSeg = false;
            m_objHighlightPtP1 = System.Drawing.Point.Empty;
            m_objHighlightPtU1 = null;
            m_objHighlightPtP2 = System.Drawing.Point.Empty;
            m_objHighlightPtU2 = null;
            // Both axes go back to limits 0 and 0, so later additions widen from zero.
            m_objXAxis.setLimits(0, 0);
            m_objYAxis.setLimits(0, 0);
        }

        /// <summary> Gets the cordinates of the cursor position and returns in the form of string. </summary>
        /// <param name="intX"> x-coordinates of the cursor.
        /// </param>
        /// <param name="intY"> y-coordinates of the cursor.
        /// </param>
        /// <returns> String representing the cursor coordinates in string format
        /// </returns>
        public virtual System.String getCursorLocation(int intX, int intY)
        {
            m_strCursorPos = "";

            // The cursor counts only when it is strictly inside the graph rectangle: between
            // XSpace and XSpace + GraphWidth horizontally, and between ContainerHeight -
            // GraphHeight - YSpace and ContainerHeight - YSpace vertically. Positions on an edge
            // give the outside result.
            if (intX > m_objGraphMetrics.XSpace && intX < (m_objGraphMetrics.XSpace + m_objGraphMetrics.GraphWidth) && intY > m_objGraphMetrics.ContainerHeight - m_objGraphMetrics.GraphHeight - m_objGraphMetrics.YSpace && intY < m_objGraphMetrics.ContainerHeight - m_objGraphMetrics.YSpace)
            {
                // For example, XSpace 50 and intX 150 give xCurPt 100, which shows as 25 with
                // XScale 4. yCurPt counts upward: GraphHeight 300, YSpace 20 and intY 220 give
                // 100.
                int xCurPt = intX - m_objGraphMetrics.XSpace;
                int yCurPt = m_objGraphMetrics.GraphHeight - intY + m_objGraphMetrics.YSpace;

                // The result has the form "( x , y)", each part formatted by
                // GraphUtil.makeDisplayString; no zero-axis offset is added back here.
                m_strCursorPos = GraphUtil.makeDisplayString(xCurPt / m_objGraphMetrics.XScale);
                m_strCursorPos = m_strCursorPos + " , " + GraphUtil.makeDisplayString(yCurPt / m_objGraphMetrics.YScale);
                m_strCursorPos = "( " + m_strCursorPos + ")";

            }
            else
            {
                // Outside the graph a single space is returned rather than an empty string.
                m_strCursorPos = " ";
            }
            return m_strCursorPos;
        }

        /// <summary> Swaps the axes. </summary>
        public virtual void swapAxes()
        {
            // Exchanging the objects moves whatever each axis holds, such as the titles and limits
            // set through it, to the other direction. setHorizontal and setVertical then reorient
            // the axes, and the flag makes later conversions read the data transposed.
            m_bSwapped = !m_bSwapped;
            cmpAxis temp;
            temp = m_objXAxis;
            m_objXAxis = m_objYAxis;
            m_objYAxis = temp;
            m_objXAxis.setHorizontal();
            m_objYAxis.setVertical();
        }
        ///<summary> Destructor for the class. </summary>
        ~cmpPlot()
        {
            // Runs when the garbage collector finalizes the instance; it drops the references and
            // clears the highlight flags.
            m_objXAxis = null;
            m_objYAxis = null;
            m_vobjData = null;
            m_vobjPoints = null;
            m_objGraphMetrics = null;

            m_bHighlightSeg = false;
            m_bHighlightMultiSeg = false;
        }
        /// <summary>  Checks if the new point inserted has new limits for axes. </summary>
        /// <param name="dNewPoint"> Object representing the new point to be checked.
        /// </param>
        private void checkPoint(dPoint dNewPoint)
        {
            // Widens the current limits so that the new point falls inside them, calling setLimits
            // (max, then min) only when a limit moves. For example, X limits 0..10 and a point at
            // x = 12 lead to setLimits(12, 0).
            double maxXval = m_objXAxis.MaxLimit;
            double maxYval = m_objYAxis.MaxLimit;
            double minXval = m_objXAxis.MinLimit;
            double minYval = m_objYAxis.MinLimit;
            double xVal = dNewPoint.XValue;
            double yVal = dNewPoint.YValue;

            if (xVal > maxXval)
            {
                maxXval = xVal;
                m_objXAxis.setLimits(maxXval, minXval);
            }
            else if (xVal < minXval)
            {
                minXval = xVal;
                m_objXAxis.setLimits(maxXval, minXval);
            }

            if (dNewPoint.YValue > maxYval)
            {
                maxYval = yVal;
                m_objYAxis.setLimits(maxYval, minYval);
            }
            else if (dNewPoint.YValue < minYval)
            {
                minYval = yVal;
                m_objYAxis.setLimits(maxYval, minYval);
            }
        }
        /// <summary> Checks if the max or min value in the data is deleted or not. </summary>
        /// <param name="dDelPoint"> Object representing the deleted point.
        /// </param>
        private void checkDeletePoint(dPoint dDelPoint)
        {
            int z;
            double maxXval;
            double minXval = 0;
            double maxYval;
            double minYval = 0;
            double xValue;
            double yValue;
            // Runs after the point has been removed, so the rescans see only the remaining points.
            // A limit is recomputed only when the deleted value equals it exactly. xValue and
            // yValue first hold the current minimum limits and are later reused as loop variables.
            maxXval = m_objXAxis.MaxLimit;
            maxYval = m_objYAxis.MaxLimit;
            xValue = m_objXAxis.MinLimit;
            yValue = m_objYAxis.MinLimit;

            if (dDelPoint.XValue == maxXval)
            {
                // The rescan keeps a running maximum in minXval starting from 0, and
                // setLimits(minXval, xValue) installs it as the new max with the old min.
                // Remaining X values 2, 9 and 4 give a new max of 9; if no remaining value is
                // above 0, the new max is 0.
                for (z = 0; z < m_vobjData.Count; z++)
                {
                    dPoint xp = (dPoint) m_vobjData[z];
                    maxXval = xp.XValue;
                    if (minXval < maxXval) minXval = maxXval;
                }
                m_objXAxis.setLimits(minXval, xValue);
            }
            else if (dDelPoint.XValue == xValue)
            {
                // The new minimum starts from the current max and falls to the smallest remaining
                // X. Max 10 with remaining values 3 and 6 gives min 3; with no points left it
                // stays at 10.
                minXval = maxXval;
                for (z = 0; z < m_vobjData.Count; z++)
                {
                    dPoint xpp = (dPoint) m_vobjData[z];
                    xValue = xpp.XValue;
                    if (xValue < minXval) minXval = xValue;
                }
                m_objXAxis.setLimits(maxXval, minXval);
            }

            // Y uses the same two rescans as X, and in both the max branch wins when the deleted
            // value equals both limits.
            if (dDelPoint.YValue == maxYval)
            {
                for (z = 0; z < m_vobjData.Count; z++)
                {
                    dPoint yp = (dPoint) m_vobjData[z];
                    maxYval = yp.YValue;
                    if (minYval < maxYval) minYval = maxYval;
                }
                m_objYAxis.setLimits(minYval, yValue);
            }
            else if (dDelPoint.YValue == yValue)
            {
                minYval = maxYval;
                for (z = 0; z < m_vobjData.Count; z++)
                {
                    dPoint yp = (dPoint) m_vobjData[z];
                    yValue = yp.YValue;
                    if (yValue < minYval) minYval = yValue;
                }
                m_objYAxis.setLimits(maxYval, minYval);
            }
        }

        /// <summary>  Sets an explicit point to be plotted on plot. </summary>
        public virtual void setSplPt(dPoint objSplPt)
        {
            // The special point passes through checkPoint, so it widens the axis limits like a
            // data point, but it is not added to m_vobjData or counted in m_intPointCount.
            m_objSplPt = objSplPt;
            checkPoint(m_objSplPt);
            m_bShowSplPt = true;
        }

        /// <summary> Sets an explicit point to be plotted on plot. </summary>
        public virtual void setSplPt(double dXVal, double dYVal)
        {
            m_objSplPt = new dPoint(dXVal, dYVal);
            checkPoint(m_objSplPt);
            m_bShowSplPt = true;
        }
        /// <summary> Hides the plotted point on plot. </summary>
        public virtual void hideSplPt()
        {
            // Only the flag changes; setSplPt must be called again to turn the point back on.
            m_bShowSplPt = false;
        }

        /// <summary>
        /// Selects segment n, which joins data points n-1 and n; segment 1 joins points 0 and 1. n
        /// must be at least 1 and below the point count or the list indexing throws. Multi-segment
        /// mode is turned off and the blink phase reset, so the next draw is red once the next plot
        /// pass fills in the pixel positions.
        /// </summary>
        public virtual void setHighlightSegment(int intSegmentNo)
        {
            m_objHighlightPtU1 = (dPoint) m_vobjData[intSegmentNo - 1];
            m_objHighlightPtU2 = (dPoint) m_vobjData[intSegmentNo];
            m_bHighlightSeg = true;
            m_bHighlightMultiSeg = false;
            m_bLastHighlighted = false;
        }

        /// <summary>
        /// Segments start through end cover point indexes start-1 through end. For example,
        /// segments 2 to 4 store indexes 1 and 4 and highlight segments 1-2, 2-3 and 3-4. If the
        /// start index is not below the end index, a console message is written and
        /// m_bHighlightMultiSeg keeps its previous value.
        /// </summary>
        public virtual void setHighlightSegment(int intStartSegmentNo, int intEndSegmentNo)
        {
            m_intStartHighlightPointIndex = intStartSegmentNo - 1;
            m_intEndHighlightPointIndex = intEndSegmentNo;
            if (m_intStartHighlightPointIndex >= m_intEndHighlightPointIndex)
            {
                System.Console.Out.WriteLine("Starting Segment for highlight is greater than the end Segment for highlight");
            }
            else
            {
                m_bHighlightMultiSeg = true;
            }
            m_bHighlightSeg = false;
            m_bLastHighlighted = false;
        }

        /// <summary> Stops Highlighting any segment currently highlighted on plot. </summary>
        public virtual void stopHighlighting()
        {
            // Redraws the highlighted segments in the plot color over the red, using the same
            // horizontal shift as the drawing code: XSpace when merged, PlotCount times XSpace
            // otherwise. Both flags are cleared at the end, even when nothing was highlighted.
            int xMoveBy = m_objGraphMetrics.XSpace;
            if (!m_objGraphMetrics.MergeStatus)
            {
                xMoveBy = m_objGraphMetrics.PlotCount * m_objGraphMetrics.XSpace;
            }

            // Single-segment restore uses the pixel endpoints from the last conversion.
            if (m_bHighlightSeg)
            {
                SupportClass.GraphicsManager.manager.SetColor(m_objG, m_objColor);
                m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), (float) m_objHighlightPtP1.X + xMoveBy, (float) m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - m_objHighlightPtP1.Y, (float) m_objHighlightPtP2.X + xMoveBy, (float) m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - m_objHighlightPtP2.Y);
            }
            else if (m_bHighlightMultiSeg)
            {
                SupportClass.GraphicsManager.manager.SetColor(m_objG, m_objColor);
                // The multi-segment restore reads m_vobjPoints at z and z+1, so the end index must
                // be below the number of converted points.
                for (int z = m_intStartHighlightPointIndex; z < m_intEndHighlightPointIndex; z++)
                {
                    System.Drawing.Point pt1 = (System.Drawing.Point) m_vobjPoints[z];
                    System.Drawing.Point ptt = (System.Drawing.Point) m_vobjPoints[z + 1];
                    m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), (float) pt1.X + xMoveBy, (float) m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - pt1.Y, (float) ptt.X + xMoveBy, (float) m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - ptt.Y);
                }
            }
            m_bHighlightSeg = false;
            m_bHighlightMultiSeg = false;
        }

        /// <summary> plots the explicit/special point. </summary>
        private void showSpecialPt()
        {
            // Draws a small X from two 4-by-4-pixel diagonals centered on the special point, in
            // the current pen color. It returns early when m_objPt is Point.Empty, which covers
            // both a point never converted and one whose pixel position is exactly (0, 0).
            int moveBy = m_objGraphMetrics.XSpace;
            if (m_objPt.IsEmpty)
            {
                return;
            }

            if (!m_objGraphMetrics.MergeStatus)
            {
                moveBy = m_objGraphMetrics.PlotCount * m_objGraphMetrics.XSpace;
            }

            System.Drawing.Drawing2D.HatchBrush hb = new System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Cross, System.Drawing.Color.Black, SupportClass.GraphicsManager.manager.GetColor(m_objG));

            // Screen y is YSpace + GraphHeight minus the pixel y, so pixel y 0 lies on the graph's
            // bottom edge. For example, YSpace 20, GraphHeight 300 and pixel y 100 give screen y
            // 220, and the strokes span 218 to 222.
            m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), (float) m_objPt.X + moveBy - 2, (float) m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - m_objPt.Y - 2, (float) m_objPt.X + moveBy + 2, (float) m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - m_objPt.Y + 2);
            m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), (float) m_objPt.X + moveBy - 2, (float) m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - m_objPt.Y + 2, (float) m_objPt.X + moveBy + 2, (float) m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - m_objPt.Y - 2);
        }

        /// <summary>  highlights the segment on plot. </summary>
        private void highlightSegment()
        {
            // The shift is XSpace for merged plots and PlotCount times XSpace otherwise, matching
            // drawMergedPlot and drawPlot.
            int moveBy = m_objGraphMetrics.XSpace;
            if (!m_objGraphMetrics.MergeStatus)
            {
                moveBy = m_objGraphMetrics.PlotCount * m_objGraphMetrics.XSpace;
            }

            System.Drawing.Color plotColor;
            // The color in effect on entry serves as the plot color: it is the non-red blink color
            // and the color restored at the end.
            plotColor = SupportClass.GraphicsManager.manager.GetColor(m_objG);
            System.Drawing.Point seg1 = m_objHighlightPtP1;
            System.Drawing.Point seg2 = m_objHighlightPtP2;

            if (m_bHighlightSeg)
            {
                // Nothing is drawn until a conversion has filled both pixel endpoints; an endpoint
                // at exactly (0, 0) also counts as empty.
                if (seg1.IsEmpty || seg2.IsEmpty)
                {
                    return;
                }

                if (!m_bLastHighlighted)
                {
                    SupportClass.GraphicsManager.manager.SetColor(m_objG, System.Drawing.Color.FromArgb(255, 0, 0));
                    m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), seg1.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - seg1.Y, seg2.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - seg2.Y);
                }
                else
                {
                    SupportClass.GraphicsManager.manager.SetColor(m_objG, plotColor);
                    m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), seg1.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - seg1.Y, seg2.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - seg2.Y);
                }

                // Flipping the phase after each draw makes repeated plotGraph calls alternate the
                // segment between red and the plot color.
                m_bLastHighlighted = !m_bLastHighlighted;
                SupportClass.GraphicsManager.manager.SetColor(m_objG, plotColor);
            }
            else if (m_bHighlightMultiSeg)
            {
                // An invalid range stored by setHighlightSegment draws nothing and leaves the
                // phase unchanged.
                if (m_intStartHighlightPointIndex >= m_intEndHighlightPointIndex)
                {
                    return;
                }

                // All segments in the range share one phase, which is flipped once after the loop.
                for (int z = m_intStartHighlightPointIndex; z < m_intEndHighlightPointIndex; z++)
                {
                    System.Drawing.Point pt1 = (System.Drawing.Point) m_vobjPoints[z];
                    System.Drawing.Point ptt = (System.Drawing.Point) m_vobjPoints[z + 1];
                    if (!m_bLastHighlighted)
                    {
                        SupportClass.GraphicsManager.manager.SetColor(m_objG, System.Drawing.Color.FromArgb(255, 0, 0));
                        m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), pt1.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - pt1.Y, ptt.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - ptt.Y);
                    }
                    else
                    {
                        SupportClass.GraphicsManager.manager.SetColor(m_objG, plotColor);
                        m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), pt1.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - pt1.Y, ptt.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - ptt.Y);
                    }
                }
                m_bLastHighlighted = !m_bLastHighlighted;
                SupportClass.GraphicsManager.manager.SetColor(m_objG, plotColor);
            }
        }

        /// <summary> Draws the graph with axis merged with existing plot.
        /// </summary>
        private void drawMergedPlot()
        {
            // Draws each consecutive pair of converted points as one segment in m_objColor,
            // shifted right by XSpace only.
            System.Drawing.Point currPt = new System.Drawing.Point();
            System.Drawing.Point prevPt = new System.Drawing.Point();
            SupportClass.GraphicsManager.manager.SetColor(m_objG, m_objColor);

            // With no data nothing is drawn; with one point the loop bound is 0, so nothing is
            // drawn either.
            if (m_vobjData.Count == 0)
                return;
            for (int i = 0; i < m_intPointCount - 1; i++)
            {
                prevPt = (System.Drawing.Point) m_vobjPoints[i];
                currPt = (System.Drawing.Point) m_vobjPoints[i + 1];

                // Negative pixel coordinates are clamped to 0, which pins those points to the
                // bottom or left edge of the graph.
                if (prevPt.Y < 0) prevPt.Y = 0;
                if (currPt.Y < 0) currPt.Y = 0;
                if (prevPt.X < 0) prevPt.X = 0;
                if (currPt.X < 0) currPt.X = 0;

                System.Drawing.Pen drawPen = null;
                // When the series holds infinite tokens, a segment whose pixel height changes is
                // drawn as a solid line stopping offSet1 pixels short of its target plus a dashed
                // piece. Segments from 0 to half the graph height, or from the full height to
                // half, are skipped entirely, and flat segments take the plain path.
                if (m_bHasInfiniteValues && currPt.Y != prevPt.Y)
                {
                    if (!(prevPt.Y == 0 && currPt.Y == m_objGraphMetrics.GraphHeight / 2 || prevPt.Y == m_objGraphMetrics.GraphHeight && currPt.Y == m_objGraphMetrics.GraphHeight / 2))
                    {
                        if (drawPen == null)
                        {
                            drawPen = (System.Drawing.Pen) SupportClass.GraphicsManager.manager.GetPen(m_objG).Clone();
                            float[] dashPattern = new float[]{2, 3};
                            drawPen.DashPattern = dashPattern;
                        }
                        int offSet1, offSet2;
                        // For a target above the bottom edge, the solid line ends 15 pixels lower
                        // on screen and the dash runs from 12 pixels below up to the target. For
                        // example, YSpace 20, GraphHeight 300 and target 100 put the target at
                        // 220, the solid end at 235 and the dash from 232 to 220; at target 0 the
                        // offsets turn negative.
                        if (currPt.Y > 0)
                        {
                            offSet1 = 15;
                            offSet2 = 3;
                        }
                        else
                        {
                            offSet1 = -15;
                            offSet2 = -3;
                        }
                        m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), prevPt.X + m_objGraphMetrics.XSpace, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - prevPt.Y, currPt.X + m_objGraphMetrics.XSpace, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - currPt.Y + offSet1);
                        // The dashed piece runs from prevPt's X to currPt's X, using a clone of
                        // the current pen with a 2-on, 3-off dash pattern.
                        m_objG.DrawLine(drawPen, prevPt.X + m_objGraphMetrics.XSpace, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - currPt.Y + offSet1 - offSet2, currPt.X + m_objGraphMetrics.XSpace, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - currPt.Y);
                    }
                }
                else
                {
                    // Plain segments use the manager's current pen, whose color was set to
                    // m_objColor at the start.
                    m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), prevPt.X + m_objGraphMetrics.XSpace, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - prevPt.Y, currPt.X + m_objGraphMetrics.XSpace, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - currPt.Y);
                }
            }
        }

        /// <summary> Draws the graph without merging the axis with another plot.
        /// </summary>
        private void drawPlot()
        {
            // Same segment logic as drawMergedPlot, but with each unmerged plot's own horizontal
            // shift.
            System.Drawing.Point currPt = new System.Drawing.Point();
            System.Drawing.Point prevPt = new System.Drawing.Point();
            // Each unmerged plot is shifted right by PlotCount times XSpace, in both the
            // infinite-value branch and the plain branch below.
            int moveBy = m_objGraphMetrics.PlotCount * m_objGraphMetrics.XSpace;
            SupportClass.GraphicsManager.manager.SetColor(m_objG, m_objColor);

            if (m_vobjData.Count == 0)
                return;
            for (int i = 0; i < m_intPointCount - 1; i++)
            {
                prevPt = (System.Drawing.Point) m_vobjPoints[i];
                currPt = (System.Drawing.Point) m_vobjPoints[i + 1];

                if (prevPt.Y < 0) prevPt.Y = 0;
                if (currPt.Y < 0) currPt.Y = 0;
                if (prevPt.X < 0) prevPt.X = 0;
                if (currPt.X < 0) currPt.X = 0;

                System.Drawing.Pen drawPen = null;
                // The break here is longer than in the merged drawing: the solid line stops 21
                // pixels short, the dash starts 17 pixels away, and the dash pattern is 3 on, 4
                // off.
                if (m_bHasInfiniteValues && currPt.Y != prevPt.Y)
                {
                    if (!(prevPt.Y == 0 && currPt.Y == m_objGraphMetrics.GraphHeight / 2 || prevPt.Y == m_objGraphMetrics.GraphHeight && currPt.Y == m_objGraphMetrics.GraphHeight / 2))
                    {
                        if (drawPen == null)
                        {
                            drawPen = (System.Drawing.Pen) SupportClass.GraphicsManager.manager.GetPen(m_objG).Clone();
                            float[] dashPattern = new float[]{3, 4};
                            drawPen.DashPattern = dashPattern;
                        }
                        int offSet1, offSet2;
                        // With YSpace 20, GraphHeight 300 and target 100, the target sits at
                        // screen y 220, the solid line ends at 241 and the dash runs from 237 to
                        // 220.
                        if (currPt.Y > 0)
                        {
                            offSet1 = 21;
                            offSet2 = 4;
                        }
                        else
                        {
                            offSet1 = -21;
                            offSet2 = -4;
                        }
                        m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), prevPt.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - prevPt.Y, currPt.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - currPt.Y + offSet1);
                        m_objG.DrawLine(drawPen, prevPt.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - currPt.Y + offSet1 - offSet2, currPt.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - currPt.Y);
                    }
                }
                else
                {
                    m_objG.DrawLine(SupportClass.GraphicsManager.manager.GetPen(m_objG), prevPt.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - prevPt.Y, currPt.X + moveBy, m_objGraphMetrics.YSpace + m_objGraphMetrics.GraphHeight - currPt.Y);
                }
            }
        }

        /// <summary> Converts the data coordinates to the pixel coordinates.
        /// </summary>
        /// <param name="dXScale"> Scale of the X axis.
        /// </param>
        /// <param name="dYScale"> Scale of the Y axis.
        /// </param>
        private void convertData(double dXScale, double dYScale)
        {
            // Converts without a zero-axis offset: each value is multiplied by its scale and
            // truncated toward zero by the int cast. For example, X 2.7 at scale 10 gives 27, and
            // Y -0.25 at scale 10 gives -2, which the drawers then clamp to 0.
            m_vobjPoints.Clear();

            // Because of this early return, an empty series also leaves the special and highlight
            // pixel positions from the previous pass untouched.
            if (m_vobjData.Count == 0)
                return;
            int xCoord;
            int yCoord;
            // When swapped, the Y value is scaled by dXScale for the horizontal pixel and the X
            // value by dYScale for the vertical pixel.
            if (m_bSwapped)

                for (int i = 0; i < m_intPointCount; i++)
                {
                    dPoint dTmpPoint = (dPoint) m_vobjData[i];
                    xCoord = (int) (dTmpPoint.YValue * dXScale);
                    yCoord = (int) (dTmpPoint.XValue * dYScale);
                    m_vobjPoints.Add(new System.Drawing.Point(xCoord, yCoord));
                }
            else
                for (int i = 0; i < m_intPointCount; i++)
                {
                    dPoint dTmpPoint = (dPoint) m_vobjData[i];
                    xCoord = (int) (dTmpPoint.XValue * dXScale);
                    yCoord = (int) (dTmpPoint.YValue * dYScale);
                    m_vobjPoints.Add(new System.Drawing.Point(xCoord, yCoord));
                }
            // The special point and the single-segment endpoints use the same mapping so that they
            // line up with the series; multi-segment highlights need nothing extra because they
            // read m_vobjPoints.
            if (m_bShowSplPt)
            {
                if (m_bSwapped)
                {
                    xCoord = (int) (m_objSplPt.YValue * dXScale);
                    yCoord = (int) (m_objSplPt.XValue * dYScale);
                }
                else
                {
                    xCoord = (int) (m_objSplPt.XValue * dXScale);
                    yCoord = (int) (m_objSplPt.YValue * dYScale);
                }
                m_objPt = new System.Drawing.Point(xCoord, yCoord);
            }

            if (m_bHighlightSeg)
            {
                if (m_bSwapped)
                {
                    xCoord = (int) (m_objHighlightPtU1.YValue * dXScale);
                    yCoord = (int) (m_objHighlightPtU1.XValue * dYScale);
                }
                else
                {
                    xCoord = (int) (m_objHighlightPtU1.XValue * dXScale);
                    yCoord = (int) (m_objHighlightPtU1.YValue * dYScale);
                }
                m_objHighlightPtP1 = new System.Drawing.Point(xCoord, yCoord);
                if (m_bSwapped)
                {
                    xCoord = (int) (m_objHighlightPtU2.YValue * dXScale);
                    yCoord = (int) (m_objHighlightPtU2.XValue * dYScale);
                }
                else
                {
                    xCoord = (int) (m_objHighlightPtU2.XValue * dXScale);
                    yCoord = (int) (m_objHighlightPtU2.YValue * dYScale);
                }
                m_objHighlightPtP2 = new System.Drawing.Point(xCoord, yCoord);
            }
        }

        /// <summary>
        /// Used for merged drawing: scales with XScale and YScale from the metrics and shifts the
        /// value axis so that ZeroAxisValue maps to pixel 0.
        /// </summary>
        private void convertData()
        {
            m_vobjPoints.Clear();
            // Fewer than two points leave m_vobjPoints empty and keep the earlier special and
            // highlight pixel positions.
            if (m_vobjData.Count == 0 || m_vobjData.Count == 1)
                return;
            int xCoord;
            int yCoord;

            if (m_bSwapped)
            {
                for (int i = 0; i < m_intPointCount; i++)
                {
                    dPoint dTmpPoint = (dPoint) m_vobjData[i];
                    xCoord = (int) (dTmpPoint.YValue * m_objGraphMetrics.XScale);
                    // When swapped, the shift applies to the horizontal pixel, which carries the Y
                    // value. For example, Y 5 with XScale 10 and ZeroAxisValue -2 gives 50 + 20 =
                    // 70; the product is truncated before the shift is added and truncated again
                    // after.
                    xCoord = (int) (xCoord + -1 * m_objGraphMetrics.ZeroAxisValue * m_objGraphMetrics.XScale);
                    yCoord = (int) (dTmpPoint.XValue * m_objGraphMetrics.YScale);
                    m_vobjPoints.Add(new System.Drawing.Point(xCoord, yCoord));
                }
                if (m_bShowSplPt)
                {
                    xCoord = (int) (m_objSplPt.YValue * m_objGraphMetrics.XScale);
                    xCoord = (int) (xCoord + -1 * m_objGraphMetrics.ZeroAxisValue * m_objGraphMetrics.XScale);
                    yCoord = (int) (m_objSplPt.XValue * m_objGraphMetrics.YScale);
                    m_objPt = new System.Drawing.Point(xCoord, yCoord);
                }
                if (m_bHighlightSeg)
                {
                    xCoord = (int) (m_objHighlightPtU1.YValue * m_objGraphMetrics.XScale);
                    xCoord = (int) (xCoord + -1 * m_objGraphMetrics.ZeroAxisValue * m_objGraphMetrics.XScale);
                    yCoord = (int) (m_objHighlightPtU1.XValue * m_objGraphMetrics.YScale);
                    m_objHighlightPtP1 = new System.Drawing.Point(xCoord, yCoord);
                    xCoord = (int) (m_objHighlightPtU2.YValue * m_objGraphMetrics.XScale);
                    xCoord = (int) (xCoord + -1 * m_objGraphMetrics.ZeroAxisValue * m_objGraphMetrics.XScale);
                    yCoord = (int) (m_objHighlightPtU2.XValue * m_objGraphMetrics.YScale);
                    m_objHighlightPtP2 = new System.Drawing.Point(xCoord, yCoord);
                }
            }
            else
            {
                for (int i = 0; i < m_intPointCount; i++)
                {
                    dPoint dTmpPoint = (dPoint) m_vobjData[i];
                    xCoord = (int) (dTmpPoint.XValue * m_objGraphMetrics.XScale);
                    yCoord = (int) (dTmpPoint.YValue * m_objGraphMetrics.YScale);
                    // When unswapped, the vertical pixel is shifted instead. For example, Y 5 with
                    // YScale 10 and ZeroAxisValue 2 gives 50 - 20 = 30, so a Y value of 2 lands at
                    // pixel 0, the graph's bottom edge.
                    yCoord = (int) (yCoord + -1 * m_objGraphMetrics.ZeroAxisValue * m_objGraphMetrics.YScale);
                    m_vobjPoints.Add(new System.Drawing.Point(xCoord, yCoord));
                }
                if (m_bShowSplPt)
                {
                    xCoord = (int) (m_objSplPt.XValue * m_objGraphMetrics.XScale);
                    yCoord = (int) (m_objSplPt.YValue * m_objGraphMetrics.YScale);
                    yCoord = (int) (yCoord + -1 * m_objGraphMetrics.ZeroAxisValue * m_objGraphMetrics.YScale);
                    m_objPt = new System.Drawing.Point(xCoord, yCoord);
                }
                if (m_bHighlightSeg)
                {
                    xCoord = (int) (m_objHighlightPtU1.XValue * m_objGraphMetrics.XScale);
                    yCoord = (int) (m_objHighlightPtU1.YValue * m_objGraphMetrics.YScale);
                    yCoord = (int) (yCoord + -1 * m_objGraphMetrics.ZeroAxisValue * m_objGraphMetrics.YScale);
                    m_objHighlightPtP1 = new System.Drawing.Point(xCoord, yCoord);
                    xCoord = (int) (m_objHighlightPtU2.XValue * m_objGraphMetrics.XScale);
                    yCoord = (int) (m_objHighlightPtU2.YValue * m_objGraphMetrics.YScale);
                    yCoord = (int) (yCoord + -1 * m_objGraphMetrics.ZeroAxisValue * m_objGraphMetrics.YScale);
                    m_objHighlightPtP2 = new System.Drawing.Point(xCoord, yCoord);
                }
            }
        }
    }
}
