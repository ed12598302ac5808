using System;
using static sellaro.units.UnitSelection;
using sellaro.units;
using sellaro.data;
using sellaro.exception;
using sellaro.sizing;

namespace sellaro.mechanicalcomponent
{
	/// <summary>
	/// Summary description for LeadScrew.
	/// </summary>
    public class LeadScrew : sellaro.sizing.MechanicalComponent, sellaro.sizing.Actuator
    {
        public const System.String INERTIA = "INERTIA";
        public const System.String PITCH = "PITCH";
        public const System.String LS_THRUST = "LS_THRUST";
        public const System.String EFFICIENCY = "EFFICIENCY";
        public const System.String ORIENTATION = "ORIENTATION";
        public const System.String COF_FRICTION = "COF_FRICTION";
        public const System.String CAR_MASS = "CAR_MASS";
        public const System.String COUPLING_INERTIA = "COUPLING_INERTIA";
        public const System.String PL_TORQUE = "PL_TORQUE";

        private float m_LoadInertia;
        private float m_PlTorque;
        private float m_LeadScrewInertia;
        private float m_TorqueFactor;
        private float m_EfficiencyFactor;
        private double m_Angle;
        private System.String m_CurveType;
        private float m_AccTorque;
        private float m_fricTorque;
        private float m_graTorque;
        private float m_thrustTorque;
        private float m_AverageVelocity;
        private float m_Acceleration;
        private float m_totInertia;
        private float m_effInertia;
        public override bool Valid
        {
            // method checks the validity of the Parameters value
            get
            {
                bool bValid = false;
                bValid = getSIValue(EFFICIENCY) > 0 && getSIValue(PITCH) > 0;
                return bValid;
            }

        }

        /// <summary>
        /// This function is intended for use by the operating class to get the 
        /// actuator for use in charts.
        /// </summary>
        public override bool isDefined()
        {
            return true;
        }

        /// <summary>
        /// This function is intended for use by children of LeadScrew.
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override void initializeCalculations(int index)
        {
            m_CurveType = m_inputReflections.items(index).CurveType;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>

        protected internal override float computeInitial_Velocity(int index)
        {
            float resultVel;
            float inputVel;

            inputVel = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.INITIAL_VELOCITY);

            //now calculating the velocity after gear reduction factor has been concorporated...
            resultVel = inputVel * m_TorqueFactor;
            return resultVel;
        }


        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <returns></returns>
        protected internal override float computeFinal_Velocity(int index)
        {
            float resultVel;
            float inputVel;

            inputVel = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.FINAL_VELOCITY);

            //now calculating the velocity after gear reduction factor has been concorporated...
            resultVel = inputVel * m_TorqueFactor;
            return resultVel;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        protected internal override float computeDisplacement(int index)
        {
            float resultDisp;
            float inputDisp;

            inputDisp = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.DISPLACEMENT);

            //now calculating the displacement factor after torque factor has been concorporated...
            resultDisp = inputDisp * m_TorqueFactor;

            return resultDisp;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeAcceleration(int index)
        {
            float inputAcc;

            inputAcc = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.ACCELERATION);

            m_Acceleration = inputAcc * m_TorqueFactor;
            return m_Acceleration;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        /// <returns></returns>
        protected internal override float computeAverage_Velocity(int index)
        {
            float initVel;
            float finVel;

            // This reads velocities already stored in the final reflections, so both velocities
            // must be computed and stored before this for the same segment.
            initVel = m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.INITIAL_VELOCITY);
            finVel = m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.FINAL_VELOCITY);

            m_AverageVelocity = (initVel + finVel) / 2;

            return m_AverageVelocity;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeLoadInertia(int index)
        {
            float loadInertia, i1;

            i1 = m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.TOTAL_INERTIA);
            // The load inertia is divided by the square of the torque factor; with a factor of
            // about 628, 10 kg becomes about 2.5e-5 kg·m².
            loadInertia = i1 / (m_TorqueFactor * m_TorqueFactor);
            m_LoadInertia = loadInertia;
            return m_LoadInertia;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        /// <returns></returns>
        protected internal override float computeTotal_Inertia(int index)
        {
            // This refreshes m_LoadInertia first, so the effective inertia always uses the current
            // segment's load.
            computeLoadInertia(index);
            m_effInertia = m_LoadInertia + m_LeadScrewInertia;
            // The screw inertia and the coupling inertia are kept out of m_effInertia, so their
            // sum times the acceleration is the term added without efficiency in the totals.
            m_totInertia = m_effInertia + getSIValue(INERTIA) + getSIValue(COUPLING_INERTIA);
            return m_totInertia;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeThrust_Torque(int index)
        {
            // This multiplies the stored field in place, so it must be called only once after
            // computeEfficiencyFactor for each segment.
            m_thrustTorque*=m_EfficiencyFactor;

            return m_thrustTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeGravitational_Torque(int index)
        {
            m_graTorque*=m_EfficiencyFactor;

            return m_graTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeFriction_Torque(int index)
        {
            m_fricTorque*=m_EfficiencyFactor;
            return m_fricTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeAcceleration_Torque(int index)
        {
            return m_AccTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computePeak_Acceleration_Torque(int index)
        {
            float peakFactor = 1.0F;

            if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_LINEAR))
            {
                peakFactor = 1.0F;
            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_1_4))
            {
                // The fractions give 8/7 ≈ 1.142857 and 8/5.5 ≈ 1.454545; the belt pulley uses the
                // rounded decimals.
                peakFactor = 8.0F / 7F;
            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_5_8))
            {
                peakFactor = 8.0F / 5.5F;
            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_FULL))
            {
                peakFactor = 2.0F;
            }

            float peakAccTorque = m_AccTorque * peakFactor;

            return peakAccTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeRMS_Acceleration_Torque(int index)
        {
            float rmsFactor = 1.0F;
            if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_LINEAR))
            {
                rmsFactor = 1.0F;
            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_1_4))
            {
                // Unknown curve types fall through to a factor of 1, the same as a linear curve.
                rmsFactor = 1.0432811F;
            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_5_8))
            {
                rmsFactor = 1.1109275F;
            }
            else if (m_CurveType.Equals(sellaro.motionprofile.IndexingProfile.CURVE_S_FULL))
            {
                rmsFactor = 1.1547005F;
            }

            float rmsAccTorque = m_AccTorque * rmsFactor;

            return rmsAccTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeAcceleration_Loss_Torque(int index)
        {
            float accLossTorque = m_AccTorque * (m_EfficiencyFactor - 1);

            return accLossTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeLoad_Loss_Torque(int index)
        {
            float plt = m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE);

            // The extra torque follows the sign of the average velocity and is zero at standstill,
            // just as friction does.
            m_PlTorque = getSIValue(PL_TORQUE);

            if (m_AverageVelocity < 0)
                m_PlTorque = -1 * m_PlTorque;
            else if (m_AverageVelocity == 0)
                m_PlTorque = 0;

            // This reads the acceleration loss torque from the final reflections, so that value
            // must be stored before this step.
            float loadLossTorque = m_PlTorque + plt + m_fricTorque;

            return loadLossTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computePeak_Total_Torque(int index)
        {
            float peakTotalTorque = 0, loadLossTorque;

            // The load loss torque must already be stored in the final reflections, so the order
            // is loss torques first and total torques after.
            loadLossTorque = m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.LOAD_LOSS_TORQUE);

            peakTotalTorque = loadLossTorque + m_thrustTorque + m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE) +
                m_graTorque + (m_totInertia - m_effInertia) * m_Acceleration;

            return peakTotalTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override float computeRMS_Total_Torque(int index)
        {
            float rmsTotalTorque, loadLossTorque, rmsAcc;

            loadLossTorque = m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.LOAD_LOSS_TORQUE);
            rmsAcc = (m_totInertia - m_effInertia) * m_Acceleration;

            rmsTotalTorque = loadLossTorque + m_thrustTorque + m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.RMS_ACCELERATION_TORQUE) + m_graTorque +
                rmsAcc;

            return rmsTotalTorque;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        /// <param name="int_index"> </param>
        protected internal override void finalizeCalculations(int index)
        {
            m_finalReflections.items(index).CurveType = m_inputReflections.items(index).CurveType;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        protected internal override void computeEfficiencyFactor(int index)
        {
            m_thrustTorque = ((m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.THRUST_TORQUE) + getSIValue(LS_THRUST))) / m_TorqueFactor;
            // The total inertia reflection is added to the car mass here as a mass, so the input
            // stage is expected to carry a linear mass under that key.
            m_graTorque = (getSIValue(CAR_MASS) + m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.TOTAL_INERTIA)) * GRAVITY * ((float)Math.Sin(m_Angle)) / m_TorqueFactor;
            // The normal force uses the cosine of the angle and gravity uses the sine; at an angle
            // of 0 all the weight goes into friction and none into gravity.
            m_fricTorque = (getSIValue(CAR_MASS) + m_inputReflections.items(index).getSIValue(SegmentRotaryReflections.TOTAL_INERTIA)) * GRAVITY * ((float)Math.Cos(m_Angle)) *
                getSIValue(COF_FRICTION) / m_TorqueFactor;

            // Friction opposes the motion, so it takes the sign of the average velocity and is
            // zero when the velocity is zero.
            if (m_AverageVelocity < 0)
                m_fricTorque = -1 * m_fricTorque;
            else if (m_AverageVelocity == 0)
                m_fricTorque = 0;

            m_AccTorque = m_effInertia * m_Acceleration;

            float netTorque = m_AccTorque + m_fricTorque + m_graTorque + m_thrustTorque;

            // At 85% efficiency the factor is about 1.176 when driving and 0.85 when driven back.
            if ((netTorque * m_AverageVelocity) > 0) //positive power, actuator at work
                m_EfficiencyFactor = 100.0F / getSIValue(EFFICIENCY);
            else if ((netTorque * m_AverageVelocity) < 0) // negative power, back driven
                m_EfficiencyFactor = getSIValue(EFFICIENCY) / 100.0F;
            else // no power is transmitted	
                m_EfficiencyFactor = 1;
        }

        /// <summary>
        /// This function is intendended for use by the children of LeadScrew
        /// </summary>
        protected internal override void computeNonSegmentParameters()
        {
            // A zero pitch makes the torque factor infinite and breaks every division after it;
            // Valid requires a positive pitch.
            m_TorqueFactor = (2.0F * PI) / getSIValue(PITCH);
            m_EfficiencyFactor = 100.0F / getSIValue(EFFICIENCY);

            float carMass, i4lead;
            //					  I4=2EXP(M_Car)/(P/(2*PI))EXP^2
            //                    Units: M_Car = kg or lb-sec^2/in, P =(mm or in), I4 = (kg x MM^2) 
            //												or (lb-sec^2/in x in^2)

            carMass = getSIValue(CAR_MASS);
            // The car mass divided by the square of the torque factor gives its reflected inertia;
            // 1 kg at a 0.01 m pitch gives about 2.53e-6 kg·m².
            i4lead = carMass / (m_TorqueFactor * m_TorqueFactor);
            m_LeadScrewInertia = i4lead;

            // The angle goes straight into Math.Sin and Math.Cos, so the SI value must be in
            // radians.
            m_Angle = getSIValue(ORIENTATION);

        }

        /// <summary>
        /// This function is intendended for use by LeadScrew
        /// </summary>
        protected internal override void initializeParameters()
        {
            sellaro.sizing.Parameter p_objParamValue = null;

            //Value for "INERTIA"
            p_objParamValue = new sellaro.sizing.Parameter(INERTIA, data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_INERTIA),
                                           INTENT_INERTIA, false);
            m_objHash[INERTIA] = p_objParamValue;

            //Value for "PITCH"
            p_objParamValue = new sellaro.sizing.Parameter(PITCH, data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_PITCH),
                                           INTENT_PITCH, false);
            m_objHash[PITCH] = p_objParamValue;

            //Value for "LS_THRUST"
            p_objParamValue = new sellaro.sizing.Parameter(LS_THRUST, data.IDataConstants.STRING, "", 0,
                                           sellaro.units.UnitSelection.getDefaultUnitID(INTENT_FORCE), INTENT_FORCE, false);
            m_objHash[LS_THRUST] = p_objParamValue;

            //Value for "EFFICIENCY"
            p_objParamValue = new sellaro.sizing.Parameter(EFFICIENCY, data.IDataConstants.STRING, "", 85, 
                                    sellaro.units.UnitSelection.getDefaultUnitID(INTENT_GENERAL), INTENT_GENERAL, false);
            m_objHash[EFFICIENCY] = p_objParamValue;

            //Value for "ORIENTATION"
            p_objParamValue = new sellaro.sizing.Parameter(ORIENTATION, data.IDataConstants.STRING, "", 0,
                                     2, INTENT_ANGLE, false);
            m_objHash[ORIENTATION] = p_objParamValue;

            //Value for "COF_FRICTION"
            p_objParamValue = new sellaro.sizing.Parameter(COF_FRICTION, data.IDataConstants.STRING, "", 0.05F, 
                                    sellaro.units.UnitSelection.getDefaultUnitID(INTENT_GENERAL), INTENT_GENERAL, false);
            m_objHash[COF_FRICTION] = p_objParamValue;

            //Value for "CAR_MASS"
            p_objParamValue = new sellaro.sizing.Parameter(CAR_MASS, data.IDataConstants.STRING, "", 1, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_MASS),
                                    INTENT_MASS, false);
            m_objHash[CAR_MASS] = p_objParamValue;

            //Value for "COUPLING_INERTIA"
            p_objParamValue = new sellaro.sizing.Parameter(COUPLING_INERTIA, data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_INERTIA),
                                       INTENT_INERTIA, false);
            m_objHash[COUPLING_INERTIA] = p_objParamValue;

            //Value for "PL_TORQUE"
            p_objParamValue = new sellaro.sizing.Parameter(PL_TORQUE, data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_TORQUE),
                                                INTENT_TORQUE, false);
            m_objHash[PL_TORQUE] = p_objParamValue;
        }


        protected internal override float computePeak_Thrust_Torque(int index)
        {
            // This always throws, so callers must not ask a lead screw for a peak thrust torque.
            throw new sellaro.exception.DataException("Method is not implemented.");
        }

		protected internal override float computeRMS_Thrust_Torque(int index)
		{
            throw new sellaro.exception.DataException("Method is not implemented.");
		}
        public LeadScrew()
            : base()
        {
        }
	}
}
