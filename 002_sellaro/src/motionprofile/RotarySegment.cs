/*
 * Builds a MotionSegment whose profile type is ROTARYPROFILE. It adds initial and final velocity,
 * time, displacement, acceleration and jerk to the parameter table, each with its unit entity's
 * default unit. The base parameter lookups and calculate need these entries.
 */
using sellaro.units ;
using sellaro.exception;
using sellaro.sizing ;

namespace sellaro.motionprofile
{
	/// <summary>
	/// Summary description for RotarySegment.
	/// </summary>
	public class RotarySegment : MotionSegment
	{
		/// <summary>
		///Constructor for RotarySegment. It initializes the class.
		/// </summary>
		public RotarySegment()
		{
			m_strMotionType=ROTARYPROFILE ;
			// The base constructor has already reached this override through its virtual call.
			// This second run replaces each entry by key with a fresh parameter.
			initialize();
		}
		protected internal override void initialize()
		{
			base.initialize();
			Parameter objInitialVel = new Parameter (INITIAL_VELOCITY, 2, "",0,UnitSelection.getDefaultUnitID(4),4, false);
			Parameter objFinalVel = new Parameter (FINAL_VELOCITY, 2, "", 0,UnitSelection.getDefaultUnitID(4),4,false);
			Parameter objTime = new Parameter (TIME, 2, "",0,UnitSelection.getDefaultUnitID(7),7,false);
			Parameter objDisplacement = new Parameter (DISPLACEMENT, 2, "",0,UnitSelection.getDefaultUnitID(2), 2,false);
			Parameter objAcceleration = new Parameter (ACCELERATION, 2, "",0,UnitSelection.getDefaultUnitID(6),6, false);
			Parameter objJerk = new Parameter(JERK_PERCENTAGE,2,"",0,UnitSelection.getDefaultUnitID(999),999,false);
			setParameter(INITIAL_VELOCITY, objInitialVel) ;
			setParameter(FINAL_VELOCITY, objFinalVel);
			setParameter(TIME, objTime);
			setParameter(DISPLACEMENT, objDisplacement);
			setParameter(ACCELERATION, objAcceleration);
			// This replaces the jerk entry that base.initialize stored with one built the same
			// way.
			setParameter(JERK_PERCENTAGE , objJerk);

			objInitialVel = null;
			objFinalVel = null;
			objTime = null;
			objDisplacement = null;
			objAcceleration = null;
			objJerk = null;
		}
		public override object Clone()
		{
			return null ;
		}
	}
}
