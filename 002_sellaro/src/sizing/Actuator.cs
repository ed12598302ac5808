namespace sellaro.sizing
{
	/// <summary>
	/// Marks a mechanical component that turns the motor's rotation into the load's motion.
	/// </summary>
	public interface Actuator
	{
	}
}
