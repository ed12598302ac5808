namespace sellaro.sizinginterfaces
{
	using sellaro.sizing;

	/// <summary>
	/// Reflection indices of a conveyor: motion and load values of its linear input segments,
	/// torques of its rotary output segments.
	/// </summary>
	public enum Reflection
	{
		INITIAL_VELOCITY_INDEX = SegmentLinearReflections.INITIAL_VELOCITY,
		FINAL_VELOCITY_INDEX = SegmentLinearReflections.FINAL_VELOCITY,
		ACCELERATION_INDEX = SegmentLinearReflections.ACCELERATION,
		DISPLACEMENT_INDEX = SegmentLinearReflections.DISPLACEMENT,
		JERK_PERCENTAGE_INDEX = SegmentLinearReflections.JERK_PERCENTAGE,
		LOAD_MASS_INDEX = SegmentLinearReflections.TOTAL_MASS,
		// The thrust forces of the input segments, turned into torques by the driver radius.
		EFFICIENCY_FACTOR_INDEX = SegmentLinearReflections.TOTAL_THRUST,
		PEAK_EFFICIENCY_FACTOR_INDEX = SegmentLinearReflections.PEAK_TOTAL_THRUST,
		RMS_EFFICIENCY_FACTOR_INDEX = SegmentLinearReflections.RMS_TOTAL_THRUST,
		// Read from the output segment while its load loss is being computed; the friction
		// torque is added to it there, so this is the acceleration loss already stored.
		FRICTION_TORQUE_INDEX = SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE,
		LOAD_LOSS_TORQUE_INDEX = SegmentRotaryReflections.LOAD_LOSS_TORQUE,
		// The peak total adds this to the peak thrust and its own gravitational torque, and the
		// RMS total adds the next one to the RMS thrust: the peak and RMS acceleration torques.
		GRAVITATIONAL_TORQUE_INDEX = SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE,
		ACCELERATION_LOSS_TORQUE_INDEX = SegmentRotaryReflections.RMS_ACCELERATION_TORQUE
	}
}
