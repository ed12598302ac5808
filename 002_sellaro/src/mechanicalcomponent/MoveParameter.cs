namespace sellaro.mechanicalcomponent
{
	using sellaro.sizing;

	/// <summary>
	/// Indices of the motion and load values of a linear input segment.
	/// </summary>
	public enum MoveParameter
	{
		INITIAL_VELOCITY = SegmentLinearReflections.INITIAL_VELOCITY,
		FINAL_VELOCITY = SegmentLinearReflections.FINAL_VELOCITY,
		ACCELERATION = SegmentLinearReflections.ACCELERATION,
		DISPLACEMENT = SegmentLinearReflections.DISPLACEMENT,
		LOAD_INERTIA = SegmentLinearReflections.TOTAL_MASS,
		THRUST = SegmentLinearReflections.TOTAL_THRUST
	}

	/// <summary>
	/// Indices of the torques of a rotary output segment.
	/// </summary>
	public enum ForceModel
	{
		PEAK_ACCELERATION_TORQUE = SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE,
		RMS_ACCELERATION_TORQUE = SegmentRotaryReflections.RMS_ACCELERATION_TORQUE,
		ACCELERATION_LOSS_TORQUE = SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE,
		LOAD_LOSS_TORQUE = SegmentRotaryReflections.LOAD_LOSS_TORQUE
	}
}
