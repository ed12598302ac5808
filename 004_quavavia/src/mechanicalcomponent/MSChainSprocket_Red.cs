using System;
using sellaro.mechanicalcomponent;
using sellaro.sizing;
using sellaro.exception;
using sellaro.units.Implementation;
using sellaro.units;

namespace quavavia.mechanicalcomponent 
{    
	  /// <summary>
	  /// Description: This class is the Motion Segment for performing reduction calculations for Chain Sprocket
	  /// </summary>
	public class MSChainSprocket_Red : ChainSprocket 
	{   
        private string m_CurveType;
	    private float m_RatioFactor;
		private float m_EfficiencyFactor;
		private float m_inertiaChainSprocket;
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
		private float m_effInertia; 
        private float fJp=0;
        
        public override bool Valid
        {
            get
            {
                bool isValid=false;
                // The ratio is computed from the diameters or the tooth counts, but this check
                // always needs both the driver diameter and the tooth counts to be positive.
                isValid = this.getSIValue("EFFICIENCY") > 0 && this.getSIValue("DRIVEN_TEETH_NO") > 0 && this.getSIValue("DRIVER_TEETH_NO") > 0 && this.getSIValue("DRSP_DIAMETER") > 0 ;
                           
                return isValid;
            } 
        }

        public MSChainSprocket_Red() 
		{
		
		}
		
		public override bool isDefined()
		{
			return true;
		}
		/// <summary>
        /// This method initializes the curvetype for the current index
		/// </summary>
		protected override void initializeCalculations(int index) 
		{
			m_CurveType = m_inputReflections.items(index).CurveType;
		}



		/// <summary>
		/// This method computes the JerkPercentage  for the given index.
		/// </summary>
        /// <param name="index">index</param>
		/// <returns>jerk percentage</returns>
		protected override float getJerkPercentage(int index) 
		{
			float jerk = m_inputReflections.items(index).getSIValue((int) MsReflectionType.Jerk);
			// Stores the jerk as a fraction of the ramp, for example 50 gives 0.25. The peak and
			// RMS acceleration torque methods read this field, so this method must run first.
			fJp = jerk / 200;
			return jerk;
		}

		/// <summary>
		/// This method computes the InitialVelocity.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Initial velocity</returns>
        protected override float computeInitial_Velocity(int index)
        {
            float initialvelocity = m_inputReflections.items(index).getSIValue((int)ReflectionType.InitialVelocity);

            // Input side speed equals load side speed times the ratio, for example 100 times 3
            // gives 300.
            float dInitialVel = initialvelocity * m_RatioFactor;
            return dInitialVel;
        }
		/// <summary>
		/// This method computes the FinalVelocity.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Final velocity</returns>
        protected override float computeFinal_Velocity(int index)
        {
            float finalvelocity = m_inputReflections.items(index).getSIValue((int)ReflectionType.FinalVelocity);

            float dFinalVel = finalvelocity * m_RatioFactor;
            return dFinalVel;
        }
		/// <summary>
		/// This method computes the Displacement.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Displacement</returns>
        protected override float computeDisplacement(int index)
        {
            float dDisplacement = m_inputReflections.items(index).getSIValue((int)ReflectionType.Displacement);

            float fAngdisplacement = dDisplacement * m_RatioFactor;
            return fAngdisplacement;
        }
		/// <summary>
		/// This method computes the Acceleration.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Acceleration</returns>
        protected override float computeAcceleration(int index)
        {
            float dAcceleration = m_inputReflections.items(index).getSIValue((int)ReflectionType.Acceleration);

            m_Acceleration = dAcceleration * m_RatioFactor;
            return m_Acceleration;
        }
		/// <summary>
		/// This method computes the AverageVelocity.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Average velocity</returns>
        protected override float computeAverage_Velocity(int index)
        {
            float dAvgVelocity = m_inputReflections.items(index).getSIValue((int)ReflectionType.AverageVelocity);

            m_AverageVelocity = dAvgVelocity * m_RatioFactor;
            return m_AverageVelocity;
        }

		/// <summary>
		/// This method computes the LoadInertia.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Load inertia</returns>
        protected override float computeLoadInertia(int index)
        {
            return 0;
        }

		/// <summary>
		/// This method computes the TotalInertia.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Total inertia</returns>
        protected override float computeTotal_Inertia(int index)
        {
            m_oldTotalInertia = m_inputReflections.items(index).getSIValue((int)ReflectionType.Total_Inertia);
            // Load inertia reflects through the square of the ratio, so a 2:1 stage cuts 8 to 2
            // before the chain and sprocket inertia is added.
            m_effInertia = m_inertiaChainSprocket + (m_oldTotalInertia / (m_RatioFactor * m_RatioFactor));
            // Coupling inertia is added after the reflection and is not divided by the ratio, so
            // the peak and RMS totals take it back out as m_TotalInertia minus m_effInertia.
            m_TotalInertia = m_effInertia + this.getSIValue("COUPLING_INERTIA");
            return m_TotalInertia;
        }

		/// <summary>
		/// This method computes the Thrust_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Thrust torque</returns>
        protected override float computeThrust_Torque(int index)
        {
            // Scales the stored field itself, so a second call for the same segment would apply
            // the efficiency twice.
            m_thrustTorque *= m_EfficiencyFactor;
            return m_thrustTorque;
        }

		/// <summary>
		/// This method computes the Peak_Thrust_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Peak Thrust torque</returns>
        protected override float computePeak_Thrust_Torque(int index)
        {
            m_peakThrustTorque *= m_EfficiencyFactor;
            return m_peakThrustTorque;
        }

		/// <summary>
		/// This method computes the RMS_Thrust_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>RMS Thrust torque</returns>
        protected override float computeRMS_Thrust_Torque(int index)
        {
            m_rmsThrustTorque *= m_EfficiencyFactor;
            return m_rmsThrustTorque;
        }
 
		/// <summary>
		/// This method computes the Gravitational_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Gravitational torque</returns>
        protected override float computeGravitational_Torque(int index)
        {
            m_graTorque *= m_EfficiencyFactor;
            return m_graTorque;
        }

		/// <summary>
		/// This method computes the Friction_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Friction torque</returns>
        protected override float computeFriction_Torque(int index)
        {
            m_fricTorque *= m_EfficiencyFactor;
            return m_fricTorque;
        }

		/// <summary>
		/// This method computes the Acceleration_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Acceleration torque</returns>
        protected override float computeAcceleration_Torque(int index)
        {            
            return m_AccTorque;
        }

		/// <summary>
		/// This method computes the Peak_Acceleration_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Peak Acceleration torque</returns>
        protected override float computePeak_Acceleration_Torque(int index)
        {
            // With fJp at 0.25 the factor is 1/0.75, about 1.33. A value of 1 (jerk 200) divides
            // by zero.
            float fFactor  = (1/(1-fJp));
            float fAccTorque = m_AccTorque * fFactor;
            return (fAccTorque);
        }

		/// <summary>
		/// This method computes the RMS_Acceleration_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>RMS Acceleration torque</returns>
        protected override float computeRMS_Acceleration_Torque(int index)
        {

            // With fJp at 0.25 the factor is 1.33 times sqrt(2/3), about 1.09. A jerk above 150
            // makes the square root argument negative and gives NaN.
            float fFactor= (1/(1-fJp))*(float)Math.Sqrt((3-4*fJp)/3);
            float fRMSAccTorque = m_AccTorque * fFactor;
            return fRMSAccTorque;
        }

		/// <summary>
		/// This method computes the Acceleration_Loss_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Acceleration loss torque</returns>
        protected override float computeAcceleration_Loss_Torque(int index)
        {

            // Gives the extra torque the efficiency adds or removes, for example 10 times (1.11
            // minus 1), about 1.1. It is negative when the drive regenerates.
            float temp = m_AccTorque * (m_EfficiencyFactor - 1);
            return temp;
        }

		/// <summary>
		/// This method computes the Load_Loss_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>Load loss torque.</returns>
        protected override float computeLoad_Loss_Torque(int index)
        {
            float reflectedLoad = m_inputReflections.items(index).getSIValue((int)MsReflectionType.Load_Loss_Torque);
            // Earlier stage losses are brought through this stage's ratio and efficiency, then
            // added to this stage's own loss value from the final reflections.
            float temp = reflectedLoad * m_EfficiencyFactor * (1 / m_RatioFactor);
            float temp1 = ((Reflections)m_finalReflections).items(index).getSIValue((int)ReflectionType.Load_Loss_Torque);
            float LLT = temp + temp1;

            return LLT;
        }

		/// <summary>
		/// This method computes the Peak_Total_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>peak total torque.</returns>
        protected override float computePeak_Total_Torque(int index)
        {
            // Reads totals already written to the final reflections, so the load loss and
            // acceleration loss values must be stored before this runs.
            float temp = ((Reflections)m_finalReflections).items(index).getSIValue((int)MsReflectionType.Load_Loss_Torque);
            float temp1 = ((Reflections)m_finalReflections).items(index).getSIValue((int)ReflectionType.AccelerationLoss_Torque);
            float Inertia = (m_TotalInertia - m_effInertia) * m_Acceleration;
            float PT = temp + m_peakThrustTorque + temp1 + m_graTorque + Inertia;
            return PT;
        }

		/// <summary>
		/// This method computes the RMS_Total_Torque.
		/// </summary>
		/// <param name="index">index</param>
		/// <returns>RMS total torque.</returns>
        protected override float computeRMS_Total_Torque(int index)
        {
            float temp = ((Reflections)m_finalReflections).items(index).getSIValue((int)MsReflectionType.Load_Loss_Torque);
            float temp1 = ((Reflections)m_finalReflections).items(index).getSIValue((int)ReflectionType.RMS_Acceleration_Torque);
            float Inertia = (m_TotalInertia - m_effInertia) * m_Acceleration;

            float RT = temp + m_rmsThrustTorque+ temp1 + m_graTorque + Inertia;

            return RT;
        }

		/// <summary>
		/// This method copies the curve type to the final reflections.
		/// </summary>
		/// <param name="index">index</param>
        protected override void finalizeCalculations(int index)
        {
            ((Reflections)m_finalReflections).items(index).CurveType = m_inputReflections.items(index).CurveType;
        }

		/// <summary>
		/// This method computes the EfficiencyFactor.
		/// </summary>
		/// <param name="index">index</param>
		protected override void computeEfficiencyFactor(int index)
		{
			
			// Stores each load torque divided by the ratio. The compute*_Torque methods later
			// multiply these stored fields by the efficiency factor in place, so each must be
			// called once per segment after this method.
			m_thrustTorque = m_inputReflections.items(index).getSIValue((int)MsReflectionType.Thrust_Torque) *(1/m_RatioFactor);
			m_peakThrustTorque = m_inputReflections.items(index).getSIValue((int)MsReflectionType.Peak_Thrust_Torque) * (1/m_RatioFactor);
			m_rmsThrustTorque = m_inputReflections.items(index).getSIValue((int)MsReflectionType.RMS_Thrust_Torque) * (1/m_RatioFactor);
			m_graTorque = m_inputReflections.items(index).getSIValue((int)MsReflectionType.Gravitational_Torque) * (1/m_RatioFactor);
			m_fricTorque = m_inputReflections.items(index).getSIValue((int)MsReflectionType.Friction_Torque) * (1/m_RatioFactor);
			
            //the direction of the motion decides the sign of the friction torque.
            if (m_AverageVelocity < 0)
                m_fricTorque = -1f * Math.Abs(m_fricTorque);
            else if (m_AverageVelocity == 0)
                m_fricTorque = 0f;

            // Uses m_effInertia and m_Acceleration as stored by computeTotal_Inertia and
            // computeAcceleration, so those must run for this index before this method or the
            // torque comes from the previous segment.
            m_AccTorque = m_effInertia * m_Acceleration; //torque due to inertia
			// The sign test below uses the RMS thrust torque rather than the plain thrust torque.
			float totalTorque = m_AccTorque + m_fricTorque + m_graTorque + m_rmsThrustTorque; //added rms instead of thrust torque

            // A positive torque-velocity product means the drive is motoring, so losses raise the
            // torque (divide by efficiency, 90 gives about 1.11). A negative product means
            // regeneration, so torque is scaled down (0.9). Zero leaves it unchanged.
            if ((totalTorque * m_AverageVelocity) > 0)
                m_EfficiencyFactor = (100 / this.getSIValue("EFFICIENCY"));
            else if ((totalTorque * m_AverageVelocity) < 0)
                m_EfficiencyFactor = (this.getSIValue("EFFICIENCY") / 100);
            else
                m_EfficiencyFactor = 1;

		}

	
        /// <summary>
        /// This method computes the RatioFactor and EfficiencyFactor for motion type segments.
        /// </summary>
        protected override void computeNonSegmentParameters()
        {
            // Any RATIO_TYPE other than "DIAMETER" uses the tooth counts.
            if (this.getStringValue("RATIO_TYPE").Equals("DIAMETER"))
            {
                if (this.getSIValue("DRSP_DIAMETER") == 0 || (this.getSIValue("DNSP_DIAMETER") == 0))
                    throw new DataException("Divide By Zero Error");
                // The ratio is driven over driver, so values above 1 are a reduction. A zero on
                // either side throws before the division.
                m_RatioFactor = this.getSIValue("DNSP_DIAMETER") / this.getSIValue("DRSP_DIAMETER");
            }
            else
            {
                if (this.getSIValue("DRIVER_TEETH_NO") == 0 || this.getSIValue("DRIVEN_TEETH_NO") == 0)
                    throw new DataException("Divide By Zero Error");
                m_RatioFactor = (this.getSIValue("DRIVEN_TEETH_NO")) / (this.getSIValue("DRIVER_TEETH_NO"));
            }
            // This starts with the motoring factor. computeEfficiencyFactor replaces it for each
            // segment.
            m_EfficiencyFactor = (100 / this.getSIValue("EFFICIENCY")); 

            // Treats the chain mass as sitting at the driver sprocket radius: m times r squared.
            float m = this.getSIValue("CHAIN_MASS")*(this.getSIValue("DRSP_DIAMETER")/2)* (this.getSIValue("DRSP_DIAMETER") / 2);
            // The driven sprocket inertia is reflected to the driver through the square of the
            // ratio.
            m_inertiaChainSprocket = this.getSIValue("DRSP_INERTIA") + m + this.getSIValue("DNSP_INERTIA") / (m_RatioFactor * m_RatioFactor);
        }

        protected override void initializeParameters()
        {
            Parameter objDRSP_Inertia = new Parameter("DRSP_INERTIA", (int)ParameterType.pSINGLE,
                                                    "", 0.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.Inertia), (int)ParameterGroup.Inertia, false);
            Parameter objDRSP_Dia = new Parameter("DRSP_DIAMETER", (int)ParameterType.pSINGLE,
                                                    "", 0.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.Length), (int)ParameterGroup.Length, false);
            Parameter objDNSP_Inertia = new Parameter("DNSP_INERTIA", (int)ParameterType.pSINGLE,
                                                    "", 0.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.Inertia), (int)ParameterGroup.Inertia, false);
            Parameter objCouplingIntertia = new Parameter("COUPLING_INERTIA", (int)ParameterType.pSINGLE,
                                                        "", 0.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.Inertia), (int)ParameterGroup.Inertia, false);
            Parameter objEfficiency = new Parameter("EFFICIENCY", (int)ParameterType.pSINGLE,
                                                    "", 90.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.No), (int)ParameterGroup.No, false);
            Parameter objchainmass = new Parameter("CHAIN_MASS", (int)ParameterType.pSINGLE,
                                                    "", 0.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.Weight), (int)ParameterGroup.Weight, false);
            Parameter objDrveTeeth = new Parameter("DRIVER_TEETH_NO", (int)ParameterType.pSINGLE,
                                                    "", 1.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.No), (int)ParameterGroup.No, false);
            Parameter objDrvnTeeth = new Parameter("DRIVEN_TEETH_NO", (int)ParameterType.pSINGLE,
                                                    "", 1.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.No), (int)ParameterGroup.No, false);
            Parameter objDNSP_Dia = new Parameter("DNSP_DIAMETER", (int) ParameterType.pSINGLE,
                                                    "", 0.0f, UnitSelection.getDefaultUnitID((int) ParameterGroup.Length), (int) ParameterGroup.Length, false);
            Parameter objRatio_Type = new Parameter("RATIO_TYPE", (int) ParameterType.pSTRING,
                                                    "DIAMETER", 0.0f, 0, 0, false);
            m_objHash["DRSP_INERTIA"] = objDRSP_Inertia;
            m_objHash["DRSP_DIAMETER"] = objDRSP_Dia;
            m_objHash["DNSP_INERTIA"] = objDNSP_Inertia;
            m_objHash["COUPLING_INERTIA"] = objCouplingIntertia;
            m_objHash["EFFICIENCY"] = objEfficiency;
            m_objHash["CHAIN_MASS"] = objchainmass;
            m_objHash["DRIVER_TEETH_NO"] = objDrveTeeth;
            m_objHash["DRIVEN_TEETH_NO"] = objDrvnTeeth;
            m_objHash["DNSP_DIAMETER"] = objDNSP_Dia;
            m_objHash["RATIO_TYPE"] = objRatio_Type;
            objDRSP_Inertia = null;
            objDRSP_Dia = null;
            objDNSP_Inertia = null;
            objCouplingIntertia = null;
            objEfficiency = null;
            objchainmass = null;
            objDrveTeeth = null;
            objDrvnTeeth = null;
            objDNSP_Dia = null;
            objRatio_Type = null;
        }
	}
}
