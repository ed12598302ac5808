namespace sellaro.graph
{
	/// <summary>
	/// These procedures are utilities used by the various graphing procedures
	/// in this package.
	/// </summary>
	public class GraphUtil
	{
		public GraphUtil()
		{
		}

		public static string makeDisplayString(double num)
		{
			return num.ToString("g4");
		}
	}
}
