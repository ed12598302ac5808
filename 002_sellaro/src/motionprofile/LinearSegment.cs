using System;

namespace sellaro.motionprofile
{
	/// <summary>
	/// LinearSegment.
	/// </summary>
	public class LinearSegment : MotionSegment
	{
		//		 Constructor
		/// <summary>
		/// LinearSegment constrctor creates a initializes the defalult values to fields of motion segment
		/// Linear motion segment.
		/// </summary>
		public LinearSegment() : base()
		{
			// The motion type is set before initialize, so that code running during initialization
			// already sees this segment as linear.
			m_strMotionType = LINEARPROFILE;
			initialize();
		}

		/// <summary>
		///	 initialize method creates all the default segment input and output fields.
		/// </summary>
		protected internal override void  initialize()
		{
			// The base fields are created first, and the linear-specific parameters below are
			// added to the same collection.
			base.initialize();
            
			// initialize 

			sellaro.sizing.Parameter param_INITIAL_VELOCITY  =   new sellaro.sizing.Parameter(INITIAL_VELOCITY, sellaro.sizing.Parameter.INPUT, "", (float) 0,sellaro.units.UnitSelection.getDefaultUnitID(3),3,false);
			sellaro.sizing.Parameter param_FINAL_VELOCITY	=   new sellaro.sizing.Parameter( FINAL_VELOCITY,	sellaro.sizing.Parameter.INPUT, "", (float)0,sellaro.units.UnitSelection.getDefaultUnitID(3),3,false);
			sellaro.sizing.Parameter param_TIME			 	=   new sellaro.sizing.Parameter( TIME,				sellaro.sizing.Parameter.INPUT, "", (float)0,sellaro.units.UnitSelection.getDefaultUnitID(7),7,false);
			sellaro.sizing.Parameter param_DISPLACEMENT	    =   new sellaro.sizing.Parameter( DISPLACEMENT,		sellaro.sizing.Parameter.INPUT, "", (float) 0,sellaro.units.UnitSelection.getDefaultUnitID(1),1,false);
			sellaro.sizing.Parameter param_ACCELERATION	    =   new sellaro.sizing.Parameter( ACCELERATION,		sellaro.sizing.Parameter.INPUT, "", (float)0,sellaro.units.UnitSelection.getDefaultUnitID(5),5,false);
			// All inputs default to zero, so a new segment describes no motion until values are
			// entered.
			sellaro.sizing.Parameter param_JERK_PERCENTAGE	=   new sellaro.sizing.Parameter( JERK_PERCENTAGE,	sellaro.sizing.Parameter.INPUT, "", (float)0,sellaro.units.UnitSelection.getDefaultUnitID(999),999,false);

			// Set all the fields in the common motion profile object.
			
			setParameter( INITIAL_VELOCITY, param_INITIAL_VELOCITY	 );
			setParameter(  FINAL_VELOCITY,	param_FINAL_VELOCITY	 );
			setParameter(  TIME,			param_TIME				 );
			setParameter(  DISPLACEMENT,	param_DISPLACEMENT		 );
			setParameter(  ACCELERATION,	param_ACCELERATION		 );
			setParameter(  JERK_PERCENTAGE, param_JERK_PERCENTAGE	 );
            
			param_INITIAL_VELOCITY  = null;
			param_FINAL_VELOCITY	= null;
			param_TIME			    = null;
			param_DISPLACEMENT	    = null;
			param_ACCELERATION	    = null;
			param_JERK_PERCENTAGE	= null;
		}

		public override System.Object Clone()
		{
			// Clone returns null, so callers that copy segments must handle a null result.
			return null;
		}    
	}
}
