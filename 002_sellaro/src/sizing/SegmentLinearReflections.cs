namespace sellaro.sizing {
	
	using System;
	using System.Collections;
	
	/// <summary> This class represents a segment in any Motion profile Curve. Each Curve profile
	/// is composed of a number of segments. Each profile has a baseline curve that
	/// represents the type of profile and which are included in the product DB
	/// Examples of segments include TriangleRight, TriangleIso, CenteredTriangleIso,
	/// Trapezoid, TrapezoidJerkRestricted, TrapezoidIsoT,SCurveIsoT,
	/// TrapezoidIsoD,SCurveIsoD,Dwell</summary>
	
	public class SegmentLinearReflections:Segment
	{
		public override string CurveType
		{
			get 
			{
				return m_strCurveType;
			}
			
			set 
			{
				m_strCurveType = value;
				return ;
			}
			
		}
		/// <summary> This is an abstract member function that has to be supported by
		/// the sub classes of segment and must return the type of segment being
		/// used.</summary>
		/// <param name="void">Result = int
		/// </param>
		public override int SegmentType
		{
			get 
			{
				return m_SegmentType;
			}
			
		}

		/// <summary> Velocity (Initial velocity of the segment).
		/// 
		/// This value could be labeled in the UI as "InitialVelocity"
		/// 
		/// </summary>
		public const int INITIAL_VELOCITY = 1;
		
		/// <summary> Velocity (Final Velocity of the segment)
		/// 
		/// This value could be labeled as "FinalVelocity"
		/// </summary>
		public const int FINAL_VELOCITY = 2;
		
		/// <summary> Acceleration (1 G can be maximum acceleration value &amp;
		/// 0.01 G can be minimum acceleration value).
		/// </summary>
		public const int ACCELERATION = 3;
		
		/// <summary> Travel Time taken in that particular segment will be the
		/// range.(Segment can have minimum time 0.02 sec &amp; maximum 1000 sec).
		/// </summary>
		public const int TIME = 4;
		
		/// <summary> Travel Length or Travel Distance taken in that
		/// particular segment will be the Range.(Segment can have
		/// minimum length 0.01 in &amp; maximum 1e6 in).
		/// </summary>
		public const int DISPLACEMENT = 5;

        public const int AVERAGE_VELOCITY = 6;
		
		/// <summary> This value will be inherited into each Segment from
		/// the CoreEstimate section and is uneditable at the segment
		/// level.The value defaults to the Total Mass specified in the
		/// first phase of the sizing.</summary>
		public const int TOTAL_MASS = 7;
		
		/// <summary> This value will be inherited into each Segment from
		/// the CoreEstimate section and is read only in CoreEstimate.
		/// The CoreEstimate allows for this value to be editable in
		/// the Motion level,so if the user changes the value here
		/// it should be propogated to all the segments in the Profile.
		/// 
		/// The Segment level editor in the plots allows this value to be
		/// changed but does not propogate the change to the CoreEstimate
		/// level.
		/// 
		/// </summary>
		public const int TOTAL_THRUST = 8;
		
		/// <summary> This value will be inherited into each segment of MotionProfile and
		/// is displayed as the Calculated Max value in CoreEstimate and is editable.</summary>
		public const int JERK_PERCENTAGE = 9;
		
		public const int PEAK_TOTAL_THRUST = 10;
		public const int RMS_TOTAL_THRUST = 11;
		
		/// <summary> This method is the constructor for the Segment class.</summary>
		/// <param name="void">Result = void
		/// </param>
		public SegmentLinearReflections():base()
		{
			// The segment type is fixed at 1 for linear segments.
			m_SegmentType = 1;
			// RMS_TOTAL_THRUST, which is 11, serves only as the initial capacity, matching the
			// number of constants defined here.
			m_objHash = Hashtable.Synchronized(new System.Collections.Hashtable(RMS_TOTAL_THRUST));
		}
		
		/// <summary> This method is used to return the value of a parameter in SI </summary>
		public override float getSIValue(int index)
		{
			int i = index;
			// An index that was never set gives null, and the unboxing cast then throws
			// NullReferenceException. A value boxed as a type other than float throws
			// InvalidCastException.
			float f = (System.Single) m_objHash[i];
			return f;
		}
		
		/// <summary> This method is used to set the value of a parameter in SI </summary>
		
		public override void  setSIValue(int index, float value)
		{
            int i = index;
            float f = value;
			// The index is boxed as an int key, so getSIValue must be called with the same int to
			// find the value.
			m_objHash[i] = f;
			return ;
		}
	}
}
