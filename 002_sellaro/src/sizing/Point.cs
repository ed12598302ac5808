namespace sellaro.sizing
{
	/// <summary>
	/// This is a representation of a point given coordinates in terms of
	/// X and Y values
	/// </summary>
	public class Point
	{
		/// <summary>
		///Objects representing the X coordinate of a given point 
		/// </summary>
		private float fltXCoord;
		
		/// <summary>
		/// Objects represening the Y coordinate of a given Point
		/// </summary>
		private float fltYCoord;
		
		/// <summary>
		/// This property holds the value of for the x-point
		/// </summary>
		public virtual float XValue
		{
			get
			{
				return fltXCoord;
			}
			
		}
		/// <summary>
		/// This property holds the value of the point on the Y-axis
		/// </summary>
		public virtual float YValue
		{
			get
			{
				return fltYCoord;
			}
			
		}
		
		/// <summary>
		/// Creates a point with both coordinates set to zero
		/// </summary>
		public Point()
		{
			fltXCoord = 0.0F;
			fltYCoord = 0.0F;
		}


		/// <summary>
		/// This method set the x & Y coordinates of the point
		/// </summary>
		/// <param name="fltX">X-Coordinate</param>
		/// <param name="fltY">Y-coordinate</param>
		public virtual void  setXYValues(float fltX, float fltY)
		{
			fltXCoord = fltX;
			fltYCoord = fltY;
		}
	}
}
