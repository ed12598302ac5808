using System;

namespace sellaro.mechanicalcomponent
{
	
	/// <summary> Class used to encapsulate a custom made gear reducer class. 
	/// Refer to component.Reducer for details on interface methods.
	/// </summary>
	public class UserDefinedGearBox : sellaro.sizing.MechanicalComponent, sellaro.sizing.Reducer
	{
		/// <summary> Gets the status of the parameters. Indicates whether all the required parameters
		/// necessary for the performance of the calculations have been specified.
		/// </summary>
		/// <returns>   Epecifies whether the parameters have been defined or not.
		/// true - indicates that all the required parameters have been specified.
		/// false - indicates that all the required parameters have not been specified or there is an error.
		/// </returns>
		override public bool Valid
		{
			get
			{
				// Both values must be above zero, because EFFICIENCY and REDUCTION_RATIO are
				// divisors in computeNonSegmentParameters and computeEfficiencyFactor.
				bool bIsValid = false;
				//checking for invalid efficiency and ratio
				bIsValid = getSIValue(EFFICIENCY) > 0 && getSIValue(REDUCTION_RATIO) > 0;
				return bIsValid;
			}
			
		}
		public const System.String COUP_INERTIA = "COUPLING_INERTIA";
		public const System.String EFFICIENCY = "EFFICIENCY";
		public const System.String GEARBOX_INERTIA = "GEARBOX_INERTIA";
		public const System.String REDUCTION_RATIO = "REDUCTION_RATIO";
		
		private System.String m_CurveType;
		
		// Reducer Efficiency Factor
		private float m_Efficiencyfactor;
		/// <summary>
		/// Set once per run by computeNonSegmentParameters. All per-segment methods rely on it
		/// being set first.
		/// </summary>
		private float m_ratioFactor;
		/// <summary>
		/// These fields carry state between per-segment calls, so the calls must run in the order
		/// computeReflections uses.
		/// </summary>
		private float m_AccTorque;
		private float m_fricTorque;
		private float m_graTorque;
		private float m_thrustTorque;
		private float m_AverageVelocity;
		private float m_Acceleration;
		private float m_TotalInertia;
		private float m_effInertia;
		
		/// <summary>Default constructor. </summary>
		public UserDefinedGearBox() : base()
		{
		}
		/// <summary> Gets the status of the definition of parameters needed for computation.
		/// </summary>
		/// <returns> 
		/// true  - if all the necessary parameters have been specified.
		/// </returns>
		public override bool isDefined()
		{
			return true;
		}
		/// <summary>Initializes calculations</summary>
		protected internal override void  initializeCalculations(int index)
		{
			// Peak and RMS acceleration torque read m_CurveType, so this must run first for each
			// segment.
			m_CurveType = m_inputReflections.items(index).CurveType;
		}
		/// <summary>Computes initial segment velocities for each segment. </summary>
		protected internal override float computeInitial_Velocity(int index)
		{
			float fltInitial_Velocity;
			float fltInputInitialVelocity = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.INITIAL_VELOCITY);
			fltInitial_Velocity = fltInputInitialVelocity / m_ratioFactor;
			return fltInitial_Velocity;
		}
		/// <summary>Computes the segment final velocities. </summary>
		protected internal override float computeFinal_Velocity(int index)
		{
			float fltFinal_Velocity;
			float fltInputFinalVelocity = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.FINAL_VELOCITY);
			fltFinal_Velocity = fltInputFinalVelocity / m_ratioFactor;
			return fltFinal_Velocity;
		}
		/// <summary> Computes the segment accelerations. </summary>
		protected internal override float computeAcceleration(int index)
		{
			float fltInputAcceleration = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.ACCELERATION);
			// Stored for computeEfficiencyFactor and the total-torque methods of the same segment.
			m_Acceleration = fltInputAcceleration / m_ratioFactor;
			return m_Acceleration;
		}
		/// <summary> Computes the segment displacements.  </summary>
		protected internal override float computeDisplacement(int index)
		{
			float fltInputDistance = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.DISPLACEMENT);
			float fltDistance = fltInputDistance / m_ratioFactor;
			return fltDistance;
		}
		/// <summary> Computes the segment average velocities. </summary>
		protected internal override float computeAverage_Velocity(int index)
		{
			float fltInputAverageVelocity = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.AVERAGE_VELOCITY);
			// Its sign sets the sign of friction and the direction of the efficiency factor.
			m_AverageVelocity = fltInputAverageVelocity / m_ratioFactor;
			return m_AverageVelocity;
		}
		/// <summary> Computes the segment Load Inertia. </summary>
		protected internal override float computeLoadInertia(int index)
		{
			// The reducer adds no load inertia of its own here.
			return 0;
		}
		/// <summary>Computes the segment total inertias. </summary>
		protected internal override float computeTotal_Inertia(int index)
		{
			float fltInputTotalInertia = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.TOTAL_INERTIA);
			// Dividing by (1/0.2)^2 = 25 reflects inertia by the ratio squared: with ratio 5, an
			// input of 50 becomes 2.
			float fltInputInertia = fltInputTotalInertia / (float) System.Math.Pow((double) (1 / m_ratioFactor),2);
			// m_effInertia excludes the coupling inertia, so m_AccTorque excludes it as well. The
			// total-torque methods add it back as (total - eff) * acceleration.
			m_effInertia = fltInputInertia + getSIValue(GEARBOX_INERTIA);
			m_TotalInertia = m_effInertia + getSIValue(COUP_INERTIA);
			return m_TotalInertia;
		}
		/// <summary> Computes the segment thrust torques. </summary>
		protected internal override float computeThrust_Torque(int index)
		{
			// This scales the field in place, so it must run exactly once per segment, after
			// computeEfficiencyFactor.
			m_thrustTorque = m_thrustTorque * m_Efficiencyfactor;
			return m_thrustTorque;
		}
		/// <summary> Computes the segment gravitational torques. </summary>
		protected internal override float computeGravitational_Torque(int index)
		{
			m_graTorque = m_graTorque * m_Efficiencyfactor;
			return m_graTorque;
		}
		/// <summary> Computes the segment friction torques. </summary>
		protected internal override float computeFriction_Torque(int index)
		{
			m_fricTorque = m_fricTorque * m_Efficiencyfactor;
			return m_fricTorque;
		}
		/// <summary> Computes the segment acceleration torques. </summary>
		protected internal override float computeAcceleration_Torque(int index)
		{
			return m_AccTorque;
		}
		/// <summary> Computes the segment peak acceleration torques. </summary>
		protected internal override float computePeak_Acceleration_Torque(int index)
		{
			float factor = 1;
			// A null curve type throws here. An unrecognized name keeps the factor at 1, the
			// linear case.
			if (m_CurveType.Equals("CURVE_LINEAR"))
			{
				factor = 1;
			}
			else if (m_CurveType.Equals("CURVE_S_1_4"))
			{
				//1.142857(SI & US)
				factor = 1.142857f;
			}
			else if (m_CurveType.Equals("CURVE_S_5_8"))
			{
				//1.454545(SI and US)
				factor = 1.454545f;
			}
			else if (m_CurveType.Equals("CURVE_S_FULL"))
			{
				//2(SI and US)
				factor = 2;
			}
			
			// For example, an S 5/8 curve with an acceleration torque of 10 gives a peak of about
			// 14.55.
			float fltPeakAccTorque = m_AccTorque * factor;
			return fltPeakAccTorque;
		}
		/// <summary> Computes the segment RMS acceleration torques. </summary>
		protected internal override float computeRMS_Acceleration_Torque(int index)
		{
			// Unknown curve names fall back to 1, the same as the linear case.
			float factor = 1;
			if (m_CurveType.Equals("CURVE_LINEAR"))
			{
				factor = 1;
			}
			else if (m_CurveType.Equals("CURVE_S_1_4"))
			{
				//1.043281(SI and US)
				factor = 1.043281f;
			}
			else if (m_CurveType.Equals("CURVE_S_5_8"))
			{
				//1.110927(SI and US)
				factor = 1.110927f;
			}
			else if (m_CurveType.Equals("CURVE_S_FULL"))
			{
				//1.154701(SI and US)
				factor = 1.154701f;
			}
			
			float fltRMSACCTorque = m_AccTorque * factor;
			return fltRMSACCTorque;
		}
		/// <summary> Computes the segment acceleration loss torques. </summary>
		protected internal override float computeAcceleration_Loss_Torque(int index)
		{
			float fltData = m_finalReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.ACCELERATION_TORQUE);
			float fltAccLossTorque = fltData * (m_Efficiencyfactor - 1);
			return fltAccLossTorque;
		}
		/// <summary> Computes the segment load loss torques. </summary>
		protected internal override float computeLoad_Loss_Torque(int index)
		{
			float fltInputLoadLossTorque = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.LOAD_LOSS_TORQUE);
			float fltinputTotalTorque = m_finalReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE);
			// m_ratioFactor multiplies the value by 1/ratio.
			float fltLoadLossTorque = fltInputLoadLossTorque * m_Efficiencyfactor * m_ratioFactor + fltinputTotalTorque;
			return fltLoadLossTorque;
		}
		/// <summary> Computes the segment peak total torque. </summary>
		protected internal override float computePeak_Total_Torque(int index)
		{
			float fltTotalRunTorque = m_finalReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.LOAD_LOSS_TORQUE);
			float fltAccTorque = m_finalReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE);
			// This is the coupling inertia times the acceleration, the part left out of
			// m_AccTorque.
			float fltData = (m_TotalInertia - m_effInertia) * m_Acceleration;
			float fltTotalTorquePeak = fltTotalRunTorque + m_thrustTorque + fltAccTorque + m_graTorque + fltData;
			return fltTotalTorquePeak;
		}
		/// <summary> Computes the segment RMS total torque. </summary>
		protected internal override float computeRMS_Total_Torque(int index)
		{
			float fltTotalRunTorque = m_finalReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.LOAD_LOSS_TORQUE);
			float fltRMSAccTorque = m_finalReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.RMS_ACCELERATION_TORQUE);
			float fltData = (m_TotalInertia - m_effInertia) * m_Acceleration;
			float fltTotalTorqueRMS = m_thrustTorque + fltTotalRunTorque + fltRMSAccTorque + m_graTorque + fltData;
			return fltTotalTorqueRMS;
		}
		/// <summary>Finalizes the calculations</summary>
		protected internal override void  finalizeCalculations(int index)
		{
			// The curve type is copied through unchanged so that later stages can use it.
			m_finalReflections.items(index).CurveType = m_inputReflections.items(index).CurveType;
		}
		
		/// <summary> Computes the reducer efficiency factor.  </summary>
		protected internal override void  computeEfficiencyFactor(int index)
		{
			// This must run after computeAcceleration, computeAverage_Velocity and
			// computeTotal_Inertia for the same index, because it reads the fields they set.
			m_thrustTorque = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.THRUST_TORQUE) * m_ratioFactor;
			m_graTorque = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.GRAVITATIONAL_TORQUE) * m_ratioFactor;
			m_fricTorque = m_inputReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.FRICTION_TORQUE) * m_ratioFactor;
			// Friction opposes motion, so its sign follows the average velocity, and it is zero at
			// standstill.
			if (m_AverageVelocity < 0)
			{
				//negative portion of the curve
				m_fricTorque = - 1.0f * m_fricTorque;
			}
			else if (m_AverageVelocity == 0)
			{
				m_fricTorque = 0.0f;
			}
			m_AccTorque = m_effInertia * m_Acceleration;
			float fltData = m_AccTorque + m_fricTorque + m_thrustTorque + m_graTorque;
			// A positive torque-times-velocity product means power flows into the load, so losses
			// raise the torque. A negative product means the load back-drives, so losses lower it.
			// A zero product applies no loss.
			if (fltData * m_AverageVelocity > 0)
			{
				m_Efficiencyfactor = (float) (100 / getSIValue(EFFICIENCY));
			}
			else if (fltData * m_AverageVelocity < 0)
			{
				m_Efficiencyfactor = (float) (getSIValue(EFFICIENCY) / 100);
			}
			else
			{
				m_Efficiencyfactor = 1;
			}
		}
		/// <summary> Computes the non segmented reflections.  </summary>
		protected internal override void  computeNonSegmentParameters()
		{
			// This value is replaced for each segment in computeEfficiencyFactor.
			m_Efficiencyfactor = (float) (100 / getSIValue(EFFICIENCY));
			// A ratio of 0 would give an infinite factor; Valid reports false in that case.
			m_ratioFactor = 1 / getSIValue(REDUCTION_RATIO);
			
		}
		
		/// <summary> Populate all the parameters related to this box using hashtable at indexed location</summary>
		protected internal override void  initializeParameters()
		{
			// Defaults: both inertias 0, efficiency 90 (a percentage), and ratio 1, so an
			// untouched reducer passes motion through unchanged apart from the efficiency.
			sellaro.sizing.Parameter objCouplingInertia = new sellaro.sizing.Parameter(COUP_INERTIA, sellaro.sizing.Parameter.FLOAT, "", 0, sellaro.units.UnitSelection.getDefaultUnitID((int) sellaro.units.UnitEntity.INERTIA), (int) sellaro.units.UnitEntity.INERTIA, false);
			
			sellaro.sizing.Parameter objEfficiency = new sellaro.sizing.Parameter(EFFICIENCY, sellaro.sizing.Parameter.FLOAT, "", 90, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.NO_UNIT), sellaro.units.UnitEntity.NO_UNIT, false);
			
			sellaro.sizing.Parameter objGearInertia = new sellaro.sizing.Parameter(GEARBOX_INERTIA, sellaro.sizing.Parameter.FLOAT, "", 0, sellaro.units.UnitSelection.getDefaultUnitID((int) sellaro.units.UnitEntity.INERTIA), (int) sellaro.units.UnitEntity.INERTIA, false);
			
			sellaro.sizing.Parameter objRedRatio = new sellaro.sizing.Parameter(REDUCTION_RATIO, sellaro.sizing.Parameter.FLOAT, "", 1, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.NO_UNIT), sellaro.units.UnitEntity.NO_UNIT, false);
			
			
			m_objHash[COUP_INERTIA] = objCouplingInertia;
			m_objHash[EFFICIENCY] = objEfficiency;
			m_objHash[GEARBOX_INERTIA] = objGearInertia;
			m_objHash[REDUCTION_RATIO] = objRedRatio;
			
			objCouplingInertia = null;
			objEfficiency = null;
			objGearInertia = null;
			objRedRatio = null;
		}
		
		/// <summary> peak thrust calc is not implemented.
		/// </summary>
		/// <exception cref=" sellaro.exception.DataException">method not implemented.  </exception>
		protected internal override float computePeak_Thrust_Torque(int index)
		{
            throw new sellaro.exception.DataException("Method is not implemented.");
		}
		/// <summary> RMS thrust calc is not implemented.
		/// </summary>
		/// <exception cref=" sellaro.exception.DataException">method not implemented.  </exception>
		protected internal override float computeRMS_Thrust_Torque(int index)
		{
            throw new sellaro.exception.DataException("Method is not implemented.");
		}
	}
}
