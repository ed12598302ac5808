namespace sellaro.motionprofile
{
	/// <summary>
	/// The motion quantities whose units a profile keeps; 0 stands for none of them.
	/// </summary>
	public enum MotionSegmentConstants
	{
		initialVelocity = 1,
		finalVelocity,
		time,
		displacement,
		acceleration
	}
}
