using System;
using sellaro.motionprofile;
using sellaro.exception;

namespace sellaro.sizing
{
	/// <summary>
	/// Summary description for SegmentRotaryReflection.
	/// </summary>
	public class SegmentRotaryReflections : Segment 
	{		
		
		public const int INITIAL_VELOCITY	= 1;
		public const int FINAL_VELOCITY    = 2;
		public const int ACCELERATION      = 3;
		public const int TIME              = 4;
		public const int DISPLACEMENT      = 5;
		public const int AVERAGE_VELOCITY  = 6;
		public const int TOTAL_INERTIA     = 7;
		public const int THRUST_TORQUE     = 8;
		public const int JERK_PERCENTAGE   = 9;
		public const int GRAVITATIONAL_TORQUE = 10;
		public const int FRICTION_TORQUE = 11;
		public const int ACCELERATION_TORQUE = 12;
		public const int PEAK_ACCELERATION_TORQUE = 13;
		public const int RMS_ACCELERATION_TORQUE = 14;
		public const int ACCELERATION_LOSS_TORQUE = 15;
		public const int LOAD_LOSS_TORQUE = 16;
		public const int PEAK_TOTAL_TORQUE = 17;
		public const int RMS_TOTAL_TORQUE = 18;
		public const int RUN_TORQUE = 19;
		public const int PEAK_THRUST_TORQUE = 20;
		public const int RMS_THRUST_TORQUE = 21;
		
        /// <summary>
        /// Method : SegmentRotaryReflections
        /// Description : Function defining the constructor of the SegmentRotaryReflection Class.
        /// Parameters	: None
        /// Return Value	: None
        /// </summary>
        public SegmentRotaryReflections()
            : base()
        {
            m_SegmentType = SEGMENT_ROTARY;
            // The initial capacity is the highest index constant, 21, so there is one slot for
            // each reflection key.
            m_objHash = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable(RMS_THRUST_TORQUE));
        }
		
		
        /// <summary>
        /// Method : getSIValue
        /// Description : Function defined to get the value in SI for the Rotary Segment Reflections.
        /// Parameters : 
        ///				index : index of the Hashtable accessed.
        /// Return Value : the value in SI stored in the Reflection Collection.
        /// 
        /// </summary>
        /// <param name="index">int</param>
        public override float getSIValue(int index)
        {
            int param_index = index;
            // This unboxes a float directly, so an index that was never set gives null and the
            // cast throws.
            float var_value = (float)m_objHash[param_index];
            return (float)var_value;
        }
		
        public override void setSIValue(int index, float value)
        {
            int param_index = index;
            // The value is stored boxed as a float, which is the type the getter unboxes.
            float var_value = (float)value;
            m_objHash[param_index] = var_value;
        }
		
		
		/// <summary>
		/// This function changes the curve type associated with the Segment
		/// </summary>
		/// <param name="param_CurveType"> 
		/// </param>
		/// <returns>
		/// no return value
		/// </returns>	
        public override System.String CurveType	// method exposing Curve Type
		{
			set
			{
				m_strCurveType = value;
			}
			
            get
            {
                return (String)m_strCurveType;
            }

        }
		
		
		/// <summary>
		/// Function that returns the Segment Type, "SEGMENT_ROTARY"
		/// </summary>
		/// <returns>int denoting the Segmemt Type
		/// </returns>
        public override int SegmentType
        {
            
            get
            {
                return m_SegmentType;
            }
        }		
	}
}
