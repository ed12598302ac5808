/*
 * Converts each segment's linear motion into motor-side quantities for a lead screw that can also
 * carry a table mass and a counterbalance mass. computeNonSegmentParameters sets m_TorqueFactor =
 * 2π/PITCH, the default efficiency and the angle, and every per-segment conversion uses that
 * factor. Within a segment, computeAcceleration stores the angular and net gravity accelerations,
 * computeTotal_Inertia stores the reflected inertia and computeAverage_Velocity stores the mean
 * velocity. computeEfficiencyFactor then combines these into unscaled thrust, gravity, friction
 * and acceleration torques and picks a power-flow factor. The torque getters scale those stored
 * fields in place, and the loss and total methods add them to values already written to
 * m_finalReflections.
 */
#region Using
using System;
using sellaro.mechanicalcomponent;
using sellaro.units;
using sellaro.sizing;
using quavavia.accessories;
using sellaro.motionprofile;
#endregion

namespace quavavia.mechanicalcomponent
{
    /// <summary>
    /// Per-segment results pass between the overrides only through the private fields below, so
    /// within a segment each method depends on the ones that fill the fields it reads.
    /// </summary>
    public class MSLeadScrew : LeadScrew
    {
        /// <summary>
        /// Keys under which initializeParameters registers the extra parameters in m_objHash;
        /// TABLE_MASS and COUNTERBALANCE_MASS are also read back with getSIValue in every mass sum.
        /// </summary>
        public const string PRELOAD_FORCE = "PRELOAD_FORCE";
        public const string TABLE_MASS = "TABLE_MASS";
        public const string COUNTERBALANCE_MASS = "COUNTERBALANCE_MASS";
        public const string SAFETY = "SAFETY";

        private float m_AccTorque; // computed in Computefactors function
        private float m_fricTorque;
        /// <summary>
        /// EFFICIENCY 90 gives about 1.111 when the motor drives the load, 0.9 when the load drives
        /// back, and 1 when no power flows.
        /// </summary>
        private float m_EfficiencyFactor; //Factor defining the relationship between input & output power.
        private float m_graTorque;
        private float m_thrustTorque;
        private float m_PlTorque = 0;
        private float m_totInertia;
        /// <summary>
        /// Holds only the reflected load inertia; m_totInertia - m_effInertia is the screw and
        /// coupling inertia, which the total torques add separately.
        /// </summary>
        private float m_effInertia;
        private float m_LoadInertia = 0;
        private float m_Acceleration;
        private float m_AverageVelocity;
        /// <summary>
        /// Example: PITCH 0.01 m gives about 628.3 rad/m, so 2 m/s² becomes about 1256.6 rad/s² at
        /// the screw, and 100 N needs about 0.159 N·m.
        /// </summary>
        private float m_TorqueFactor; // = 2xPI/pitch , Factor for calculating Torque.
        /// <summary>
        /// ORIENTATION in SI units, passed straight to Math.Sin and Math.Cos, so it is in radians.
        /// </summary>
        private float m_Angle;
        private float m_NetAcceleration;

        /// <summary>
        /// Set from JERK by getJerkPercentage and read by the peak and RMS acceleration torques, so
        /// it must be refreshed for a segment before those run.
        /// </summary>
        private float fJp = 0;
        //Jerk parameter

        private float m_peakThrustTorque = 0;
        private float m_rmsThrustTorque = 0;

        private string m_CurveType;
        protected virtual void computePL_Torque()
        {
        }

        protected virtual void computeSafety()
        {
        }


        protected override void initializeCalculations(int index)
        {
            m_CurveType = m_inputReflections.items(index).CurveType;
        }
        //MSLS JERK %.
        protected override float getJerkPercentage(int index)
        {
            float temp = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.JERK);
            // Example: JERK 50 gives fJp 0.25. The caller still receives the raw percentage.
            fJp = temp / 200;
            return temp;
        }
        protected override float computeAcceleration(int index)
        {
            // Take  Acceleration from Input Reflections and Update it here...

            float accel = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.ACCELERATION);
            // computeEfficiencyFactor reads m_Acceleration and m_NetAcceleration, so this has to
            // run first within a segment.
            m_Acceleration = accel * m_TorqueFactor;
            computeNetAcceleration(index);
            return m_Acceleration;
        }

        protected virtual void computeNetAcceleration(int index)
        {
            // The counterbalance is kept out of the load sum because it pulls against the load.
            float load = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.PAYLOAD_MASS)
                + getSIValue("CAR_MASS") + getSIValue(TABLE_MASS);
            float counterBalance = getSIValue(COUNTERBALANCE_MASS);


            // When both masses are zero the denominator below would be zero, so the net
            // acceleration is set to 0 instead.
            if (load == 0 && counterBalance == 0)
            {
                m_NetAcceleration = 0;
                return;

            }
            else
            {
                // Example: a 10 kg load with no counterbalance at angle π/2 gives -GRAVITY; a
                // counterbalance equal to the load at π/2 gives 0.
                m_NetAcceleration = (counterBalance - load * (float)Math.Sin(m_Angle)) * GRAVITY / (counterBalance + load);
            }
        }

        protected override float computeAverage_Velocity(int index)
        {
            // Reads from m_finalReflections, so this segment's velocities must already be stored
            // there. The sign of the mean decides friction, preload and power-flow direction.
            float v1 = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.INITIAL_VELOCITY);
            float v2 = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.FINAL_VELOCITY);
            m_AverageVelocity = (v1 + v2) / 2;

            return m_AverageVelocity;
        }
        protected override void computeEfficiencyFactor(int index)
        {
            float branchThrust = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.THRUST_FORCE);
            float branchpThrust = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.PEAK_THRUST_FORCE);
            float branchrThrust = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.RMS_THRUST_FORCE);

            // LS_THRUST is added to each of the three thrust variants before they are divided by
            // m_TorqueFactor.
            float sliderThrust = this.getSIValue("LS_THRUST");

            m_thrustTorque = (branchThrust + sliderThrust) / m_TorqueFactor;
            m_peakThrustTorque = (branchpThrust + sliderThrust) / m_TorqueFactor;
            m_rmsThrustTorque = (branchrThrust + sliderThrust) / m_TorqueFactor;


            // Add Gravitational Torque 
            float payload = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.PAYLOAD_MASS);
            // Friction uses only this moving mass; the gravity torque also includes the
            // counterbalance.
            float mass = payload + getSIValue("CAR_MASS") + getSIValue(TABLE_MASS);
            float mass1 = getSIValue(COUNTERBALANCE_MASS);
            // In the vertical 10 kg example the net acceleration is -GRAVITY, so this gives
            // +10·GRAVITY/m_TorqueFactor, the torque that holds the load up.
            m_graTorque = -1 * (mass + mass1) * m_NetAcceleration / m_TorqueFactor;

            // Add friction losses
            m_fricTorque = mass * GRAVITY * (float)Math.Cos(m_Angle) * getSIValue("COF_FRICTION") / m_TorqueFactor;
            // Friction takes the sign of the mean velocity and is zero when that mean is exactly
            // zero.
            if (m_AverageVelocity < 0)
                m_fricTorque = -1 * m_fricTorque;
            else if (m_AverageVelocity == 0)
                m_fricTorque = 0;

            // Add Acceleration Torque to this equation

            m_AccTorque = m_effInertia * m_Acceleration;

            // The power-sign test uses the still-unscaled RMS thrust, friction and gravity
            // torques.
            float sum = m_AccTorque + m_fricTorque + m_graTorque + m_rmsThrustTorque;

            // A positive torque·velocity product means the motor delivers power and must cover
            // losses. A negative product means the load back-drives and the losses reduce the
            // torque.
            if (sum * m_AverageVelocity > 0)
                m_EfficiencyFactor = 100 / getSIValue("EFFICIENCY"); //[This is for + Power Flow].
            else if (sum * m_AverageVelocity < 0)
                m_EfficiencyFactor = getSIValue("EFFICIENCY") / 100; //[This is for - Power Flow]
            else
                m_EfficiencyFactor = (float)1.0;
        }

        protected override float computeLoadInertia(int index)
        {
            
            float temp3 = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.PAYLOAD_MASS)
                + getSIValue("CAR_MASS") + getSIValue(TABLE_MASS) + getSIValue(COUNTERBALANCE_MASS);

            // Equals mass·(PITCH/2π)². For 10 kg on a 0.01 m pitch this is about 2.53e-5 kg·m².
            // The counterbalance is included because it moves with the load.
            m_LoadInertia = temp3 / (m_TorqueFactor * m_TorqueFactor);
            return m_LoadInertia;

        }
        protected override float computeTotal_Inertia(int index)
        {
            computeLoadInertia(index);
            m_effInertia = m_LoadInertia;
            // Only m_effInertia feeds m_AccTorque. INERTIA and COUPLING_INERTIA enter the totals
            // through accelLoss.
            m_totInertia = m_effInertia + getSIValue("INERTIA") + getSIValue("COUPLING_INERTIA");
            return m_totInertia;

        }
        protected override float computeThrust_Torque(int index)
        {
            // Scales the field in place, so a second call in the same segment would apply the
            // factor twice. The peak, RMS, gravity and friction getters work the same way.
            m_thrustTorque = m_thrustTorque * m_EfficiencyFactor;
            return m_thrustTorque;
        }
        protected override float computePeak_Thrust_Torque(int index)
        {
            m_peakThrustTorque = m_peakThrustTorque * m_EfficiencyFactor;
            return m_peakThrustTorque;
        }
        protected override float computeRMS_Thrust_Torque(int index)
        {
            m_rmsThrustTorque = m_rmsThrustTorque * m_EfficiencyFactor;
            return m_rmsThrustTorque;
        }
        protected override float computeGravitational_Torque(int index)
        {
            m_graTorque = m_graTorque * m_EfficiencyFactor;
            return m_graTorque;
        }
        protected override float computeFriction_Torque(int index)
        {
            m_fricTorque = m_fricTorque * m_EfficiencyFactor;
            return m_fricTorque;
        }
        protected override float computeAcceleration_Torque(int index)
        {
            return m_AccTorque;
        }

        protected override float computePeak_Acceleration_Torque(int index)
        {
            // Based on Jerk fJp
            // This factor is 1 when fJp = 0 and grows with the jerk percentage
            //
            float k = (1 / (1 - fJp));    // maginitude of peak acceleration torque in this case is mutiplied

            // Example: fJp 0.25 gives k ≈ 1.333. JERK must stay below 200 for k to stay finite.
            float temp = m_AccTorque * k;
            return temp;

        }
        protected override float computeRMS_Acceleration_Torque(int index)
        {

            // This factor is 1 when jerk percantage fJp = 0,  
            // and is maginitude of RMS acceleration torque in this case is mutiplied

            float k = (float)(1 / (1 - fJp)) * (float)Math.Sqrt((3 - 4 * fJp) / 3);
            // With fJp 0.25 this factor is 1.333·√(2/3) ≈ 1.089; with fJp 0 it is 1.
            float temp = m_AccTorque * k;
            return temp;
        }

        protected override float computeAcceleration_Loss_Torque(int index)
        {

            // loss by additional motor torque due to efficiency factor 
            float temp = m_AccTorque * (m_EfficiencyFactor - 1);
            // Extra motor torque caused by the efficiency factor: a factor of 1.111 adds about 11
            // % of m_AccTorque, and a factor of 0.9 makes this negative.
            return temp;
        }
        protected override float computeLoad_Loss_Torque(int index)
        {
            // Depends on the acceleration loss torque for this segment already being stored in
            // m_finalReflections.
            float temp = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.ACCELERATION_LOSS_TORQUE);
            m_PlTorque=this.getSIValue("PL_TORQUE");

            // The preload torque follows the same direction rule as friction.
            if (m_AverageVelocity < 0)
                m_PlTorque = -1 * m_PlTorque;
            else if (m_AverageVelocity == 0)
                m_PlTorque = 0;

            // Adds m_fricTorque as it currently stands; it is the scaled value only if
            // computeFriction_Torque has already run.
            temp = m_PlTorque + temp + m_fricTorque;
            return temp;
        }

        protected override float computePeak_Total_Torque(int index)
        {
            float temp = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.LOAD_LOSS_TORQUE);
            // Despite its name, this local holds the stored peak acceleration torque.
            float peakThrust = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.PEAK_ACCELERATION_TORQUE);
            // The screw and coupling inertia times the angular acceleration. This term is not
            // multiplied by the efficiency factor.
            float accelLoss = (m_totInertia - m_effInertia) * m_Acceleration;
            temp = temp + m_peakThrustTorque + peakThrust + m_graTorque + accelLoss;
            return temp;
        }
        protected override float computeRMS_Total_Torque(int index)
        {
            float temp = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.LOAD_LOSS_TORQUE);
            float accelLoss = (m_totInertia - m_effInertia) * m_Acceleration;
            float peakThrust = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.RMS_ACCELERATION_TORQUE);
            temp = temp + m_rmsThrustTorque + peakThrust + m_graTorque + accelLoss;
            return temp;
        }
        protected override void computeNonSegmentParameters()
        {
            // Both hooks are empty and virtual in this class, so they do nothing unless a subclass
            // overrides them.
            computePL_Torque();
            computeSafety();
            m_TorqueFactor = 2 * PI / getSIValue("PITCH");
			// This is only the default; computeEfficiencyFactor overwrites it for each segment.
			m_EfficiencyFactor =100/ getSIValue("EFFICIENCY");
            m_Angle = getSIValue("ORIENTATION");
            // Runs after the factor, efficiency and angle are set, so anything base computes here
            // sees the current values.
            base.computeNonSegmentParameters();

        }
        protected override void initializeParameters()
        {
            base.initializeParameters();
            // Each added parameter is numeric, defaults to 0 and uses the default unit of its own
            // unit type.
            Parameter tmp = new Parameter(PRELOAD_FORCE, (int)enumParameterType.NUMERIC, "", 0, UnitSelection.getDefaultUnitID((int)enumUnitType.FORCE), (int)enumUnitType.FORCE, false);
            Parameter tmp1 = new Parameter(TABLE_MASS, (int)enumParameterType.NUMERIC, "", 0, UnitSelection.getDefaultUnitID((int)enumUnitType.MASS), (int)enumUnitType.MASS, false);
            Parameter tmp2 = new Parameter(COUNTERBALANCE_MASS, (int)enumParameterType.NUMERIC, "", 0, UnitSelection.getDefaultUnitID((int)enumUnitType.MASS), (int)enumUnitType.MASS, false);
            Parameter tmp3 = new Parameter(SAFETY, (int)enumParameterType.NUMERIC, "", 0, UnitSelection.getDefaultUnitID((int)enumUnitType.REALPERCENTAGE), (int)enumUnitType.REALPERCENTAGE, false);
            m_objHash[PRELOAD_FORCE] = tmp;
            m_objHash[TABLE_MASS] = tmp1;
            m_objHash[COUNTERBALANCE_MASS] = tmp2;
            m_objHash[SAFETY] = tmp3;
            tmp = null;
            tmp1 = null;
            tmp2 = null;
            tmp3 = null;
        }
    }
}
