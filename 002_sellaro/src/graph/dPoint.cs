/*
 * A plain mutable pair of X and Y doubles, both 0.0 when built with no arguments.
 */
namespace sellaro.graph
{
	public class dPoint
	{
		virtual public double XValue
		{
			get
			{
				return m_dXValue;
			}
			
			set
			{
				m_dXValue = value;
			}
			
		}
		virtual public double YValue
		{
			get
			{
				return m_dYValue;
			}
			
			set
			{
				m_dYValue = value;
			}
			
		}
		
		private double m_dXValue;
		private double m_dYValue;
		
		// Constructor
		public dPoint()
		{
			m_dXValue = 0.0;
			m_dYValue = 0.0;
		}
		
		public dPoint(double dXVal, double dYVal)
		{
			m_dXValue = dXVal;
			m_dYValue = dYVal;
		}
	}
}
