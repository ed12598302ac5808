namespace sellaro.data
{
	/// <summary>
	/// Parameter type codes under their data-layer names.
	/// </summary>
	public class IDataConstants
	{
		public const int STRING = sellaro.sizing.Parameter.STRING;
		public const int TEXT = sellaro.sizing.Parameter.STRING;
	}
}
