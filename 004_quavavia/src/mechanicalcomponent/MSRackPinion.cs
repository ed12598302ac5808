/*
 * Reflects a rack's linear motion to the pinion shaft for each segment, with a counterbalance mass
 * acting against the load. Velocities, displacement and acceleration are divided by the pinion
 * radius, and forces are multiplied by it. computeNonSegmentParameters sets m_radius, a fixed
 * pinion inertia (rack mass at the radius plus INERTIA_PINION), the default efficiency and the
 * angle; every segment method uses m_radius, so this setup must run first. Per segment,
 * computeAcceleration, computeTotal_Inertia and computeAverage_Velocity fill the fields that
 * computeEfficiencyFactor turns into torques and a power-flow factor. The torque getters then
 * scale those fields in place, and the totals add values already stored in m_finalReflections.
 */
#region Using
using System;
using sellaro.mechanicalcomponent;
using sellaro.units;
using sellaro.sizing;
using sellaro.motionprofile;
using quavavia.accessories;
#endregion

namespace quavavia.mechanicalcomponent
{
    public class MSRackPinion : RackPinion
    {
        public const string COUNTERBALANCE_MASS = "COUNTERBALANCE_MASS";

        private float m_LoadInertia = 0;
        private float m_MSRackPinionInertia;
        /// <summary>
        /// computeNonSegmentParameters overwrites this initial -1 with 100/EFFICIENCY before any
        /// segment is computed.
        /// </summary>
        private float m_EfficiencyFactor = -1; //Factor defining the relationship between input & output power.
        private double m_Angle;
        private string m_CurveType;
        private float m_AccTorque; // computed in Computefactors function
        private float m_fricTorque;
        private float m_graTorque;
        private float m_thrustTorque;
        private float m_peakThrustTorque;
        private float m_rmsThrustTorque;
        private float fJp = 0;
        private float m_AverageVelocity;
        /// <summary>
        /// Half of DIAMETER_PINION. Every conversion in this class divides or multiplies by it.
        /// </summary>
        private float m_radius;
        private float m_Acceleration;

        private float m_totInertia;
        private float m_effInertia;
        private float m_NetAcceleration;

        /// <summary>
        /// Both values are divisors elsewhere (100/EFFICIENCY and division by m_radius), so the
        /// component is valid only when both are positive.
        /// </summary>
        public override bool Valid
        {
            get
            {
                bool blnValid = false;
                blnValid = (getSIValue("EFFICIENCY") > 0  &&  getSIValue("DIAMETER_PINION") > 0);
                return blnValid;
            }
        }
        /// <summary>
        /// This class always reports itself as defined, whatever its parameter values.
        /// </summary>
        public override bool isDefined()
        {
            return true;
        }


        protected override void initializeCalculations(int index)
        {
            m_CurveType = m_inputReflections.items(index).CurveType;

        }
        //MSLS JERK %.
        protected override float getJerkPercentage(int index)
        {
            float temp = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.JERK);
            fJp = temp / 200;
            return temp;
        }
        protected override float computeInitial_Velocity(int index)
        {
            // Take  Initial Velocity from Input Reflections and Update it here...
            float initialVelocity = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.INITIAL_VELOCITY);
            // Example: DIAMETER_PINION 0.05 m gives radius 0.025 m, so a linear velocity of 0.5
            // m/s becomes 20 rad/s.
            float temp = initialVelocity / m_radius;
            return temp;
        }
        protected override float computeFinal_Velocity(int index)
        {
            // Take  Final Velocity from Input Reflections and Update it here...
            float finalVelocity = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.FINAL_VELOCITY);
            float temp = finalVelocity / m_radius;
            return temp;
        }
        protected override float computeDisplacement(int index)
        {
            // Take  displacement from Input Reflections and Update it here...
            float displacement = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.DISPLACEMENT);
            float temp = displacement / m_radius;
            return temp;
        }
        protected override float computeAcceleration(int index)
        {
            // Take  Acceleration from Input Reflections and Update it here...
            float accel = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.ACCELERATION);
            m_Acceleration = accel / m_radius;
            // computeEfficiencyFactor reads m_Acceleration and m_NetAcceleration, so this must run
            // before it within a segment.
            computeNetAcceleration(index);
            return m_Acceleration;
        }
        protected virtual void computeNetAcceleration(int index)
        {
            float mass1 = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.PAYLOAD_MASS);
            float mass2 = 0;
            float mass3 = getSIValue("RACK_MASS");
            float mass4 = getSIValue(COUNTERBALANCE_MASS);
            // mass2 is 0, so the moving mass is the payload plus RACK_MASS, and the counterbalance
            // pulls against it.
            float mass = mass1 + mass2 + mass3;

            // When both masses are zero the denominator below would be zero, so the net
            // acceleration is set to 0.
            if (mass == 0 && mass4 == 0)
            {
                m_NetAcceleration = 0;
                return;

            }
            else
            {
                // Example: 10 kg moving mass, no counterbalance and angle π/2 give -GRAVITY; a
                // counterbalance equal to the mass gives 0 at π/2.
                m_NetAcceleration = (mass4 - mass * (float)Math.Sin(m_Angle)) * GRAVITY / (mass4 + mass);
            }

        }

        protected override float computeAverage_Velocity(int index)
        {
            // Reads from m_finalReflections, so this segment's converted velocities must already
            // be stored there. The sign of the mean drives friction and power-flow direction.
            float v1 = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.INITIAL_VELOCITY);
            float v2 = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.FINAL_VELOCITY);
            m_AverageVelocity = (v1 + v2) / 2;

            return m_AverageVelocity;
        }
        protected override float computeLoadInertia(int index)
        {

            float mass1 = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.PAYLOAD_MASS);
            float mass2 = 0;
            float mass3 = getSIValue(COUNTERBALANCE_MASS);
            // RACK_MASS is not added here because it is already part of m_MSRackPinionInertia.
            float mass = mass1 + mass2 + mass3;

            // ****************************************************   
            // Load Interia caluclated as -----

            //  Load inertia = Total Load * R ^2  + Rack Pinion Inertia
            //*****************************************************


            float temp = mass * m_radius * m_radius + m_MSRackPinionInertia;
            m_LoadInertia = temp;
            return temp;

        }
        protected override float computeTotal_Inertia(int index)
        {
            computeLoadInertia(index);
            m_effInertia = m_LoadInertia;
            // Only COUPLING_INERTIA lies on the drive side, so m_totInertia - m_effInertia equals
            // it in the total torques.
            m_totInertia = m_effInertia + getSIValue("COUPLING_INERTIA");
            return m_totInertia;
        }
        protected override float computeThrust_Torque(int index)
        {
            // Scales the field in place, so a second call within a segment would apply the factor
            // twice. The peak, RMS, gravity and friction getters behave the same way.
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

            // Example: JERK 50 gives fJp 0.25 and k ≈ 1.333. JERK must stay below 200 for k to
            // stay finite.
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
            // Positive when the motor drives (factor above 1) and negative when the load
            // back-drives (factor below 1).
            return temp;
        }
        protected override float computeLoad_Loss_Torque(int index)
        {
            // Needs the acceleration loss torque already stored for this segment. Unlike the lead
            // screw, no preload torque is added.
            float temp = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.ACCELERATION_LOSS_TORQUE);
            // Adds m_fricTorque as it currently stands; it is the scaled value only if
            // computeFriction_Torque has already run.
            float lTor = temp + m_fricTorque;
            return lTor;
        }
        protected override float computePeak_Total_Torque(int index)
        {
            float temp = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.LOAD_LOSS_TORQUE);
            // Despite its name, this local holds the stored peak acceleration torque.
            float peakThrust = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.PEAK_ACCELERATION_TORQUE);
            float accelLoss = (m_totInertia - m_effInertia) * m_Acceleration;
            temp = temp + m_peakThrustTorque + peakThrust + m_graTorque + accelLoss;
            return temp;
        }
        protected override float computeRMS_Total_Torque(int index)
        {
            // Here temp holds the RMS acceleration torque and the local named peakThrust holds the
            // load loss torque. The sum matches the peak total's terms with the RMS thrust in
            // place of the peak thrust.
            float temp = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.RMS_ACCELERATION_TORQUE);
            float peakThrust = ((Reflections)m_finalReflections).items(index).getSIValue((int)enumTags.TagIDs.LOAD_LOSS_TORQUE);
            float accelLoss = (m_totInertia - m_effInertia) * m_Acceleration;

            temp = m_rmsThrustTorque + peakThrust + temp + m_graTorque + accelLoss; ;
            return temp;
        }

        /// <summary>
        /// Copies the input curve type onto the output reflection so it stays with the segment.
        /// </summary>
        protected override void finalizeCalculations(int index)
        {
            ((Reflections)m_finalReflections).items(index).CurveType = m_inputReflections.items(index).CurveType;
        }

        protected override void computeEfficiencyFactor(int index)
        {
            // Add Thrust losses to overall friction losses
            m_thrustTorque = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.THRUST_FORCE) * m_radius;
            m_peakThrustTorque = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.PEAK_THRUST_FORCE) * m_radius;
            m_rmsThrustTorque = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.RMS_THRUST_FORCE) * m_radius;

            float mass1 = m_inputReflections.items(index).getSIValue((int)enumTags.TagIDs.PAYLOAD_MASS);
            float mass2 = 0;
            float mass3 = getSIValue("RACK_MASS");
            float mass4 = getSIValue(COUNTERBALANCE_MASS);
            float mass = mass1 + mass2 + mass3;

            // Add Gravitational Torque 

            m_graTorque = -1 * (mass + mass4) * m_NetAcceleration * m_radius;

            // Add friction losses
            m_fricTorque = mass * GRAVITY * (float)Math.Cos(m_Angle) * getSIValue("COF_FRICTION") * m_radius;
            // Friction takes the sign of the mean velocity and is zero when that mean is exactly
            // zero.
            if (m_AverageVelocity < 0)
                m_fricTorque = -1 * m_fricTorque;

            else if (m_AverageVelocity == 0)
            {
                m_fricTorque = 0;

            }

            // Add Acceleration Torque to this equation

            m_AccTorque = m_effInertia * m_Acceleration;

            // Uses the still-unscaled RMS thrust, friction and gravity torques.
            float d = m_AccTorque + m_fricTorque + m_graTorque + m_rmsThrustTorque;

            // A positive torque·velocity product means the motor supplies power and must cover
            // losses; a negative product means the load back-drives; zero keeps a factor of 1.
            if (d * m_AverageVelocity > 0)
                m_EfficiencyFactor = 100 / getSIValue("EFFICIENCY"); //[This is for + Power Flow].
            else if (d * m_AverageVelocity < 0)
                m_EfficiencyFactor = getSIValue("EFFICIENCY") / 100; //[This is for - Power Flow]
            else
                m_EfficiencyFactor = (float)1.0;

        }

        protected override void computeNonSegmentParameters()
        {
            float temp1 = getSIValue("RACK_MASS");
            // Example: DIAMETER_PINION 0.05 m gives m_radius 0.025 m.
            m_radius = getSIValue("DIAMETER_PINION") / 2;
            float temp2 = temp1 * m_radius * m_radius;
            float temp5 = temp2;
            // The rack moves with the pinion surface, so its mass at the pinion radius is added to
            // the pinion's own inertia once for all segments.
            m_MSRackPinionInertia = temp5 + getSIValue("INERTIA_PINION");
            float temp4 = 100 / getSIValue("EFFICIENCY");
            // This is only the default; computeEfficiencyFactor overwrites it for each segment.
            m_EfficiencyFactor = temp4;
            m_Angle = getSIValue("ORIENTATION");
        }
        protected override void initializeParameters()
        {
            base.initializeParameters();
            // Registers the counterbalance mass as a numeric parameter that defaults to 0 in the
            // default mass unit.
            Parameter tmp = new Parameter(COUNTERBALANCE_MASS, (int)enumParameterType.NUMERIC, "", 0, UnitSelection.getDefaultUnitID((int)enumUnitType.MASS), (int)enumUnitType.MASS, false);
            m_objHash[COUNTERBALANCE_MASS] = tmp;
            tmp = null;
        }

    }
}
