namespace sellaro.units.Implementation
{
	using sellaro.sizing;

	/// <summary>
	/// Unit entities of a reducer's parameters.
	/// </summary>
	public enum ParameterGroup
	{
		Length = UnitEntity.LINEAR_DISTANCE,
		Weight = UnitEntity.MASS,
		Inertia = UnitEntity.INERTIA,
		No = UnitEntity.NO_UNIT
	}

	/// <summary>
	/// Reflection indices of a reducer's rotary segments: the motion values of its input
	/// segments and the torques it reads back from its own output segments.
	/// </summary>
	public enum ReflectionType
	{
		InitialVelocity = SegmentRotaryReflections.INITIAL_VELOCITY,
		FinalVelocity = SegmentRotaryReflections.FINAL_VELOCITY,
		Acceleration = SegmentRotaryReflections.ACCELERATION,
		Displacement = SegmentRotaryReflections.DISPLACEMENT,
		AverageVelocity = SegmentRotaryReflections.AVERAGE_VELOCITY,
		Total_Inertia = SegmentRotaryReflections.TOTAL_INERTIA,
		// Read from the output segment while its load loss is being computed: the stage's own
		// loss already stored there is the acceleration loss.
		Load_Loss_Torque = SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE,
		// The peak total torque sums this with the peak thrust, as the RMS total sums the RMS
		// acceleration torque with the RMS thrust.
		AccelerationLoss_Torque = SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE,
		RMS_Acceleration_Torque = SegmentRotaryReflections.RMS_ACCELERATION_TORQUE
	}

	/// <summary>
	/// Reflection indices of the load values a reducer takes from its input segments.
	/// </summary>
	public enum MsReflectionType
	{
		Jerk = SegmentRotaryReflections.JERK_PERCENTAGE,
		Thrust_Torque = SegmentRotaryReflections.THRUST_TORQUE,
		Peak_Thrust_Torque = SegmentRotaryReflections.PEAK_THRUST_TORQUE,
		RMS_Thrust_Torque = SegmentRotaryReflections.RMS_THRUST_TORQUE,
		Gravitational_Torque = SegmentRotaryReflections.GRAVITATIONAL_TORQUE,
		Friction_Torque = SegmentRotaryReflections.FRICTION_TORQUE,
		Load_Loss_Torque = SegmentRotaryReflections.LOAD_LOSS_TORQUE
	}
}
