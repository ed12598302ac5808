namespace sellaro.motionprofile
{
	/// <summary>
	/// Status codes used when validating an indexing motion profile.
	/// </summary>
	public struct IndexingProfileValidator_Fields
	{
		public static readonly int STATUS_CONTINUE_OPERATION = 9;
		public static readonly int STATUS_ABORT_OPERATION = 10;
		public static readonly int STATUS_OPERATION_FAILURE = 11;
		public static readonly int STATUS_OPERATION_SUCCESS = 12;
	}
}
