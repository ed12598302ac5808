using System;
namespace sellaro
{
	
	
	/// <summary>
	/// This class is used to define constants that cannot be added into the sellaro.motionProfile.MotionProfileConstants class
	/// </summary>
	public class constants
	{
		/// <summary>
		/// Single-precision constants, so results built on them carry float rounding.
		/// </summary>
		public const System.Single PI = 3.141593f;
		public const System.Single GRAVITY = 9.81f;
	}
}
