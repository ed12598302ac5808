namespace sellaro.motionprofile
{
	/// <summary>
	/// <code>MotionSegmentValidator_Fields</code> holds the calculation status values
	/// exchanged between the motion segments.
	/// </summary>
	public struct MotionSegmentValidator_Fields
	{
		/// <summary>
		/// <code>STATUS_CONTINUE_CALCULATION</code> is a static variable used to denote that 
		///  the calculations from the previous motion segment must be continued in this segment.
		/// </summary>
		public static readonly int STATUS_CONTINUE_CALCULATION = 5;
		/// <summary>
		/// <code>STATUS_ABORT_CALCULATION</code> is a static variable used to denote that
		/// the motion segment calculations have been aborted due to various reasons.
		/// </summary>
		public static readonly int STATUS_ABORT_CALCULATION = 6;
		/// <summary>
		/// <code>STATUS_CALCULATION_ERROR</code> is a static variable used to denote that 
		/// the motion segment calculations have been aborted due to an operational error.
		/// </summary>
		public static readonly int STATUS_CALCULATION_ERROR = 7;
		/// <summary>
		/// <code>STATUS_CALCULATION_SUCCESS</code> is a static variable used to denote that
		///  the motion segment calculation was successfully completed.
		/// </summary>
		public static readonly int STATUS_CALCULATION_SUCCESS = 8;
	}
}
