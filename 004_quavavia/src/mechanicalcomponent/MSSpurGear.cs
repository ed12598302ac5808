/*
 * Reflects one segment's motion and torque values through a spur gear pair from an input
 * reflection set into a final one. Velocities, acceleration and displacement are multiplied by the
 * tooth ratio, while torques are divided by it and inertias by its square.
 * computeNonSegmentParameters must run first, because every per-segment method uses m_ratioFactor
 * and m_GearInertia. Per segment, the fields set by computeAverage_Velocity, computeAcceleration,
 * computeTotal_Inertia and getJerkPercentage feed computeEfficiencyFactor and the torque methods.
 * The total-torque methods also read values already written to m_finalReflections for the same
 * index.
 */
using System;
using sellaro.controller;
using sellaro.exception;
using sellaro.mechanicalcomponent;
using sellaro.sizing;
using sellaro.units;

namespace quavavia.mechanicalcomponent
{
	public class MSSpurGear : SpurGear
	{
		private string m_CurveType;
		/// <summary>
		/// Driven teeth divided by driver teeth; with 60 driven and 20 driver teeth it is 3.
		/// </summary>
		private float m_ratioFactor;
		/// <summary>
		/// Set per segment to 100/EFFICIENCY, EFFICIENCY/100 or 1, depending on the sign of torque
		/// times velocity; at 90 these give about 1.111, 0.9 or 1.
		/// </summary>
		private float m_EfficiencyFactor;
		private float m_GearInertia;
		/// <summary>
		/// Torques held here are already divided by the ratio in computeEfficiencyFactor, and the
		/// thrust, friction and gravity ones are then scaled in place by their compute methods.
		/// </summary>
		private float m_AccTorque;
		private float m_fricTorque;
		private float m_graTorque;
		private float m_thrustTorque;
		private float m_peakThrustTorque;
		private float m_rmsThrustTorque;
		private float m_AverageVelocity;
		private float m_Acceleration;
		private float m_TotalInertia;
		private float m_oldTotalInertia;
		/// <summary>
		/// Reflected inertia without the coupling, so m_TotalInertia - m_effInertia equals
		/// COUPLING_INERTIA.
		/// </summary>
		private float m_effInertia;

		public override bool Valid 
		{
			get 
			{
				bool bRetValue = false;
				// Requiring all three values above zero keeps computeNonSegmentParameters away
				// from its exception and keeps the 100/EFFICIENCY division finite.
				bRetValue = getSIValue("EFFICIENCY") > 0 && 
					getSIValue("DN_GEAR_NO_OF_TEETH") > 0 && 
					getSIValue("DR_GEAR_NO_OF_TEETH") > 0;
				return bRetValue;
			}
		}

		/// <summary>
		/// Half the jerk percentage as a fraction, so JERK_PC 50 gives 0.25; it stays 0 until
		/// getJerkPercentage runs.
		/// </summary>
		private float fJp = 0f;

		public MSSpurGear()
		{
		}

		public override bool isDefined()
		{
			return true;
		}

		protected override void initializeCalculations(int index)
		{
			m_CurveType = m_inputReflections.items(index).CurveType;
		}

		protected override float getJerkPercentage(int index)
		{
			float fltRetValue = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.JERK_PC);
			fJp = fltRetValue / 200;
			return fltRetValue;
		}

		protected override float computeInitial_Velocity(int index)
		{
			float fltRetValue = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.INITIAL_VELOCITY);
			
			// With ratio 3, an input velocity of 10 reflects to 30.
			float fltRefInitVel = fltRetValue * m_ratioFactor;
			
			return fltRefInitVel;
		}

		protected override float computeFinal_Velocity(int index)
		{
			float fltRetValue = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.FINAL_VELOCITY);
			
			float fltRefFinalVel = fltRetValue * m_ratioFactor;
			
			return fltRefFinalVel;
		}

		protected override float computeAcceleration(int index)
		{
			float fltRetValue = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.ACCELERATION);
			
			 m_Acceleration = fltRetValue * m_ratioFactor;
			
			return m_Acceleration;
		}

		protected override float computeDisplacement(int index)
		{
			float fltRetValue = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.DISPLACEMENT);
		
			float fltRefDisplacement = fltRetValue * m_ratioFactor;

			return fltRefDisplacement;
		}

		protected override float computeAverage_Velocity(int index)
		{
			float fltRetValue = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.AVERAGE_VELOCITY);
			
			m_AverageVelocity = fltRetValue * m_ratioFactor;
			
			return m_AverageVelocity;
		}

		protected override float computeLoadInertia(int index)
		{
			// No separate load inertia is reported; the input side's inertia enters only through
			// TOTAL_INERTIA in computeTotal_Inertia.
			float fltRetValue = 0;
			return fltRetValue;
		}

		protected override float computeTotal_Inertia(int index)
		{
			m_oldTotalInertia = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.TOTAL_INERTIA);
			// Input inertia is divided by the ratio squared, so 9 with ratio 3 becomes 1, and the
			// driver and reflected driven gear inertias are added to it.
			m_effInertia = getSIValue("DR_GEAR_INERTIA")  + m_GearInertia + (m_oldTotalInertia/(m_ratioFactor * m_ratioFactor));
			m_TotalInertia = m_effInertia + getSIValue("COUPLING_INERTIA");
			return m_TotalInertia;
		}

		protected override float computeThrust_Torque(int index)
		{
			// Each call multiplies the stored field again. A single, correct scaling depends on
			// computeEfficiencyFactor having reloaded it for this index.
			m_thrustTorque *= m_EfficiencyFactor;
			return m_thrustTorque;
		}

		protected override float computePeak_Thrust_Torque(int index)
		{
			m_peakThrustTorque *= m_EfficiencyFactor;
			return m_peakThrustTorque;
		}

		protected override float computeRMS_Thrust_Torque(int index)
		{
			m_rmsThrustTorque *= m_EfficiencyFactor;
			return m_rmsThrustTorque;
		}

		protected override float computeGravitational_Torque(int index)
		{
			m_graTorque *= m_EfficiencyFactor;
			return m_graTorque;
		}

		protected override float computeFriction_Torque(int index)
		{
			m_fricTorque *= m_EfficiencyFactor;
			return m_fricTorque;
		}

		protected override float computeAcceleration_Torque(int index)
		{
			// Returns the unscaled value computed in computeEfficiencyFactor; the efficiency share
			// is reported separately by computeAcceleration_Loss_Torque.
			return m_AccTorque;
		}

		protected override float computePeak_Acceleration_Torque(int index)
		{
			// Peak equals average divided by (1 - fJp); with fJp 0.25 that is about 1.333 times.
			// JERK_PC 200 makes fJp 1 and the float division yields infinity.
			float fMul = 1 / (1- fJp);
			float fltPkAccTorque = m_AccTorque * fMul;
			return fltPkAccTorque;
		}

		protected override float computeRMS_Acceleration_Torque(int index)
		{
			// With fJp 0.25: 1/0.75 times sqrt(2/3), about 1.333 times 0.816, gives roughly 1.089
			// times the acceleration torque.
			float fMul = 1 / (1 - fJp) * (float)Math.Sqrt((3-4*fJp)/3);
			float fltRMSAccTorque = m_AccTorque * fMul;
			return fltRMSAccTorque;
		}

		protected override float computeAcceleration_Loss_Torque(int index)
		{
			// Only the efficiency share: a factor of 1.111 adds about 0.111 times, while 0.9 gives
			// a negative value.
			float fltAccLossTorq = m_AccTorque * (m_EfficiencyFactor -1);
			return fltAccLossTorq;
		}

		protected override float computeLoad_Loss_Torque(int index)
		{
			float fltMotLoad = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.LOAD_LOSS_TORQUE);
			float fltLoadLossTorq = fltMotLoad*m_EfficiencyFactor*(1/m_ratioFactor);
			// Reads the acceleration loss already stored in the final reflections for this index,
			// so that result must be written there before this runs.
			float fltGearLoad = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflections.reflectionsparameters.ACCELERATION_LOSS_TORQUE);
			float fltLossTorque = fltLoadLossTorq+fltGearLoad;
			return fltLossTorque;
		}

		protected override float computePeak_Total_Torque(int index)
		{
			float fltRefPkLossTorque = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflections.reflectionsparameters.LOAD_LOSS_TORQUE);
			float fltRefPkGravTorque = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflections.reflectionsparameters.PEAK_GRAVITATIONAL_TORQUE);
			// Only the coupling inertia's acceleration torque is added here, because the
			// difference of the two inertias is COUPLING_INERTIA.
			float fltRefAccTorque = (m_TotalInertia - m_effInertia)* m_Acceleration;
			
			// The load loss is read back from the final reflections, so computeLoad_Loss_Torque's
			// result must already be stored there. The reflected gravitational torque is added
			// alongside the peak one.
			float fltPkTotalTorque = fltRefPkLossTorque + m_peakThrustTorque + fltRefPkGravTorque + m_graTorque + fltRefAccTorque;
			return fltPkTotalTorque;
		}

		protected override float computeRMS_Total_Torque(int index)
		{
			float fltRefRmsLossTorque = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflections.reflectionsparameters.LOAD_LOSS_TORQUE);
			float fltRefRMSGravTorque = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflections.reflectionsparameters.RMS_GRAVITATIONAL_TORQUE);
			float fltRefAccTorque = (m_TotalInertia - m_effInertia)* m_Acceleration;
				
			// Same sum as the peak total, but with the RMS thrust and RMS gravitational values.
			float fltPkTotalTorque = fltRefRmsLossTorque + m_rmsThrustTorque + fltRefRMSGravTorque + m_graTorque + fltRefAccTorque;
			return fltPkTotalTorque;
		}

		/// <summary>
		/// Passes the input's curve type through unchanged to the final reflection.
		/// </summary>
		protected override void finalizeCalculations(int index)
		{
			((Reflections)m_finalReflections).items(index).CurveType = m_inputReflections.items(index).CurveType;
		}

		protected override void computeEfficiencyFactor(int index)
		{
			
			// Input torques are divided by the ratio; 15 with ratio 3 becomes 5.
			m_thrustTorque = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.ADVERSE_TORQUE) * (1/m_ratioFactor);
			m_peakThrustTorque = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.ADVERSE_PEAK_TORQUE) * (1/m_ratioFactor);
			
			m_rmsThrustTorque = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.ADVERSE_RMS_TORQUE) * (1/m_ratioFactor);
			
			m_graTorque = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.GRAVITATIONAL_TORQUE) * (1/m_ratioFactor);
			
			m_fricTorque = m_inputReflections.items(index).getSIValue((int)Reflections.reflectionsparameters.FRICTIONAL_TORQUE) * (1/m_ratioFactor);

			// Friction takes the sign of the average velocity and is zero at standstill; a
			// positive velocity keeps the input sign.
			if (m_AverageVelocity < 0)
			{
				m_fricTorque = -1 * Math.Abs(m_fricTorque);
			}
			else if(m_AverageVelocity == 0)
			{
				m_fricTorque = 0;
			}

			m_AccTorque = m_effInertia * m_Acceleration;

			// The sum serves only for its sign against the velocity, and it uses the RMS thrust
			// torque.
			float fTemp = m_AccTorque + m_fricTorque + m_graTorque + m_rmsThrustTorque;

			// When torque and velocity have the same sign, losses raise the required torque
			// (divide by efficiency). When the signs are opposite, they lower it (multiply by
			// efficiency). A zero product leaves it unscaled.
			if (fTemp * m_AverageVelocity > 0)
			{
				m_EfficiencyFactor = 100/getSIValue("EFFICIENCY");
			}
			else if (fTemp * m_AverageVelocity < 0)
			{
				m_EfficiencyFactor = getSIValue("EFFICIENCY")/100;
			}
			else
			{
				m_EfficiencyFactor = 1;
			}
		}

		protected override void computeNonSegmentParameters()
		{
			if(getSIValue("DR_GEAR_NO_OF_TEETH") != 0 && getSIValue("DN_GEAR_NO_OF_TEETH") != 0)
			{
				// Both counts were checked as nonzero above, so the ratio is finite; for example,
				// 60 / 20 gives 3.
				m_ratioFactor = getSIValue("DN_GEAR_NO_OF_TEETH") / getSIValue("DR_GEAR_NO_OF_TEETH");
				// This is only a starting value; computeEfficiencyFactor replaces it for each
				// segment.
				m_EfficiencyFactor  = 100 / getSIValue("EFFICIENCY");
				// Driven gear inertia is reflected to the driver side, so 0.09 with ratio 3
				// becomes 0.01.
				float fltRetValue = getSIValue("DN_GEAR_INERTIA") / (m_ratioFactor * m_ratioFactor);
				m_GearInertia = fltRetValue;
			}
			else
			{
				throw new DataException("Divide By Zero Error");
			}

		}

		protected override void initializeParameters()
		{
			
			// Defaults are inertias 0, teeth 1 and efficiency 90, so a fresh gear has ratio 1 and
			// factor about 1.111.
			Parameter fltDrGearIntertia = new Parameter("DR_GEAR_INERTIA", (int)Controller.eDataDisplayState.DISPLAY_GENERAL,"",0, UnitSelection.getDefaultUnitID(UnitSelection.IDENITY_REFLECTED_LOAD_INERTIA), (int)UnitSelection.IDENITY_REFLECTED_LOAD_INERTIA, false );
			Parameter fltDrNoTeeth = new Parameter("DR_GEAR_NO_OF_TEETH", (int)Controller.eDataDisplayState.DISPLAY_GENERAL,"",1, UnitSelection.getDefaultUnitID(999), 999, false );
			Parameter fltDnGearInertia = new Parameter("DN_GEAR_INERTIA", (int)Controller.eDataDisplayState.DISPLAY_GENERAL,"",0, UnitSelection.getDefaultUnitID(UnitSelection.IDENITY_REFLECTED_LOAD_INERTIA), (int)UnitSelection.IDENITY_REFLECTED_LOAD_INERTIA, false );
			Parameter fltDnNoOfTeeth= new Parameter("DN_GEAR_NO_OF_TEETH", (int)Controller.eDataDisplayState.DISPLAY_GENERAL,"",1, UnitSelection.getDefaultUnitID(999), 999, false );
			Parameter fltCouplingInertia = new Parameter("COUPLING_INERTIA", (int)Controller.eDataDisplayState.DISPLAY_GENERAL,"",0, UnitSelection.getDefaultUnitID(UnitSelection.IDENITY_REFLECTED_LOAD_INERTIA), (int)UnitSelection.IDENITY_REFLECTED_LOAD_INERTIA, false );
			Parameter fltEfficiency = new Parameter("EFFICIENCY", (int)Controller.eDataDisplayState.DISPLAY_GENERAL,"",90, UnitSelection.getDefaultUnitID(999), 999, false );
			
			m_objHash["DR_GEAR_INERTIA"] = fltDrGearIntertia;
			m_objHash["DR_GEAR_NO_OF_TEETH"] = fltDrNoTeeth;
			m_objHash["DN_GEAR_INERTIA"] = fltDnGearInertia;
			m_objHash["DN_GEAR_NO_OF_TEETH"] = fltDnNoOfTeeth;
			m_objHash["COUPLING_INERTIA"] = fltCouplingInertia;
			m_objHash["EFFICIENCY"] = fltEfficiency;
			
			fltDrGearIntertia = null;
			fltDrNoTeeth = null;
			fltDnGearInertia = null;
			fltDnNoOfTeeth = null;
			fltCouplingInertia = null;
			fltEfficiency = null;
		}
	}
}
