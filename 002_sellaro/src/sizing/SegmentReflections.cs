namespace sellaro.sizing
{
	/// <summary>
	/// Reflection indices under the names an actuator reads them by: motion and load values of
	/// its linear input segments, torques of its rotary output segments.
	/// </summary>
	public class SegmentReflections
	{
		public const int INITIAL_VELOCITY = SegmentLinearReflections.INITIAL_VELOCITY;
		public const int FINAL_VELOCITY = SegmentLinearReflections.FINAL_VELOCITY;
		public const int ACCELERATION = SegmentLinearReflections.ACCELERATION;
		public const int DISPLACEMENT = SegmentLinearReflections.DISPLACEMENT;
		public const int LOADMASS = SegmentLinearReflections.TOTAL_MASS;
		public const int THRUST_FORCE = SegmentLinearReflections.TOTAL_THRUST;
		public const int LOAD_TORQUE = SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE;
		public const int PEAK_LOAD_TORQUE = SegmentRotaryReflections.LOAD_LOSS_TORQUE;
		public const int PEAK_LOAD_MASS_TORQUE = SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE;
		public const int RMS_LOAD_TORQUE = SegmentRotaryReflections.RMS_ACCELERATION_TORQUE;

		public enum PPARAMETERS
		{
			RMS_TOTAL_TORQUE = SegmentRotaryReflections.RMS_TOTAL_TORQUE,
			RUN_TORQUE = SegmentRotaryReflections.RUN_TORQUE
		}
	}
}
