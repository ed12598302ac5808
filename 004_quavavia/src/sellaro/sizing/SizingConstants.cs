namespace sellaro.sizing
{
	/// <summary>
	/// Reflection indices of the rotary segments that reach the motor, under the names the
	/// motor and drive selection reads them by.
	/// </summary>
	public class ReflectionParameters
	{
		public enum ALLPARAMS
		{
			// The RMS speed of a segment starts from POSVELOCITY and ramps with PEAKACCELERATION.
			POSVELOCITY = SegmentRotaryReflections.INITIAL_VELOCITY,
			NEGVELOCITY = SegmentRotaryReflections.FINAL_VELOCITY,
			PEAKACCELERATION = SegmentRotaryReflections.ACCELERATION,
			TOTALCYCLETIME = SegmentRotaryReflections.TIME,
			REFLECTIONINERTIA = SegmentRotaryReflections.TOTAL_INERTIA,
			// Read as a jerk percentage and divided by 200.
			OSPLUSUCOVER200 = SegmentRotaryReflections.JERK_PERCENTAGE,
			PEAKEXTERNALTORQUE = SegmentRotaryReflections.PEAK_TOTAL_TORQUE,
			RMSEXTERNALTORQUE = SegmentRotaryReflections.RMS_TOTAL_TORQUE
		}
	}

	/// <summary>
	/// Reflection indices of an actuator: motion and load values of its linear input segments,
	/// torques of its rotary output segments.
	/// </summary>
	public class enumTags
	{
		public enum TagIDs
		{
			INITIAL_VELOCITY = SegmentLinearReflections.INITIAL_VELOCITY,
			FINAL_VELOCITY = SegmentLinearReflections.FINAL_VELOCITY,
			ACCELERATION = SegmentLinearReflections.ACCELERATION,
			DISPLACEMENT = SegmentLinearReflections.DISPLACEMENT,
			JERK = SegmentLinearReflections.JERK_PERCENTAGE,
			PAYLOAD_MASS = SegmentLinearReflections.TOTAL_MASS,
			THRUST_FORCE = SegmentLinearReflections.TOTAL_THRUST,
			PEAK_THRUST_FORCE = SegmentLinearReflections.PEAK_TOTAL_THRUST,
			RMS_THRUST_FORCE = SegmentLinearReflections.RMS_TOTAL_THRUST,
			PEAK_ACCELERATION_TORQUE = SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE,
			RMS_ACCELERATION_TORQUE = SegmentRotaryReflections.RMS_ACCELERATION_TORQUE,
			ACCELERATION_LOSS_TORQUE = SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE,
			LOAD_LOSS_TORQUE = SegmentRotaryReflections.LOAD_LOSS_TORQUE
		}
	}

	/// <summary>
	/// Ids of the records a sizing factory loads; the other callers pass the user preferences
	/// as 1.
	/// </summary>
	public enum StringFactoryDefaults
	{
		ENT_USER_PREFERENCES = 1
	}
}
