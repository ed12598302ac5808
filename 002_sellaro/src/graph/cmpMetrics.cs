using System;

namespace sellaro.graph
{
	/// <summary>
	///  Determines the size and positon of each element within the graph based on the available size of the graph. 
	/// </summary>
	public class cmpMetrics
	{
		//Font Size
        private int m_intFontSize = 9;
		//Width available for plotting of graph
        private int m_intGraphWidth = 0;
		//Height available for plotting of graph
        private int m_intGraphHeight = 0;
		//Horizontal estimated space alloted for plotting of graph
        private int m_intXSpace = 0;
		//Vertical estimated space alloted for plotting of graph
        private int m_intYSpace = 0;
		//No of Horizontal grid lines
        private int m_intXGridCount = 0;
		//No of Vertical grid lines
        private int m_intYGridCount = 0;
		//Total Conatiner Width
        private int m_intContainerWidth = 0;
		//Total Container Height
        private int m_intContainerHeight = 0;
		//Total no. of plots
        private int m_intPlotCount = 0;
        //Gap between each Vertical grid lines
        private int m_intHSpace = 0;
		//Gap between each Horizontal grid lines
        private int m_intVSpace = 0;
		//Represents the magnitude of the graph after every grid spacing facetor
        private double m_dXScale = 0;
		//Represents the magnitude of the graph after every grid spacing facetor
        private double m_dYScale = 0;
		//Boolean to determine if its a merged graph
        private bool m_bMerge = false;
		//Zero axis value
        private double m_dZeroAxisValue = 0;
        //Space between 2 X grids
        private int m_intXGridSpace = 0;
        //Space between 2 Y grids
        private int m_intYGridSpace = 0;

        #region Properites
		public virtual int MetricsWidth
		{
			set
			{
				m_intContainerWidth = value;
			}
			
		}
		public virtual int MetricsHeight
		{
			set
			{
				m_intContainerHeight = value;
			}
		}
		public virtual int GraphWidth
		{
			get
			{
				return m_intGraphWidth;
			}
		}
		public virtual int GraphHeight
		{
			get
			{
				return m_intGraphHeight;
			}
			
		}
		public virtual int XSpace
		{
			get
			{
				return m_intXSpace;
			}
		}
		public virtual int YSpace
		{
			get
			{
				return m_intYSpace;
			}
		}
		public virtual int XGridCount
		{
			get
			{
				return m_intXGridCount;
			}
		}
        
        public virtual int YGridCount
        {

			get
			{
				return m_intYGridCount;
			}
        }

        public virtual int XGridSpace
        {
            get
            {
                return m_intXGridSpace;
            }
        }

        public virtual int YGridSpace
        {
            get
            {
                return m_intYGridSpace;
            }
        }

        public virtual int ContainerWidth
        {

			get
			{
				return m_intContainerWidth;
			}
        }

        public virtual int ContainerHeight
        {
			get
			{
				return m_intContainerHeight;
			}
        }

        public virtual int PlotCount
        {
			get
			{
				return m_intPlotCount;
			}
			set
			{
				m_intPlotCount = value;
			}
		}
        public virtual int HSpace
        {

			get
			{
				return m_intHSpace;
			}
        }

        public virtual int VSpace
        {

			get
			{
				return m_intVSpace;
			}
        }

        public virtual bool MergeStatus
        {

			get
			{
				return m_bMerge;
			}


			set
			{
				m_bMerge = value;
			}
        }

        public virtual double XScale
        {

			get
			{
				return m_dXScale;
			}
        }


        public virtual int FontSize
        {

			get
			{
				return m_intFontSize;
			}
        }


        public virtual double YScale
        {

			get
			{
				return m_dYScale;
			}
        }

		/// <summary>
		/// Each cmpMetrics instance keeps its own zero-axis value.
		/// </summary>
		public virtual double ZeroAxisValue
		{
			get
			{
				return m_dZeroAxisValue;
			}
			set
			{
				m_dZeroAxisValue = value;
			}
		}
		#endregion

		/// <summary>
		///  Convenience constructor. Takes in the avaliable size of the container (the graph) as input.
		/// </summary>
		public cmpMetrics(ref System.Drawing.Size objDim)
		{
			this.m_intContainerWidth = objDim.Width;
			this.m_intContainerHeight = objDim.Height;

		}
        /// <summary>
		/// Convenience constructor. Takes in the avaliable size of the container (the graph) as input. 
        /// </summary>
        /// <param name="intWidth"> the width available for the graph </param>
        /// <param name="intHeight"> the height available for the graph </param>
		public cmpMetrics(int intWidth, int intHeight)
		{
			this.m_intContainerWidth = intWidth;
			this.m_intContainerHeight = intHeight;

		}

		/// <summary>
		/// updates all the variables size, spacing and positions within the graph
		/// </summary>
		public virtual void updateMetrics()
		{
			// Ten percent of the width is used for the axis margin, with at least 50 px.
			m_intXSpace = m_intContainerWidth / 10;

			if (m_intXSpace < 50)
			{
				m_intXSpace = 50; //50
			}

			if (m_bMerge)
			{
				// A merged graph shares one axis, so only 1.5 margins are reserved. Otherwise each
				// plot gets its own axis margin, plus half a margin.
				m_intGraphWidth = (int) System.Math.Round(m_intContainerWidth - 1.5 * m_intXSpace);
			}
			else
			{
				m_intGraphWidth = (int) System.Math.Round(m_intContainerWidth - (m_intPlotCount + 0.5) * m_intXSpace);
			}

			// Four percent of the height is used for the margin, with at least 25 px; three
			// margins are taken away from the height.
			m_intYSpace = m_intContainerHeight / 25;

			if (m_intYSpace < 25)
			{
				m_intYSpace = 25; //25
			}

			m_intGraphHeight = m_intContainerHeight - 3 * m_intYSpace;

			int intContainerArea = m_intContainerWidth * m_intContainerHeight;

			// The font size steps up with the area; for example 400x300 = 120000 gives size 9. The
			// bounds at 160000 and 250000 are reached by the earlier branch first.
			if (intContainerArea < 40000)
			{
                m_intFontSize = 8;
			}
			else if (intContainerArea >= 40000 && intContainerArea <= 160000)
			{
				m_intFontSize = 9;
			}
			else if (intContainerArea >= 160000 && intContainerArea <= 250000)
			{
				m_intFontSize = 10;
			}
			
			if (intContainerArea > 250000)
			{
				m_intFontSize = 11;
			}

			// setGridLines must be called first, because a zero grid count divides by zero. The +1
			// rounds the spacing up; for example width 455 with 10 lines gives a spacing of 46,
			// and the width is recomputed as 460.
			m_intHSpace = m_intGraphWidth / m_intXGridCount + 1;
			m_intGraphWidth = m_intHSpace * m_intXGridCount;

			//gap between each horizontal gridlines
			m_intVSpace = m_intGraphHeight / m_intYGridCount + 1;
			// The height is rebuilt from the spacing so it is an exact multiple of it, and it can
			// slightly exceed the first estimate.
			m_intGraphHeight = m_intVSpace * m_intYGridCount;
		}


		public virtual void setGridLines(int intXCount, int intYCount)
		{
			m_intXGridCount = intXCount;
			m_intYGridCount = intYCount;		
			
		} 
      
     
        public virtual void setGridSpace(int intXGridSSpace, int intYGridSSpace)
        {
            m_intXGridSpace = intXGridSSpace;
            m_intYGridSpace = intYGridSSpace;
        }

        /// <summary>
		/// Sets the x and y scale of the graph.
		/// </summary>
        /// <param name="dXScale">x-axis scale</param>
        /// <param name="dYScale"> y-axis scale</param>
		public virtual void setScale(double dXScale, double dYScale)
		{
			m_dXScale = dXScale;
			m_dYScale = dYScale;

		}
	}
}
