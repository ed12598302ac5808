/*
 * Models a belt conveyor with a counterbalance mass as a rotary load, turning the linear segment
 * inputs (velocities, displacement, acceleration, load mass) into angular quantities and torques
 * at the driver pulley. computeNonSegmentParameters has to run before the per-segment methods,
 * because it sets the radius, angle, reflected drive-train inertia and starting efficiency factor
 * that they read. For each segment, computeAcceleration, computeTotal_Inertia and
 * computeAverage_Velocity fill fields that computeEfficiencyFactor combines into base torques and
 * a motoring or regenerating factor. The torque methods then scale those shared fields in place,
 * and the total-torque methods add them to values already stored in the output reflections.
 */
using System;

using sellaro;
using sellaro.units;
using sellaro.exception;
using sellaro.sizing;
using sellaro.sizinginterfaces;
using sellaro.webcd;
using sellaro.dal;

using quavavia.sizing;

namespace quavavia.mechanicalcomponent
{
    /// <summary>
    /// Adds a counterbalance mass, an inclined belt and an optional idler to the base conveyor. The
    /// private fields below carry one segment's results from one override to the next, so they hold
    /// the values of the segment computed most recently.
    /// </summary>
    public class MSConveyor : sellaro.mechanicalcomponent.Conveyor
    {
        #region Constants
        public const String SAFETY = "SAFETY";
        public const String COUNTERBALANCE_MASS = "COUNTERBALANCE_MASS";
        #endregion

        private float m_LoadInertia = 0;
        private float m_MSConveyorInertia;
        private double m_Angle;
        private string m_CurveType;

        /// <summary>
        /// Holds -1 until computeNonSegmentParameters sets it to 100 / EFFICIENCY.
        /// computeEfficiencyFactor then replaces it for each segment.
        /// </summary>
        private float m_EfficiencyFactor = -1;
        #region Additional Values
        /// <summary>
        /// Base torques for the current segment, set by computeEfficiencyFactor. The thrust,
        /// gravity and friction fields are overwritten with their efficiency-scaled values by the
        /// matching compute*_Torque methods, and later readers see the scaled values.
        /// </summary>
        private float m_AccTorque;
        private float m_fricTorque;
        private float m_graTorque;
        private float m_thrustTorque;
        private float m_rmsThrustTorque;
        private float m_peakThrustTorque;
        private float m_AverageVelocity;
        private float m_Radius;
        /// <summary>
        /// Jerk percentage divided by 200, set in getJerkPercentage and used by the peak and RMS
        /// acceleration torque factors.
        /// </summary>
        private float fJp = 0;
        private float m_Acceleration;
        /// <summary>
        /// Total inertia includes coupling inertia and effective inertia does not. Their difference
        /// times m_Acceleration is the extra torque added to the peak and RMS totals.
        /// </summary>
        private float m_totInertia;
        private float m_effInertia;
        #endregion
        /// <summary>
        /// Linear acceleration produced by gravity and the counterbalance alone.
        /// computeNetAcceleration sets it, and computeEfficiencyFactor turns it into gravitational
        /// torque.
        /// </summary>
        private float m_NetAcceleration;

        public override bool Valid
        {
            get
            {
                bool bRetVal = false;
                // All three values are divisors. EFFICIENCY is used in the efficiency factor,
                // DRIVEN_DIAMETER in the drum reflection ratio, and DRIVER_DIAMETER, through
                // m_Radius, in every linear-to-angular conversion.
                bRetVal = ((this.getSIValue("EFFICIENCY") > 0)
                    && (this.getSIValue("DRIVEN_DIAMETER") > 0)
                    && (this.getSIValue("DRIVER_DIAMETER") > 0));
                return bRetVal;
            }
        }

        /// <summary>
        /// Method is used to check whether the given element has valid information 
        /// </summary>
        /// <returns>bool</returns>
        public override bool isDefined()
        {
            // Reports the component as defined unconditionally; the check on required values is
            // done by Valid.
            return true;
        }

        protected override void initializeCalculations(int index)
        {
            // Caches the segment's curve type; finalizeCalculations copies the same input value to
            // the output reflection.
            m_CurveType = m_inputReflections.items(index).CurveType;
        }

        protected override float getJerkPercentage(int index)
        {
            float fJp = m_inputReflections.items(index).getSIValue(
                (int)Reflection.JERK_PERCENTAGE_INDEX);
            // The local fJp hides the field. The raw percentage is returned, while the field
            // receives it divided by 200, so 50 gives 0.25.
            this.fJp = fJp / 200;
            return fJp;
        }

        protected override float computeInitial_Velocity(int index)
        {
            float initialVelocity_sec =
               m_inputReflections.items(index).getSIValue(
               (int)Reflection.INITIAL_VELOCITY_INDEX);

            // Converts linear to angular velocity as v / r, so 0.5 m/s on a 0.05 m radius gives 10
            // rad/s. m_Radius is 0 until computeNonSegmentParameters runs, and float division by 0
            // then yields infinity or NaN rather than an exception.
            float initialVelocity_cycle = initialVelocity_sec / (m_Radius);
            return initialVelocity_cycle;

        }

        protected override float computeFinal_Velocity(int index)
        {
            float finalVelocity = m_inputReflections.items(index).getSIValue(
                (int)Reflection.FINAL_VELOCITY_INDEX);

            float finalVelocity_cycle = finalVelocity / (m_Radius);
            return finalVelocity_cycle;
        }

        protected override float computeDisplacement(int index)
        {
            float dispLength = m_inputReflections.items(index).getSIValue(
                (int)Reflection.DISPLACEMENT_INDEX);
            // Belt travel divided by the radius gives pulley rotation, so 0.2 m at a 0.05 m radius
            // is 4 rad.
            float selectedDispValue = dispLength / (m_Radius);
            return selectedDispValue;
        }

        protected override float computeAcceleration(int index)
        {
            float acc_td = m_inputReflections.items(index).getSIValue(
               (int)Reflection.ACCELERATION_INDEX);

            // Kept in a field because computeEfficiencyFactor and both total-torque methods reuse
            // it for this segment.
            m_Acceleration = acc_td / (m_Radius);

            // Refreshes m_NetAcceleration from this segment's load mass before
            // computeEfficiencyFactor uses it.
            computeNetAcceleration(index);
            return m_Acceleration;
        }

        /// <summary>
        /// Method computes Average Velocity of Conveyor
        /// </summary>
        /// <param name="index"></param>
        /// <returns>float : Value of m_AverageVelocity</returns>
        protected override float computeAverage_Velocity(int index)
        {
            // Reads m_finalReflections, so the output reflection for this index must already hold
            // its velocities. For example, 0 and 10 average to 5. The sign of the result decides
            // the friction direction and the efficiency branch in computeEfficiencyFactor.
            float initVel = ((Reflections)m_finalReflections).items(index).
                getSIValue((int)Reflection.INITIAL_VELOCITY_INDEX);
            float finalVel = ((Reflections)m_finalReflections).items(index).
                getSIValue((int)Reflection.FINAL_VELOCITY_INDEX);
            m_AverageVelocity = (initVel + finalVel) / 2;

            return m_AverageVelocity;
        }

        protected override float computeLoadInertia(int index)
        {
            float counterB = this.getSIValue(COUNTERBALANCE_MASS);

            float loadMass = m_inputReflections.items(index).getSIValue(
               (int)Reflection.LOAD_MASS_INDEX);

            // cumMass is always 0 here, so the total is the load mass plus the counterbalance
            // mass.
            float cumMass = 0;
            float totalLoadMass = loadMass + cumMass + counterB;

            // Mass is reflected to the pulley as m·r², so 15 kg at a 0.05 m radius adds 0.0375
            // kg·m². The fixed drive-train inertia from computeNonSegmentParameters is added on
            // top.
            m_LoadInertia = (totalLoadMass * m_Radius * m_Radius) + m_MSConveyorInertia;

            return m_LoadInertia;
        }

        protected virtual void computeNetAcceleration(int index)
        {
            float counterB = this.getSIValue(COUNTERBALANCE_MASS);

            float loadMass = m_inputReflections.items(index).getSIValue(
               (int)Reflection.LOAD_MASS_INDEX);

            float cumMass = 0;

            // Net acceleration is (counterbalance − load·sin(angle))·GRAVITY / (counterbalance +
            // load). With a 10 kg counterbalance, a 5 kg load and a level belt, this gives
            // 10·GRAVITY/15. When both masses are 0 the result is forced to 0 instead of 0/0
            // producing NaN. Math.Sin takes radians.
            float TotalMass = loadMass + cumMass;

            ///For verification PMT-14329
            if((TotalMass==0)&&(counterB==0)) m_NetAcceleration =0;
            else m_NetAcceleration = (counterB - TotalMass * (float)Math.Sin(m_Angle)) * GRAVITY / (counterB + TotalMass);
        }
        
        protected override float computeTotal_Inertia(int index)
        {
            // Recomputes the load inertia so m_LoadInertia matches this segment. Effective inertia
            // equals it, and the total adds COUPLING_INERTIA.
            computeLoadInertia(index);                       
            m_effInertia = m_LoadInertia;

            m_totInertia = m_effInertia + this.getSIValue("COUPLING_INERTIA");
            return m_totInertia;
        }

        protected override float computeThrust_Torque( int index )
        {
            // Overwrites the stored value with the scaled one. computeEfficiencyFactor sets the
            // unscaled value afresh for each segment.
            m_thrustTorque = m_thrustTorque * m_EfficiencyFactor;
            
            return m_thrustTorque;
        }

        protected override float computePeak_Thrust_Torque( int index )
        {
            // This scaled peak value is what computePeak_Total_Torque adds.
            m_peakThrustTorque = m_peakThrustTorque * m_EfficiencyFactor;

            return m_peakThrustTorque;
        }

        protected override float computeRMS_Thrust_Torque( int index )
        {
            // This scaled RMS value is what computeRMS_Total_Torque adds.
            m_rmsThrustTorque = m_rmsThrustTorque * m_EfficiencyFactor;

            return m_rmsThrustTorque;
        }

        protected override float computeGravitational_Torque( int index )
        {
            // Both total-torque methods add this scaled gravity torque.
            m_graTorque = m_graTorque * m_EfficiencyFactor;

            return m_graTorque;
        }

        protected override float computeFriction_Torque( int index )
        {
            // computeLoad_Loss_Torque adds this scaled friction torque.
            m_fricTorque = m_fricTorque * m_EfficiencyFactor;

            return m_fricTorque;
        }

        protected override float computeAcceleration_Torque( int index )
        {
           
            // Returned without the efficiency factor; computeAcceleration_Loss_Torque reports the
            // loss share separately.
            return m_AccTorque;
        }

        protected override float computePeak_Acceleration_Torque( int index )
        {
            // The peak factor is 1/(1 − fJp). A 50% jerk gives fJp 0.25 and a factor of about
            // 1.333, and a jerk percentage of 200 makes the divisor 0.
            float peakAccfactor = 1f / (1 - fJp);
            float peakAccTorque = m_AccTorque * peakAccfactor;
            return peakAccTorque;
        }

        protected override float computeRMS_Acceleration_Torque( int index )
        {
            // With fJp 0.25 the RMS factor is 1.333 × sqrt((3 − 1)/3), about 1.333 × 0.816, or
            // roughly 1.089.
            float rmsAccFactor = (1f / (1 - fJp)) * (float)Math.Sqrt((3 - 4 * fJp) / 3);
            float rmsAccTorque = m_AccTorque * rmsAccFactor;
            return rmsAccTorque;
        }

        protected override float computeAcceleration_Loss_Torque( int index )
        {
            // At 80% efficiency while motoring the factor is 1.25, so the loss is 0.25 ×
            // m_AccTorque. While regenerating the factor is 0.8 and the loss is negative.
            float accLossTorque = m_AccTorque * (this.m_EfficiencyFactor - 1);

            return accLossTorque;
        }

        protected override float computeLoad_Loss_Torque( int index )
        {
            // Adds this stage's scaled friction to the friction already stored in the output
            // reflection for the segment.
            float friction = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflection.FRICTION_TORQUE_INDEX);
            float loadLoss = friction + m_fricTorque;

            return loadLoss;
        }

        protected override float computePeak_Total_Torque( int index )
        {
            float loadLoss = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflection.LOAD_LOSS_TORQUE_INDEX);
            float gravityTorque = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflection.GRAVITATIONAL_TORQUE_INDEX);

            // Coupling inertia times angular acceleration, because m_totInertia − m_effInertia
            // equals COUPLING_INERTIA. Both values come from computeTotal_Inertia.
            float addendum = (m_totInertia - m_effInertia) * m_Acceleration;

            // Combines the load loss and gravity already stored in the output reflection with this
            // stage's scaled peak thrust and gravity torques.
            float peakTotal = loadLoss + m_peakThrustTorque + gravityTorque + m_graTorque + addendum;
            return peakTotal;
        }

        protected override float computeRMS_Total_Torque( int index )
        {
            float accLossTorque = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflection.ACCELERATION_LOSS_TORQUE_INDEX);
            float loadLoss = ((Reflections)m_finalReflections).items(index).getSIValue((int)Reflection.LOAD_LOSS_TORQUE_INDEX);
            float addendum = (m_totInertia - m_effInertia) * m_Acceleration;

            // Uses the stored acceleration loss where the peak total uses stored gravity, plus
            // this stage's scaled RMS thrust and gravity.
            float rmsTotal = loadLoss + m_rmsThrustTorque + accLossTorque + m_graTorque + addendum;
            return rmsTotal;
        }

        protected override void finalizeCalculations(int index)
        {
            ((Reflections)m_finalReflections).items(index).CurveType = m_inputReflections.items(index).CurveType;
        }

        protected override void computeEfficiencyFactor(int index)
        {
            // Each efficiency-factor reflection value is multiplied by m_Radius to give the thrust
            // torques that the scaling methods adjust later.
            m_thrustTorque = m_inputReflections.items(index).getSIValue((int)Reflection.EFFICIENCY_FACTOR_INDEX) * m_Radius;
            m_peakThrustTorque = m_inputReflections.items(index).getSIValue((int)Reflection.PEAK_EFFICIENCY_FACTOR_INDEX) * m_Radius;
            m_rmsThrustTorque = m_inputReflections.items(index).getSIValue((int)Reflection.RMS_EFFICIENCY_FACTOR_INDEX) * m_Radius;
            float counterB = this.getSIValue(COUNTERBALANCE_MASS);

            float loadMass = m_inputReflections.items(index).getSIValue(
               (int)Reflection.LOAD_MASS_INDEX);

            float cumMass = 0;

            // Holds the load mass (cumMass is 0) and is used as a mass in the gravity and friction
            // terms.
            float loadInertia = loadMass + cumMass;

            // A positive net acceleration gives a negative torque. For example, 15 kg total, a net
            // 2 m/s² and a 0.05 m radius give −1.5 N·m.
            m_graTorque = -(loadInertia + counterB) * m_NetAcceleration * m_Radius;
            
            // Friction torque is μ·m·GRAVITY·cos(angle)·r. The sign correction after it gives the
            // torque the sign of the average velocity, and makes it 0 when that velocity is 0.
            m_fricTorque = this.getSIValue("COF_FRICTION") * loadInertia *
                GRAVITY * (float)Math.Cos(m_Angle) * m_Radius;

            // Updating the friction torque direction based on the average velocity
            if (m_AverageVelocity < 0)
            {
                m_fricTorque = -1.0f * m_fricTorque;
            }
            else if (m_AverageVelocity == 0)
            {
                m_fricTorque = 0;
            }
                        
            // Needs m_effInertia and m_Acceleration from computeTotal_Inertia and
            // computeAcceleration for the same segment.
            m_AccTorque = m_effInertia * m_Acceleration;

            // Sum of the unscaled torques; its sign relative to the average velocity selects the
            // efficiency branch.
            float val = m_AccTorque + m_fricTorque + m_graTorque + m_rmsThrustTorque;

            // When the torque and velocity have the same sign, power flows to the load and the
            // factor is 100/EFFICIENCY (80 gives 1.25). When the signs are opposite the factor is
            // EFFICIENCY/100 (0.8). When the product is 0 the factor is 1.
            if ((val * m_AverageVelocity) > 0)
                m_EfficiencyFactor = 100 / this.getSIValue("EFFICIENCY");
            else if ((val * m_AverageVelocity) < 0)
                m_EfficiencyFactor = this.getSIValue("EFFICIENCY") / 100;
            else
                m_EfficiencyFactor = 1;

        }

        protected override void computeNonSegmentParameters()
        {
            float beltMass = this.getSIValue("BELT_MASS");

            // Every per-segment linear-to-angular conversion uses this radius of the driver
            // pulley.
            m_Radius = this.getSIValue("DRIVER_DIAMETER") / 2;
            // Belt mass is reflected as m·r², so 2 kg at 0.05 m gives 0.005 kg·m².
            float conveyorMassTorque = beltMass * m_Radius * m_Radius;
            
            float m_IdlerReflection = 1.0f;
            float IdlerInertia = 0;
            float reflectionRatio = 0;
            
            // Idler inertia counts only when both the idler diameter and the idler inertia are
            // positive. It is reflected by (driver/idler)², so a 0.1 m driver and a 0.05 m idler
            // multiply it by 4.
            if ((this.getSIValue("IDLER_DIAMETER") > 0) && (this.getSIValue("IDLER_INERTIA") > 0))
            {
                reflectionRatio = this.getSIValue("DRIVER_DIAMETER") / this.getSIValue("IDLER_DIAMETER");
                m_IdlerReflection = reflectionRatio * reflectionRatio;

                IdlerInertia = this.getSIValue("IDLER_INERTIA") * m_IdlerReflection;
            }
            else
            {
                reflectionRatio = this.getSIValue("DRIVER_DIAMETER") / this.getSIValue("DRIVEN_DIAMETER");
                m_IdlerReflection = 1;
                IdlerInertia = 0;
            }

            // Recomputed as driver/driven in every case, so the drum reflection never uses the
            // idler ratio.
            reflectionRatio = this.getSIValue("DRIVER_DIAMETER") / this.getSIValue("DRIVEN_DIAMETER");

            float m_DrumReflection = reflectionRatio * reflectionRatio;

            float drumInertia = this.getSIValue("DRIVEN_INERTIA") * m_DrumReflection;
            float driverInertia = this.getSIValue("DRIVER_INERTIA");

            float inertia = driverInertia + drumInertia + conveyorMassTorque + IdlerInertia;

            m_MSConveyorInertia = inertia;

            // The starting factor takes the motoring branch; computeEfficiencyFactor replaces it
            // for each segment.
            m_EfficiencyFactor = 100 / this.getSIValue("EFFICIENCY");

            // Fed to Math.Sin and Math.Cos, so the value is treated as radians.
            m_Angle = this.getSIValue("ORIENTATION");
            
        }

        protected override void initializeParameters()
        {
            // Base parameters are set up first, then the counterbalance mass is added to the same
            // table under its constant key.
            base.initializeParameters();
            Parameter param = null;
            
            param = new Parameter(COUNTERBALANCE_MASS, (int)ParameterType.MASS_TYPE, "", 0, UnitSelection.getDefaultUnitID((int)ValueType.MASS_UNIT_ID), (int)ValueType.MASS_UNIT_ID,false);
            m_objHash[COUNTERBALANCE_MASS] = param;
            param = null;
        }
    }
}
