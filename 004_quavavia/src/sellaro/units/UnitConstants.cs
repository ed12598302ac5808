namespace sellaro.units
{
	using sellaro.sizing;

	/// <summary>
	/// Unit entities of the motion profile page's values.
	/// </summary>
	public class COMRPO_UNITS_CONSTANTS
	{
		public const int LINEAR_DISTANCE = UnitEntity.LINEAR_DISTANCE;
		public const int ANGULAR_DISTANCE = UnitEntity.ANGULAR_DISTANCE;
		public const int VELOCITY = UnitEntity.VELOCITY;
		public const int ANGULAVELOCITY = UnitEntity.ANGULAR_VELOCITY;
		public const int ACCELERATION = UnitEntity.ACCELERATION;
		public const int ANGULARACCELERATION = UnitEntity.ANGULAR_ACCELERATION;
		public const int TIME = UnitEntity.TIME;
		public const int LOAD = UnitEntity.MASS;
		public const int THRUST = UnitEntity.FORCE;
		public const int TORQUE = UnitEntity.TORQUE;
		public const int INERTIA = UnitEntity.INERTIA;
		public const int ANGULAR_DISTANCE_RATIO = UnitEntity.ROTARY_RATIO;
		public const int LINEAR_DISTANCE_RATIO = UnitEntity.LINEAR_RATIO;
	}

	/// <summary>
	/// Unit entity of values that have no unit.
	/// </summary>
	public class UnitType
	{
		public const int OTHER = UnitEntity.NO_UNIT;
	}

	/// <summary>
	/// Unit entities of the inertia page's and the feed roll's values.
	/// </summary>
	public enum UnitTypes
	{
		LENGTH_UNIT = UnitEntity.LINEAR_DISTANCE,
		MASS_UNIT = UnitEntity.MASS,
		INERTIA_UNIT = UnitEntity.INERTIA,
		DENSITY_UNIT = UnitEntity.DENSITY,
		TYPE_INT = UnitEntity.NO_UNIT,
		NOT_DEFINED = UnitEntity.NO_UNIT
	}

	/// <summary>
	/// Unit entities of actuator parameters and of exported profile values.
	/// </summary>
	public enum enumUnitType
	{
		LENGTH = UnitEntity.LINEAR_DISTANCE,
		ANGLE = UnitEntity.ANGULAR_DISTANCE,
		TIME = UnitEntity.TIME,
		MASS = UnitEntity.MASS,
		FORCE = UnitEntity.FORCE,
		REALPERCENTAGE = UnitEntity.NO_UNIT
	}

	/// <summary>
	/// Parameter type of actuator parameters.
	/// </summary>
	public enum enumParameterType
	{
		NUMERIC = Parameter.FLOAT
	}

	/// <summary>
	/// Parameter types of component and user-info parameters.
	/// </summary>
	public enum ParameterType
	{
		pSTRING = Parameter.STRING,
		pSINGLE = Parameter.FLOAT,
		MASS_TYPE = Parameter.FLOAT
	}
}
