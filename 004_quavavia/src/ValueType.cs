namespace quavavia
{
	using sellaro.units;

	/// <summary>
	/// Unit entities of conveyor and quick search values. It sits in the namespace that
	/// encloses its users, so that the name is found before System.ValueType.
	/// </summary>
	public enum ValueType
	{
		ANGULAR_VELOCITY_UNIT_ID = UnitEntity.ANGULAR_VELOCITY,
		MASS_UNIT_ID = UnitEntity.MASS,
		TORQUE_UNIT_ID = UnitEntity.TORQUE,
		INERTIA_UNIT_ID = UnitEntity.INERTIA
	}
}
