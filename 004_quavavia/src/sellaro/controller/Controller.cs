namespace sellaro.controller
{
	using sellaro.sizing;

	/// <summary>
	/// Holds the parameter type of component parameters shown on the general page.
	/// </summary>
	public class Controller
	{
		public enum eDataDisplayState
		{
			DISPLAY_GENERAL = Parameter.FLOAT
		}
	}
}
