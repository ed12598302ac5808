namespace sellaro.sizing
{
	/// <summary>
	/// Marks a mechanical component that changes speed and torque between motor and load.
	/// </summary>
	public interface Reducer
	{
	}
}
