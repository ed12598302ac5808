using System;
using static sellaro.units.UnitSelection;
using sellaro.units;
using sellaro.data;
using sellaro.exception;
using sellaro.sizing;

namespace sellaro.mechanicalcomponent
{
	/// <summary>
	/// Summary description for BeltPulley.
	/// </summary>
	public class BeltPulley : sellaro.sizing.MechanicalComponent , sellaro.sizing.Reducer
	{	
		public const System.String DR_INERTIA = "DR_INERTIA";
		public const System.String DR_DIAMETER = "DR_DIAMETER";
		public const System.String DN_INERTIA = "DN_INERTIA";
		public const System.String DN_DIAMETER = "DN_DIAMETER";
		public const System.String COUPLING_INERTIA = "COUPLING_INERTIA";
		public const System.String EFFICIENCY = "EFFICIENCY";
		public const System.String BELT_MASS = "BELT_MASS";
		
		private System.String m_CurveType;
		private float m_ratioFactor;		
		private float m_BeltPulleyInertia;		
		private float m_EfficiencyFactor;
		private float m_AverageVelocity;
		private float m_Acceleration;
		private float m_AccTorque;
		private float m_fricTorque;
		private float m_graTorque;
		private float m_thrustTorque;
		private float m_TotalInertia;
		private float m_oldTotalInertia;
		private float m_effInertia;
		
        /// <summary>
        /// The ratio uses both diameters as divisors and the efficiency is a divisor, so all three
        /// must be positive before any calculation runs.
        /// </summary>
        public override bool Valid
        {
            // method checks the validity of the Parameters value
            get
            {
                bool bValid = false;
                bValid = getSIValue(EFFICIENCY) > 0 && getSIValue(DN_DIAMETER) > 0 && getSIValue(DR_DIAMETER) > 0;

                return bValid;
            }
		}
		
		/// <summary>
		/// Constructor of BeltPulley.
		/// </summary>	
		public BeltPulley()
			: base()
		{
		}
		
        public override bool isDefined()
        {
            return true;
        }
		
        protected internal override void initializeCalculations(int index)
        {
            // The curve type is cached here for the peak and RMS factor lookups, so this must run
            // before them for each segment.
            m_CurveType = m_inputReflections.items(index).CurveType;
        }
		
		
		/// <summary>
		/// This function computes the resultant Initial Velocity of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Initial Velocity of the System.</returns>
        protected internal override float computeInitial_Velocity(int index)
        {
            float resultVel;

            //Getting the Initial Vel from the input Segment reflections
            float inputVel = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.INITIAL_VELOCITY);

            //Computing the Velocity according to the Ratio Factor
            resultVel = inputVel * m_ratioFactor;
            return resultVel;
        }
		
		/// <summary>
		/// This function computes the resultant Final Velocity of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Final Velocity of the System.</returns>
        protected internal override float computeFinal_Velocity(int index)
        {
            float resultVel;

            //Getting the Final Vel from the input Segment reflections
            float inputVel = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.FINAL_VELOCITY);

            //Computing the Velocity according to the Ratio Factor
            resultVel = inputVel * m_ratioFactor;
            return resultVel;
        }

		/// <summary>
		/// This function defines the resultant Acceleration of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Acceleration of the System.</returns>
        protected internal override float computeAcceleration(int index)
        {
            float inputAcc;

            //Getting the Acceleration from the input Segment reflections
            inputAcc = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.ACCELERATION);

            //Computing the Acceleration according to the Ratio Factor
            m_Acceleration = inputAcc * m_ratioFactor;
            return m_Acceleration;
        }

		/// <summary>
		/// This function computes the resultant Displacement of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Displacement of the System.</returns>
        protected internal override float computeDisplacement(int index)
        {
            float resultDisp;

            //Getting the Displacement from the input Segment reflections
            float inputDisp = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.DISPLACEMENT);

            //Computing the Displacement according to the Ratio Factor
            resultDisp = inputDisp * m_ratioFactor;

            return resultDisp;
        }

		/// <summary>
		/// This function computes the resultant Average Velocity of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Average Velocity of the System.</returns>
        protected internal override float computeAverage_Velocity(int index)
        {
            float inputAvVel;

            //Getting the Average Velocity from the input Segment reflections
            inputAvVel = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.AVERAGE_VELOCITY);

            //Computing the Average Velocity according to the Ratio Factor
            m_AverageVelocity = inputAvVel * m_ratioFactor;
            return m_AverageVelocity;
        }

		/// <summary>
		/// This function computes the Load Intertia of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>Always zero for this component.</returns>
        protected internal override float computeLoadInertia(int index)
        {
            // This component adds no separate load inertia; its inertia goes into the total
            // inertia instead.
            return 0;
        }

		/// <summary>
		/// This function computes the resultant Total Inertia of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Total Intertia of the System.</returns>
        protected internal override float computeTotal_Inertia(int index)
        {
            //Getting the Total Inertia from the input Segment reflections
            m_oldTotalInertia = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.TOTAL_INERTIA);
            //Computing the Total Inertia according to the Ratio Factor
            m_effInertia = m_BeltPulleyInertia + m_oldTotalInertia / (m_ratioFactor * m_ratioFactor);
            // The coupling inertia goes into the total but not into m_effInertia, so the
            // difference between the two is exactly the coupling term used in the total torques.
            m_TotalInertia = m_effInertia + getSIValue(COUPLING_INERTIA);

            return m_TotalInertia;
        }

		/// <summary>
		/// This function computes the Thrust Torque of the system including the efficiency factor
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Thrust Torque of the System.</returns>
        protected internal override float computeThrust_Torque(int index)
        {
            // This multiplies the stored field in place, so calling it twice for one segment
            // applies the efficiency twice; computeEfficiencyFactor must reset the field first.
            m_thrustTorque *= m_EfficiencyFactor;
            return m_thrustTorque;
        }

		/// <summary>
		/// This function computes the Gravitational Torque of the system including the 
		/// efficiency factor
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Gravitational Torque of the System.</returns>
        protected internal override float computeGravitational_Torque(int index)
        {
            m_graTorque *= m_EfficiencyFactor;
            return m_graTorque;
        }

		/// <summary>
		/// This function computes the Frictional Torque of the system including the 
		/// efficiency factor
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Frictional Torque of the System.</returns>
        protected internal override float computeFriction_Torque(int index)
        {
            m_fricTorque *= m_EfficiencyFactor;
            return m_fricTorque;
        }

		/// <summary>
		/// This function computes the Acceleration Torque of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Acceleration Torque of the System.</returns>
        protected internal override float computeAcceleration_Torque(int index)
        {
            return m_AccTorque;
        }

		/// <summary>
		/// This function computes the Peak Acceleration Torque of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Peak Acceleration Torque of the System.</returns>
        protected internal override float computePeak_Acceleration_Torque(int index)
        {
            // Curve types outside the four listed keep a factor of 1, the same as a linear curve.
            float peakFactor = 1.0F;

            //Checking for the curve type, then setting the peakfactor accordingly
            if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_LINEAR))
            {
                peakFactor = 1.0F;

            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_1_4))
            {
                // The factors 1.142857 and 1.454545 equal 8/7 and 8/5.5, the same values the lead
                // screw computes as fractions.
                peakFactor = 1.142857F;

            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_5_8))
            {
                peakFactor = 1.454545F;

            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_FULL))
            {
                peakFactor = 2.0F;
            }

            float peakAccTorque = m_AccTorque * peakFactor;

            return peakAccTorque;
        }

		/// <summary>
		/// This function computes the RMS of Acceleration Torque of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The RMS of Acceleration Torque of the System.</returns>
        protected internal override float computeRMS_Acceleration_Torque(int index)
        {
            float rmsFactor = 1.0f;

            //Checking for the curve type, then setting the RMS factor accordingly
            if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_LINEAR))
            {
                rmsFactor = 1.0F;

            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_1_4))
            {
                // These RMS factors match the lead screw ones to six digits, so a change to one
                // class should be made in the other as well.
                rmsFactor = 1.043281F;
            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_5_8))
            {
                rmsFactor = 1.110927F;

            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_FULL))
            {
                rmsFactor = 1.154701F;
            }

            float rmsAccTorque = m_AccTorque * rmsFactor;

            return rmsAccTorque;
        }

		/// <summary>
		/// This function computes the Acceleration Loss Torque of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Acceleration Loss Torque of the System.</returns>
        protected internal override float computeAcceleration_Loss_Torque(int index)
        {
            // When the factor is 100/90 this gives about 11% of the acceleration torque, and when
            // the factor is 0.9 it gives -10%; the sign follows the power direction.
            float accLossTorque = m_AccTorque * (m_EfficiencyFactor - 1);

            return accLossTorque;
        }
		
		/// <summary>
		/// This function computes the Load Loss Torque of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Load Loss Torque of the System.</returns>
        protected internal override float computeLoad_Loss_Torque(int index)
        {
            float inputPFT = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.LOAD_LOSS_TORQUE);

            // This reads a value already stored in the final reflections for this segment, so the
            // acceleration loss torque must be computed before this step.
            float varPFT = inputPFT * m_EfficiencyFactor * (1 / m_ratioFactor);
            float peakVarThrustComp = m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE);
            float loadLossTorque = varPFT + peakVarThrustComp;

            return loadLossTorque;
        }


		/// <summary>
		/// This function computes the Peak Total Torque of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The Peak Total Torque of the System.</returns>
        protected internal override float computePeak_Total_Torque(int index)
        {
            float peakTotalTorque = 0, loadLossTorque;

            loadLossTorque = m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.LOAD_LOSS_TORQUE);

            // The final term multiplies only the coupling inertia, which is total minus effective,
            // by the acceleration, so it is not adjusted for efficiency.
            peakTotalTorque = loadLossTorque + m_thrustTorque + m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE) +
                m_graTorque + (m_TotalInertia - m_effInertia) * m_Acceleration;

            return peakTotalTorque;
        }

		/// <summary>
		/// This function computes the RMS of Total Torque of the system
		/// </summary>
		/// <param name="param_index">The index of the Motion Profile Segment</param>
		/// <returns>The RMS of Total Torque of the System.</returns>
        protected internal override float computeRMS_Total_Torque(int index)
        {
            float rmsTotalTorque, loadLossTorque;

            loadLossTorque = m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.LOAD_LOSS_TORQUE);

            rmsTotalTorque = loadLossTorque + m_thrustTorque + m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.RMS_ACCELERATION_TORQUE) + m_graTorque +
                (m_TotalInertia - m_effInertia) * m_Acceleration;

            return rmsTotalTorque;
        }
		
		/// <summary>
		/// This function is Intended for use by children of BeltPullet. A post
		/// computed value must before set by the child.
		/// </summary>
		/// <param name="int_index"> </param>
        protected internal override void finalizeCalculations(int index)
        {
            // Copying the curve type means the next stage in the chain reads the same curve when
            // it starts its own calculation.
            m_finalReflections.items(index).CurveType = m_inputReflections.items(index).CurveType;
        }
		
		/// <summary>
		/// This function is Intended for use by children of BeltPulley.
		/// </summary>
		/// <param name="int_index"> </param>
        protected internal override void computeEfficiencyFactor(int index)
        {
            // The torques are divided by the ratio; for example a ratio of 2 halves a 4 N·m input
            // to 2 N·m.
            m_thrustTorque = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.THRUST_TORQUE) * (1 / m_ratioFactor);
            m_graTorque = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.GRAVITATIONAL_TORQUE) * (1 / m_ratioFactor);
            m_fricTorque = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.FRICTION_TORQUE) * (1 / m_ratioFactor);

            //Checking the Direction of the Frictional Torque and Average Velocity
            if (m_AverageVelocity < 0)
                m_fricTorque = -1 * m_fricTorque;
            else if (m_AverageVelocity == 0)
                m_fricTorque = 0;

            // The acceleration torque uses the effective inertia, so computeTotal_Inertia and
            // computeAcceleration must run before this step.
            m_AccTorque = m_effInertia * m_Acceleration;

            float netTorque = m_thrustTorque + m_graTorque + m_fricTorque + m_AccTorque;
            // With positive power the losses raise the torque: 90% efficiency gives 100/90, about
            // 1.111. When the system is driven back the factor is 0.9 instead, and with zero power
            // it is 1.
            if ((netTorque * m_AverageVelocity) > 0) //positive power
                m_EfficiencyFactor = 100.0F / getSIValue(EFFICIENCY);
            else if ((netTorque * m_AverageVelocity) < 0) // negative power
                m_EfficiencyFactor = getSIValue(EFFICIENCY) / 100.0F;
            else // no power is transmitted	
                m_EfficiencyFactor = 1;
        }

        /// <summary>
        /// This function is Intended for use by children of BeltPulley.
        /// </summary>
        protected internal override void computeNonSegmentParameters()
        {
            // A zero driver diameter makes this ratio infinite, and every later division by the
            // ratio fails; Valid guards against that.
            m_ratioFactor = getSIValue(DN_DIAMETER) / getSIValue(DR_DIAMETER);
            // This starting value assumes positive power, and computeEfficiencyFactor overwrites
            // it for each segment.
            m_EfficiencyFactor = 100.0F / getSIValue(EFFICIENCY);
            float iT = getSIValue(DN_INERTIA) / (m_ratioFactor * m_ratioFactor);
            // The belt term is mass times the square of the driver radius; for example 0.5 kg on a
            // 0.1 m diameter gives 0.5 × 0.05² = 0.00125 kg·m².
            float iB = getSIValue(BELT_MASS) * System.Convert.ToSingle(Math.Pow(getSIValue(DR_DIAMETER) / 2, 2));
            m_BeltPulleyInertia = getSIValue(DR_INERTIA) + iT + iB;
        }

		/// <summary>
		/// This function initializes the parameters of the BeltPulley.
		/// </summary>
        protected internal override void initializeParameters()
        {
            Parameter p_objParamValue = null;
            //Value for "DR_INERTIA"
            p_objParamValue = new Parameter(DR_INERTIA, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_INERTIA), INTENT_INERTIA, false);
            m_objHash[DR_INERTIA] = p_objParamValue;

            //Value for "DR_DIAMETER"
            p_objParamValue = new Parameter(DR_DIAMETER, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_LENGTH), INTENT_LENGTH, false);
            m_objHash[DR_DIAMETER] = p_objParamValue;

            //Value for "DN_INERTIA"
            p_objParamValue = new Parameter(DN_INERTIA, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_INERTIA), INTENT_INERTIA, false);
            m_objHash[DN_INERTIA] = p_objParamValue;

            //Value for "DN_DIAMETER"
            p_objParamValue = new Parameter(DN_DIAMETER, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_LENGTH), INTENT_LENGTH, false);
            m_objHash[DN_DIAMETER] = p_objParamValue;

            //Value for "COUPLING_INERTIA"
            p_objParamValue = new Parameter(COUPLING_INERTIA, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_INERTIA), INTENT_INERTIA, false);
            m_objHash[COUPLING_INERTIA] = p_objParamValue;

            //Value for "EFFICIENCY"
            p_objParamValue = new Parameter(EFFICIENCY, sellaro.data.IDataConstants.STRING, "", 90, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_GENERAL), INTENT_GENERAL, false);
            // The efficiency defaults to 90, which means percent, because it is later divided into
            // and out of 100.
            m_objHash[EFFICIENCY] = p_objParamValue;

            //Value for "BELT_MASS"
            p_objParamValue = new Parameter(BELT_MASS, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_MASS), INTENT_MASS, false);
            m_objHash[BELT_MASS] = p_objParamValue;


        }

        protected internal override float computePeak_Thrust_Torque(int index)
        {
            // This always throws, so callers must not ask this component for a peak thrust torque.
            throw new sellaro.exception.DataException("Method is not implemented.");
        }

        protected internal override float computeRMS_Thrust_Torque(int index)
        {
            throw new sellaro.exception.DataException("Method is not implemented.");
        }
	}
}
