namespace sellaro.mechanicalcomponent.Constant
{
	using sellaro.sizing;
	using sellaro.units;

	/// <summary>
	/// Parameter type of a component's sizing inputs.
	/// </summary>
	public enum PARAMETERTYPE
	{
		SizingInput = Parameter.FLOAT
	}

	/// <summary>
	/// Unit entities of a component's sizing inputs.
	/// </summary>
	public enum UNITTYPE
	{
		TypeLinear = UnitEntity.LINEAR_DISTANCE,
		TypeAngle = UnitEntity.ANGULAR_DISTANCE,
		TypeMass = UnitEntity.MASS,
		TypeInertia = UnitEntity.INERTIA,
		TypePercentageunit = UnitEntity.NO_UNIT
	}
}
