/*
 * Translates one motion segment's load-side values, read from the input reflections, into
 * drive-side values through a user-defined gear reduction and efficiency.
 * computeNonSegmentParameters sets the ratio factor (1 / REDUCTION_RATIO), which every per-segment
 * method divides velocities by and multiplies torques by, so it must run before them. Per segment,
 * computeAcceleration, computeAverage_Velocity and computeTotal_Inertia store results in fields
 * that computeEfficiencyFactor reads. computeEfficiencyFactor then loads the torque fields and
 * picks the efficiency factor that the torque methods apply.
 */
using System;

namespace quavavia.mechanicalcomponent
{
	
	using sellaro.exception;
	using DataException = sellaro.exception.DataException;
	using sellaro.mechanicalcomponent;
	using UserDefinedGearBox = sellaro.mechanicalcomponent.UserDefinedGearBox;
	using sellaro.sizing;
	using Parameter = sellaro.sizing.Parameter;

	public class MSUserDefinedGearBox:UserDefinedGearBox
	{
		/// <summary>
		/// Valid only when EFFICIENCY and REDUCTION_RATIO are both strictly positive. A zero ratio
		/// has no reciprocal ratio factor, and a zero efficiency makes 100 / EFFICIENCY infinite.
		/// </summary>
		public override bool Valid
		{
			get
			{
				bool flgValid = false;
				flgValid = getSIValue("EFFICIENCY") > 0.0f && getSIValue("REDUCTION_RATIO") > 0.0f;
				return flgValid;
			}
			
		}
		
		private string m_CurveType;
		/// <summary>
		/// Torque multiplier. It is 100 / EFFICIENCY when the drive supplies power, EFFICIENCY /
		/// 100 when power flows back, and 1 when torque times velocity is zero. For EFFICIENCY 90
		/// these are about 1.111, 0.9 and 1.
		/// </summary>
		private float m_Efficiencyfactor;
		/// <summary>
		/// Reciprocal of REDUCTION_RATIO. With a ratio of 5 it is 0.2, so a load velocity of 10
		/// becomes 10 / 0.2 = 50 at the drive, and a load torque of 10 becomes 10 * 0.2 = 2.
		/// </summary>
		private float m_ratioFactor;
		/// <summary>
		/// Drive-side acceleration torque, equal to effective inertia times drive acceleration. It
		/// is set in computeEfficiencyFactor and reused unchanged by the peak and RMS acceleration
		/// torque methods.
		/// </summary>
		private float m_AccTorque;
		private float m_fricTorque;
		/// <summary>
		/// These torque fields are first loaded, already scaled by the ratio factor, in
		/// computeEfficiencyFactor. Their compute methods then multiply them in place by the
		/// efficiency factor, so the total torque methods read whichever value was stored last.
		/// </summary>
		private float m_graTorque;
		private float m_thrustTorque;
		private float m_peakThrustTorque;
		private float m_rmsThrustTorque;
		private float m_AverageVelocity;
		private float m_Acceleration;
		/// <summary>
		/// m_effInertia is the reflected load inertia plus the gearbox inertia, and m_TotalInertia
		/// adds the coupling inertia, so their difference is exactly COUPLING_INERTIA.
		/// </summary>
		private float m_TotalInertia;
		private float m_effInertia;
		
		/// <summary>
		/// Jerk percentage divided by 200. It is stored by getJerkPercentage for the peak and RMS
		/// acceleration torque factors.
		/// </summary>
		private float fJp = 0;
		
		public MSUserDefinedGearBox():base()
		{
		} //MSUserDefinedGearBox
		
		public override bool isDefined()
		{
			return true;
		} //isDefined
		
		
		protected override void  initializeCalculations(int index)
		{
			m_CurveType = m_inputReflections.items(index).CurveType;
		} //initializeCalculations
		
		protected override float getJerkPercentage(int index)
		{
			// The jerk value is returned unchanged; only fJp feeds later formulas. For example, a
			// jerk of 50 gives fJp = 0.25.
			float jerk = m_inputReflections.items(index).getSIValue(9);
			fJp = jerk / 200.0f;
			return jerk;
		} //getJerkPercentage
		
		protected override float computeInitial_Velocity(int index)
		{
			float initialVelocity = m_inputReflections.items(index).getSIValue(1);
			// Dividing by the ratio factor multiplies by the reduction ratio, so for ratios above
			// 1 the drive turns faster than the load.
			float initialVelocityDrive = initialVelocity / m_ratioFactor;
			return initialVelocityDrive;
		} //computeInitial_Velocity
		
		protected override float computeFinal_Velocity(int index)
		{
			float finalVelocity = m_inputReflections.items(index).getSIValue(2);
			float finalVelocityDrive = finalVelocity / m_ratioFactor;
			return finalVelocityDrive;
		} //computeFinal_Velocity
		
		protected override float computeAcceleration(int index)
		{
			float acceleration = m_inputReflections.items(index).getSIValue(3);
			// Kept in a field as well as returned, because computeEfficiencyFactor and the total
			// torque methods need the drive acceleration.
			m_Acceleration = acceleration / m_ratioFactor;
			return m_Acceleration;
		} //computeAcceleration
		
		protected override float computeDisplacement(int index)
		{
			float displacement = m_inputReflections.items(index).getSIValue(5);
			float displacementDrive = displacement / m_ratioFactor;
			return displacementDrive;
		} //computeDisplacement
		
		protected override float computeAverage_Velocity(int index)
		{
			float averageVelocity = m_inputReflections.items(index).getSIValue(6);
			m_AverageVelocity = averageVelocity / m_ratioFactor;
			return m_AverageVelocity;
		} //computeAverage_Velocity
		
		protected override float computeLoadInertia(int index)
		{
			// No separate load inertia is reflected; the load's inertia enters through
			// computeTotal_Inertia.
			float loadInertiaDrive = 0.0f;
			return loadInertiaDrive;
		} //computeLoadInertia
		
		protected override float computeTotal_Inertia(int index)
		{
			float totalInertia = m_inputReflections.items(index).getSIValue(7);
			// Divides by (1 / ratio factor)^2, which is the ratio squared. A load inertia of 25
			// through a ratio of 5 becomes 25 / 25 = 1 at the drive.
			float InertiaEffDrive = totalInertia / (float) System.Math.Pow((double) (1.0f / m_ratioFactor), 2.0);
			m_effInertia = InertiaEffDrive + this.getSIValue("GEARBOX_INERTIA");
			m_TotalInertia = m_effInertia + this.getSIValue("COUPLING_INERTIA");
			return m_TotalInertia;
		} //computeTotal_Inertia
		
		protected override float computeThrust_Torque(int index)
		{
			m_thrustTorque *= m_Efficiencyfactor;
			return m_thrustTorque;
		} //computeThrust_Torque
		
		protected override float computePeak_Thrust_Torque(int index)
		{
			m_peakThrustTorque *= m_Efficiencyfactor;
			return m_peakThrustTorque;
		} //computePeak_Thrust_Torque
		
		protected override float computeRMS_Thrust_Torque(int index)
		{
			m_rmsThrustTorque *= m_Efficiencyfactor;
			return m_rmsThrustTorque;
		} //computeRMS_Thrust_Torque
		
		protected override float computeGravitational_Torque(int index)
		{
			m_graTorque *= m_Efficiencyfactor;
			return m_graTorque;
		} //computeGravitational_Torque
		
		protected override float computeFriction_Torque(int index)
		{
			m_fricTorque *= m_Efficiencyfactor;
			return m_fricTorque;
		} //computeFriction_Torque
		
		protected override float computeAcceleration_Torque(int index)
		{
			return m_AccTorque;
		} //computeAcceleration_Torque
		
		protected override float computePeak_Acceleration_Torque(int index)
		{
			// The factor is finite only while fJp is below 1. With fJp = 0.25 it is 1 / 0.75 ≈
			// 1.333.
			float jf = 1f / (1f - fJp);
			float peakAccTorqueDrive = m_AccTorque * jf;
			return peakAccTorqueDrive;
		} //computePeak_Acceleration_Torque
		
		protected override float computeRMS_Acceleration_Torque(int index)
		{
			// The peak factor scaled by sqrt((3 - 4·fJp) / 3). With fJp = 0.25 this gives 1.333 ×
			// sqrt(2/3) ≈ 1.089. The root stays real only for fJp up to 0.75.
			float jf = 1f / (1f - fJp) * (float) System.Math.Sqrt((double) ((3f - 4f * fJp) / 3f));
			float rmsAccTorqueDrive = m_AccTorque * jf;
			return rmsAccTorqueDrive;
		} //computeRMS_Acceleration_Torque
		
		protected override float computeAcceleration_Loss_Torque(int index)
		{
			float loadInertiaLoss = ((Reflections) m_finalReflections).items(index).getSIValue(12);
			// Keeps only the part of the factor beyond unity. A factor of 1.111 gives about 0.111
			// times the reflected loss, and a factor of 0.9 gives a negative value.
			float accLossTorqueDrive = loadInertiaLoss * (m_Efficiencyfactor - 1.0f);
			return accLossTorqueDrive;
		} //computeAcceleration_Loss_Torque
		
		protected override float computeLoad_Loss_Torque(int index)
		{
			float staticLossTorque = m_inputReflections.items(index).getSIValue(16);
			float unidirectionalLossTorque = ((Reflections) m_finalReflections).items(index).getSIValue(15);
			// The static loss from the input reflection goes through both ratio and efficiency,
			// while the unidirectional loss from the final reflection is added as it stands.
			float loadLossTorqueDrive = staticLossTorque * m_Efficiencyfactor * m_ratioFactor + unidirectionalLossTorque;
			return loadLossTorqueDrive;
		} //computeLoad_Loss_Torque
		
		protected override float computePeak_Total_Torque(int index)
		{
			float staticLossTorque = ((Reflections) m_finalReflections).items(index).getSIValue(16);
			float environmentTorque = ((Reflections) m_finalReflections).items(index).getSIValue(13);
			// Total minus effective inertia leaves the coupling inertia, so this term is the
			// torque that accelerates the coupling alone.
			float torqueDueToInertia = (m_TotalInertia - m_effInertia) * m_Acceleration;
			float peakTotalTorqueDrive = staticLossTorque + m_peakThrustTorque + environmentTorque + m_graTorque + torqueDueToInertia;
			return peakTotalTorqueDrive;
		} //computePeak_Total_Torque
		
		protected override float computeRMS_Total_Torque(int index)
		{
			float staticLossTorque = ((Reflections) m_finalReflections).items(index).getSIValue(16);
			float RMSEnvironmentTorque = ((Reflections) m_finalReflections).items(index).getSIValue(14);
			float torqueDueToInertia = (m_TotalInertia - m_effInertia) * m_Acceleration;
			float rmsTotalTorqueDrive = m_rmsThrustTorque + staticLossTorque + RMSEnvironmentTorque + m_graTorque + torqueDueToInertia;
			return rmsTotalTorqueDrive;
		} //computeRMS_Total_Torque
		
		protected override void  finalizeCalculations(int index)
		{
			((Reflections) m_finalReflections).items(index).CurveType = m_inputReflections.items(index).CurveType;
		} //finalizeCalculations
		
		protected override void  computeEfficiencyFactor(int index)
		{
			// Each torque read here is reduced by the ratio factor only; the efficiency factor is
			// applied afterwards by the separate compute methods.
			m_thrustTorque = m_inputReflections.items(index).getSIValue(8) * m_ratioFactor;
			m_peakThrustTorque = m_inputReflections.items(index).getSIValue(20) * m_ratioFactor;
			m_rmsThrustTorque = m_inputReflections.items(index).getSIValue(21) * m_ratioFactor;
			m_graTorque = m_inputReflections.items(index).getSIValue(10) * m_ratioFactor;
			m_fricTorque = m_inputReflections.items(index).getSIValue(11) * m_ratioFactor;
			
			// Makes friction follow the direction of motion: negative when average velocity is
			// negative, zero when the segment does not move, and left as read when velocity is
			// positive.
			if (m_AverageVelocity < 0)
			{
				m_fricTorque = - 1 * Math.Abs(m_fricTorque);
			}
			else if (m_AverageVelocity == 0)
			{
				m_fricTorque = 0;
			}
			
			// Reads m_effInertia and m_Acceleration, so computeTotal_Inertia and
			// computeAcceleration must already have run for this segment.
			m_AccTorque = m_effInertia * m_Acceleration;
			
			float rmsthrusttorque = m_AccTorque + m_fricTorque + m_rmsThrustTorque + m_graTorque;
			// The sign of summed torque times average velocity chooses the efficiency direction. A
			// positive product raises torques by 100 / EFFICIENCY, and a negative one lowers them
			// by EFFICIENCY / 100.
			if (rmsthrusttorque * m_AverageVelocity > 0)
			{
				m_Efficiencyfactor = 100.0f / this.getSIValue("EFFICIENCY");
			}
			else if (rmsthrusttorque * m_AverageVelocity < 0)
			{
				m_Efficiencyfactor = this.getSIValue("EFFICIENCY") / 100.0f;
			}
			else
			{
				m_Efficiencyfactor = 1;
			}
		} //computeEfficiencyFactor
		
		protected override void  computeNonSegmentParameters()
		{
			// Default factor for the power-supplying direction; computeEfficiencyFactor replaces
			// it for each segment.
			m_Efficiencyfactor = 100.0f / this.getSIValue("EFFICIENCY");
			// Checked before the division, so a zero ratio raises DataException instead of
			// producing an infinite factor.
			if (this.getSIValue("REDUCTION_RATIO") == 0)
				throw new sellaro.exception.DataException("Divide By Zero Error");
			m_ratioFactor = 1 / this.getSIValue("REDUCTION_RATIO");
		} //computeNonSegmentParameters
		
		
		protected override void  initializeParameters()
		{
			// Defaults are zero coupling and gearbox inertia, 90 percent efficiency and a 1:1
			// ratio. They are stored in m_objHash under the names that getSIValue is queried with.
			Parameter COUPLING_INERTIA = new Parameter("COUPLING_INERTIA", Parameter.TYPE_USERINPUT, "", 0.0f, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.INERTIA_ID), sellaro.units.UnitEntity.INERTIA_ID, false);
			Parameter EFFICIENCY = new Parameter("EFFICIENCY", Parameter.TYPE_USERINPUT, "", 90.0f, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.NON_ENTITY_ID), sellaro.units.UnitEntity.NON_ENTITY_ID, false);
			Parameter GEARBOX_INERTIA = new Parameter("GEARBOX_INERTIA", Parameter.TYPE_USERINPUT, "", 0.0f, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.INERTIA_ID), sellaro.units.UnitEntity.INERTIA_ID, false);
			Parameter REDUCTION_RATIO = new Parameter("REDUCTION_RATIO", Parameter.TYPE_USERINPUT, "", 1.0f, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.NON_ENTITY_ID), sellaro.units.UnitEntity.NON_ENTITY_ID, false);
			m_objHash["COUPLING_INERTIA"] = COUPLING_INERTIA;
			m_objHash["EFFICIENCY"] = EFFICIENCY;
			m_objHash["GEARBOX_INERTIA"] = GEARBOX_INERTIA;
			m_objHash["REDUCTION_RATIO"] = REDUCTION_RATIO;
			COUPLING_INERTIA = null;
			EFFICIENCY = null;
			GEARBOX_INERTIA = null;
			REDUCTION_RATIO = null;
		} //initializeParameters
	} //MSUserDefinedGearBox
} //namespace quavavia.mechanicalcomponent
