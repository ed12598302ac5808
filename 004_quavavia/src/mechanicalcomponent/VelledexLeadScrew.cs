/*
 * Extends the lead screw with a preload force parameter, registered after the base parameters. It
 * also adds a virtual step that subclasses can override to the base non-segment computation.
 */
using sellaro.controller;
using sellaro.exception;
using sellaro.mechanicalcomponent;
using sellaro.sizing;
using sellaro.units;
using quavavia.shunt;

namespace quavavia.mechanicalcomponent
{	
	public class VelledexLeadScrew : LeadScrew
	{
		public const string PRELOAD_FORCE = "PRELOAD_FORCE";

		public VelledexLeadScrew()
		{
		}

		protected virtual void computePL_Torque()
		{
			float fltPLTorque = getSIValue("PL_TORQUE");
		}

		protected override void computeNonSegmentParameters()
		{
			// Base parameters are computed before the preload torque step runs.
			base.computeNonSegmentParameters();
			computePL_Torque();
		}

		protected override void initializeParameters()
		{
			base.initializeParameters();
			// Default 0 in force units.
			Parameter fltPreloadForce = new Parameter(PRELOAD_FORCE, (int)Controller.eDataDisplayState.DISPLAY_GENERAL,"",0, UnitSelection.getDefaultUnitID(UnitSelection.IDENITY_FORCE),(int)UnitSelection.IDENITY_FORCE, false );
			
			m_objHash[PRELOAD_FORCE] = fltPreloadForce;
			fltPreloadForce = null;
		}
	}
}
