namespace sellaro.sizing
{
	using System;
	using System.Collections;
	
	/// <summary>
	/// Base class for motion segments. Attributes are read and written in SI units by integer
	/// index; the curve type is one of the CURVE_ constants.
	/// </summary>
	public abstract class Segment
	{
		public const System.String CURVE_LINEAR = "CURVE_LINEAR";
		public const System.String CURVE_S_FULL = "CURVE_S_FULL";
		public const System.String CURVE_S_5_8 = "CURVE_S_5_8";
		public const System.String CURVE_S_1_4 = "CURVE_S_1_4";
		public const System.String JERK_PERCENTAGE = "JERK_PERCENTAGE";
		public const int SEGMENT_ROTARY = 2;
		
		
		public abstract System.String CurveType
		{
			get;
			
			set;
			
		}
		protected internal int m_SegmentType;
		
		public abstract int SegmentType
		{
			get;
			
		}
		protected internal Hashtable m_objHash;
		protected internal System.String m_strCurveType;
		
		/// Get Function that returns the value of an attribute. This value is always returned in SI units.
		public abstract float getSIValue(int index);
		
		/// Set Function that sets the value of an attribute. This value is always assumed to be in SI units.
		public abstract void  setSIValue(int index, float value);
		
		public Segment()
		{
		}
	}
}
