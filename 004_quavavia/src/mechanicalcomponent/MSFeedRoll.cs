/*
 * Sizes a feed roll by reflecting linear motion and forces onto the driver shaft through the
 * driver radius. computeNonSegmentParameters derives the radius and a reflected roll inertia from
 * the diameters, the material mass and both roll inertias. The per-segment overrides then read
 * inputs from m_inputReflections by item number, divide linear values by the radius, and cache the
 * acceleration, inertia and torques in fields. computeEfficiencyFactor fills the torque fields
 * from the acceleration and effective inertia computed earlier for the same segment, so the
 * thrust, gravity, friction and acceleration getters return only what it stored. The total-torque
 * methods add loss and brake torques read back from m_finalReflections.
 */
using System;
using sellaro.sizing;
using sellaro.mechanicalcomponent;
using sellaro.units;

namespace quavavia.mechanicalcomponent
{
    public class MSFeedRoll : FeedRoll
    {
        public const string COUNTERBALANCE_MASS = "COUNTERBALANCE_MASS";
        public const string EFFICIENCY = "EFFICIENCY";
        public const string SAFETY = "SAFETY";
        public const string ORIENTATION = "ORIENTATION";

        /// <summary>
        /// Driver-side inertia of the roll train plus the material, set by
        /// computeNonSegmentParameters and added to each segment's load inertia in
        /// computeLoadInertia.
        /// </summary>
        private float  m_feedRollInertia;
        /// <summary>
        /// Angular acceleration of the current segment, set by computeAcceleration and reused by
        /// computeEfficiencyFactor and both total-torque methods.
        /// </summary>
        private float  m_Acceleration;
        private string m_CurveType;
        private float  m_AccTorque;
        private float  m_fricTorque;
        private float  m_graTorque;
        private float  m_thrustTorque;
        private float  m_peakThrustTorque;
        private float  m_rmsThrustTorque;
        private float  m_AverageVelocity;
        private float  m_Radius;
        private float m_LoadInertia = 0;
        /// <summary>
        /// m_effInertia holds the load inertia alone and m_totInertia adds COUPLING_INERTIA, so
        /// their difference is the coupling inertia used as an extra torque term in the totals.
        /// </summary>
        private float m_totInertia;
        private float m_effInertia;
        /// <summary>
        /// Half the jerk percentage as a fraction, set by getJerkPercentage; a jerk of 50 percent
        /// gives 0.25.
        /// </summary>
        private float fJp = 0;
        /// <summary>
        /// Requires both diameters to be positive, which also keeps the radius and the diameter
        /// ratio in computeNonSegmentParameters away from zero.
        /// </summary>
        public override bool Valid
        {
            get
            {
                bool bValid = false;
                bValid = (getSIValue("DRIVEN_DIAMETER") > 0 && getSIValue("DRIVER_DIAMETER") > 0);
                return bValid;
            }
        }

        public MSFeedRoll() : base()
        {
        }
        protected override void initializeParameters()
		{
			base.initializeParameters();
			// The four extra parameters are stored in m_objHash under the public constant keys;
			// the local variable names do not match the keys they end up under.
			Parameter objGearRMSVelocity = new Parameter(COUNTERBALANCE_MASS, 2, "", 0, UnitSelection.getDefaultUnitID((int)UnitTypes.MASS_UNIT), (int)UnitTypes.MASS_UNIT,false);
			Parameter objRatedInertiaRatio = new Parameter(EFFICIENCY, 2, "", 100, UnitSelection.getDefaultUnitID((int)UnitTypes.NOT_DEFINED), (int)UnitTypes.NOT_DEFINED,false);
			Parameter objAbsAccuracy = new Parameter(SAFETY, 2, "", 0, UnitSelection.getDefaultUnitID((int)UnitTypes.NOT_DEFINED), (int)UnitTypes.NOT_DEFINED,false);
			Parameter ObjOrientation = new Parameter(ORIENTATION, 2, "", 0, 2, (int)UnitTypes.TYPE_INT,false);

			m_objHash[COUNTERBALANCE_MASS] = objGearRMSVelocity;
			m_objHash[EFFICIENCY] = objRatedInertiaRatio;
			m_objHash[SAFETY] = objAbsAccuracy;
			m_objHash[ORIENTATION] = ObjOrientation;

			objGearRMSVelocity = null;
			objRatedInertiaRatio = null;
			objAbsAccuracy = null;
			ObjOrientation = null;
		}

        /// <summary>
        /// Returns true regardless of parameter values, so this check never stops the component.
        /// </summary>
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
            float fJerk = m_inputReflections.items(index).getSIValue(9);
            fJp = fJerk/200.0f;
            return fJerk;
        }
        /// <summary>
        /// Linear velocity divided by radius gives shaft speed, e.g. 0.5 m/s on a 0.05 m radius
        /// gives 10 rad/s; final velocity, displacement and acceleration get the same division.
        /// </summary>
        protected override float computeInitial_Velocity(int index)
        {
            float fVelocity = m_inputReflections.items(index).getSIValue(1);
            float fInitialTemp = fVelocity/m_Radius;
            return fInitialTemp;
        }
        protected override float computeFinal_Velocity(int index)
        {
            float fVelocity = m_inputReflections.items(index).getSIValue(2);
            float fFinalTemp = fVelocity/m_Radius;
            return fFinalTemp;
        }
        protected override float computeDisplacement(int index)
        {
            float fDisplacement = m_inputReflections.items(index).getSIValue(5);
            float fDisplacementTemp = fDisplacement/m_Radius;
            return fDisplacementTemp;
        }
        protected override float computeAcceleration(int index)
        {
            float fAcceleration = m_inputReflections.items(index).getSIValue(3);
            // Cached because computeEfficiencyFactor and the total-torque methods use it later
            // without recomputing.
            m_Acceleration = fAcceleration/m_Radius;
            return m_Acceleration;
        }
        protected override float computeAverage_Velocity(int index)
        {
            // Averages items 1 and 2 of m_finalReflections rather than the linear input values.
            float fInitial_Velocity = ((Reflections)m_finalReflections).items(index).getSIValue(1);
            float fFinal_Velocity = ((Reflections)m_finalReflections).items(index).getSIValue(2);
            m_AverageVelocity = (fInitial_Velocity + fFinal_Velocity)/2.0f;
            return m_AverageVelocity;
        }
        protected override float computeLoadInertia(int index)
        {
            float fMatInertia = m_inputReflections.items(index).getSIValue(7);
            // Segment material mass reflected as mass times radius squared, plus the roll inertia;
            // e.g. 2 kg at 0.05 m gives 0.005 kg·m² before the roll term is added.
            m_LoadInertia = fMatInertia*m_Radius*m_Radius + m_feedRollInertia;//calculate the total load inertia
            return m_LoadInertia;
        }
        protected override float computeTotal_Inertia(int index)
        {
                // Refreshes m_LoadInertia for this index first, so the total never uses the
                // previous segment's load.
                computeLoadInertia(index);
                m_effInertia = m_LoadInertia;
                m_totInertia = m_effInertia + getSIValue("COUPLING_INERTIA");
                return m_totInertia;
        }

        protected override float computeThrust_Torque(int index)
        {
            return m_thrustTorque;
        }
        protected override float computePeak_Thrust_Torque(int index)
        {
            return m_peakThrustTorque;
        }
        protected override float computeRMS_Thrust_Torque(int index)
        {
            return m_rmsThrustTorque;
        }
        protected override float computeGravitational_Torque(int index)
        {
            return m_graTorque;
        }
        protected override float computeFriction_Torque(int index)
        {
            return m_fricTorque;
        }
        protected override float computeAcceleration_Torque(int index)
        {
            return m_AccTorque;
        }
        protected override float computePeak_Acceleration_Torque(int index)
        {
            // With fJp 0.25 the factor is 1/(1-0.25) ≈ 1.333; a jerk percentage of 200 makes the
            // divisor zero.
            float fAccrFactor = 1/(1-fJp);
            float fPeakTorque = m_AccTorque*fAccrFactor;
            return fPeakTorque;
        }
        protected override float computeRMS_Acceleration_Torque(int index)
        {
            // With fJp 0.25: 1.333 × sqrt((3 − 1)/3) ≈ 1.333 × 0.816 ≈ 1.089, which is below the
            // peak factor for the same jerk.
            float fAccrFactor = 1/(1-fJp)*(float)System.Math.Sqrt((3 - 4*fJp)/3.0f);
            float fRmsTorque = m_AccTorque*fAccrFactor;
            return fRmsTorque;
        }
        protected override float computeAcceleration_Loss_Torque(int index)
        {
            return 0;
        }
        protected override float computeLoad_Loss_Torque(int index)
        {
            // Item 15 of the final reflection, plus friction (zero here), plus roller tension
            // times radius; e.g. 100 N on a 0.05 m radius adds 5 N·m.
            float fGearLoss = ((Reflections)m_finalReflections).items(index).getSIValue(15);
            float fTension = getSIValue("ROLLER_TENSION") * m_Radius;
            float fLossTorque = fGearLoss + m_fricTorque + fTension;
            return fLossTorque;
        }
        protected override float computePeak_Total_Torque(int index)
        {
            float fLossTorque = ((Reflections)m_finalReflections).items(index).getSIValue(16);
            // The peak total uses brake item 13 and the RMS total uses item 14; both add loss item
            // 16, the matching thrust torque and the gravity torque.
            float fBrakeLossTorque = ((Reflections)m_finalReflections).items(index).getSIValue(13);
            // Coupling inertia times acceleration, because computeTotal_Inertia sets m_totInertia
            // − m_effInertia to COUPLING_INERTIA.
            float fJerkTorque = (m_totInertia - m_effInertia)*m_Acceleration;
            float fPeakTorque = fLossTorque + m_peakThrustTorque + fBrakeLossTorque + m_graTorque + fJerkTorque;
            return fPeakTorque;
        }
        protected override float computeRMS_Total_Torque(int index)
        {
            float fLossTorque = ((Reflections)m_finalReflections).items(index).getSIValue(16);
            float fBrakeLossTorque = ((Reflections)m_finalReflections).items(index).getSIValue(14);
            float fJerkTorque = (m_totInertia - m_effInertia)*m_Acceleration;
            float fRmsTorque = fLossTorque + m_rmsThrustTorque + fBrakeLossTorque + m_graTorque + fJerkTorque;
            return fRmsTorque;
        }
        /// <summary>
        /// Carries the input curve type over to the output segment.
        /// </summary>
        protected override void finalizeCalculations(int index)
        {
            ((Reflections)m_finalReflections).items(index).CurveType = m_inputReflections.items(index).CurveType;
        }

        /// <summary>
        /// Multiplies the cached m_effInertia and m_Acceleration, so it needs computeTotal_Inertia
        /// and computeAcceleration to have run for this index first. Otherwise it uses values from
        /// an earlier segment. Thrust forces from items 8, 10 and 11 become torques by multiplying
        /// by the radius.
        /// </summary>
        protected override void computeEfficiencyFactor(int index)
        {
            m_thrustTorque = m_inputReflections.items(index).getSIValue(8)*m_Radius;
            m_peakThrustTorque = m_inputReflections.items(index).getSIValue(10)*m_Radius;
            m_rmsThrustTorque = m_inputReflections.items(index).getSIValue(11)*m_Radius;
			// Gravity and friction torques are fixed at zero for this component.
			m_graTorque = 0;
			m_fricTorque = 0;
            m_AccTorque = m_effInertia*m_Acceleration ;
        }


        protected override void computeNonSegmentParameters()
        {
            // The radius comes from the driver diameter. The driven roll's inertia is reflected by
            // the square of driver over driven diameter, e.g. 0.1 m over 0.2 m scales it by 0.25.
            m_Radius  = getSIValue("DRIVER_DIAMETER") / 2;
            float fMaterialInertia = getSIValue("MATERIAL_MASS");
            float fMaterialLoadInertia = fMaterialInertia * m_Radius * m_Radius ;
            float fFeedRollInertiaFactor = (float)System.Math.Pow(getSIValue("DRIVER_DIAMETER")/getSIValue("DRIVEN_DIAMETER"),2);
            float fFeedRollInertia = getSIValue("DRIVEN_INERTIA")*fFeedRollInertiaFactor;
            float fTotInertia = fMaterialLoadInertia + fFeedRollInertia + getSIValue("DRIVER_INERTIA") ;

            // Stored instead of returned, because computeLoadInertia adds it for each segment.
            m_feedRollInertia = fTotInertia;

        }
    }
}
