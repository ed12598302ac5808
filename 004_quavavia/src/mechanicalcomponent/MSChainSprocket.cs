/*
 * Converts per-segment linear motion and force values from m_inputReflections into rotary values
 * at the driver sprocket of a chain drive with an optional counterbalance and idler.
 * computeNonSegmentParameters sets the request-wide values: the reflected sprocket, chain and
 * idler inertia, the orientation angle, and a final m_RatioFactor of 2 / driver diameter. The
 * velocity, displacement and acceleration methods multiply by that factor, and the thrust inputs
 * are divided by it. Per segment, the acceleration and inertia methods fill shared fields.
 * computeEfficiencyFactor turns those fields into gravity, friction, acceleration and thrust
 * torques and picks an efficiency factor from the direction of power flow. The torque methods then
 * scale or sum those fields, so each one depends on the earlier calls for the same index having
 * run.
 */
using sellaro.mechanicalcomponent;
using sellaro.sizing;
using sellaro.units;
using sellaro.exception;
using quavavia.accessories;
namespace quavavia.mechanicalcomponent
{
public class MSChainSprocket:ChainSprocket
    {
    	#region Public Variables
    	/// <summary>
    	/// Keys under which initializeParameters stores this component's extra parameters in
    	/// m_objHash; getSIValue reads them back through the same strings.
    	/// </summary>
    	public const string IDLERSP_DIAMETER 		= "IDLERSP_DIAMETER";
	    public const string IDLERSP_INERTIA  		= "IDLERSP_INERTIA";
	    public const string LOAD_MASS 				= "LOAD_MASS";
	    public const string COEFF_OF_FRICTION 		= "COEFF_OF_FRICTION";
	    public const string COUNTERBALANCE_MASS 	= "COUNTERBALANCE_MASS";
	    public const string ORIENTATION 			= "ORIENTATION";
        #endregion

        #region Private Variables
        private string  m_CurveType;
        private float   m_RatioFactor;
        private float   m_EfficiencyFactor;
        
        /// <summary>
        /// Drive inertia reflected to the driver sprocket, set once in computeNonSegmentParameters
        /// and added to every segment's load inertia in computeLoadInertia.
        /// </summary>
        private float   m_inertiaChainSprocket;

	    /// <summary>
	    /// Torque fields are first written by computeEfficiencyFactor, and several are then
	    /// multiplied in place by their compute methods, so a field's value depends on which calls
	    /// have already run for the current index.
	    /// </summary>
	    private float   m_AccTorque;
	    private float   m_fricTorque;
        private float   m_graTorque;
	    private float   m_thrustTorque;
	    private float   m_peakThrustTorque;
	    private float   m_rmsThrustTorque;
	    
        private float   m_AverageVelocity;
	    private float   m_Acceleration;
	    private float   m_TotalInertia;
	    /// <summary>
	    /// Set equal to m_LoadInertia in computeTotal_Inertia; computeEfficiencyFactor multiplies
	    /// it by m_Acceleration to get m_AccTorque.
	    /// </summary>
	    private float   m_effInertia;
	    /// <summary>
	    /// Acceleration the counterbalanced load would reach under gravity alone, from
	    /// computeNetAcceleration; it drives m_graTorque.
	    /// </summary>
	    private float   m_NetAcceleration;
	    /// <summary>
	    /// Passed to Math.Sin and Math.Cos, which take radians, so the ORIENTATION SI value is used
	    /// as an angle in radians; 0 gives a horizontal load with no gravity term.
	    /// </summary>
	    private float   m_Angle ;
	    
	    private float   m_accLossTorque;
	    private float   m_rmsAccTorque;
	    private float   m_peakAccTorque;
	    private float   m_LoadLossTorque;
	    #endregion
	    
	    #region Public Property
   	    public override bool Valid
        {
            get
            {
                bool flag = false;
                // Efficiency and both diameters are later used as divisors, so requiring them to
                // be positive keeps the ratio and efficiency factors finite.
                flag =  getSIValue("EFFICIENCY") > 0 && getSIValue("DRIVEN_TEETH_NO") > 0 && getSIValue("DRIVER_TEETH_NO") > 0 && getSIValue("DRSP_DIAMETER") > 0 && getSIValue("DNSP_DIAMETER") > 0;
                return flag;
            }
        }
		#endregion
		
		
		/// <summary>
		/// Half the jerk percentage as a fraction (jerk / 200), set in getJerkPercentage and read
		/// by the peak and RMS acceleration torque factors.
		/// </summary>
		private float fJp = 0;
	    private float m_LoadInertia  = 0;

		public MSChainSprocket()
            : base()
	    {
	    }
	    
        /// <summary>
        /// In MS this component is defined in Work space file.
        /// so this function has to return true
        /// </summary>
	    public override bool isDefined()
	    {
		    return true;
	    }
	    #region Abstract Functions

        protected override void initializeCalculations(int index)
	    {
		    m_CurveType = m_inputReflections.items(index).CurveType;
	    }
	    
        protected override float getJerkPercentage(int index)
        {
            float jerkPer = m_inputReflections.items(index).getSIValue( 9);
            // For example, a jerk value of 50 gives fJp = 0.25; the raw percentage, not fJp, is
            // returned.
            fJp = jerkPer / 200;
            return jerkPer;
        }	
    	
        protected override float computeInitial_Velocity(int index)
        {
            float Initial_Velocity = m_inputReflections.items(index).getSIValue( 1);
		    // With m_RatioFactor = 2 / D, this is v / r: 0.5 m/s on a 0.1 m driver sprocket gives
		    // 0.5 × 20 = 10 rad/s.
		    float fRV = Initial_Velocity * m_RatioFactor;
		    
		    return fRV;
        }
	    
    	
        protected override float computeFinal_Velocity(int index)
        {
            float Final_Velocity = m_inputReflections.items(index).getSIValue(2);
		    float fRV = Final_Velocity * m_RatioFactor;
		    
		    return fRV;
        }
        
        protected override float computeDisplacement(int index)
        {
            float fp = m_inputReflections.items(index).getSIValue(5);
		    float fRV = fp * m_RatioFactor;
		    
		    return fRV;
        }
    	
        protected override float computeAcceleration(int index)
        {
            float Acc = m_inputReflections.items(index).getSIValue(3);
		    m_Acceleration = Acc * m_RatioFactor;
            // Net acceleration is refreshed here because computeEfficiencyFactor reads it and no
            // other method sets it; it uses m_Angle, so computeNonSegmentParameters must run
            // first.
            computeNetAcceleration(index);
		    return m_Acceleration;
        }
    	
    	
	    protected virtual void computeNetAcceleration(int index) 
	    {
		    float Friction = m_inputReflections.items(index).getSIValue(7);
	       	float  fLoadMass	= getSIValue(LOAD_MASS);
		    float  fCBLoad	   	= getSIValue(COUNTERBALANCE_MASS);
		    
		    float  fMassofLoad	 = Friction + fLoadMass;

		    // With no mass on either side, the formula below would be 0/0, so the net acceleration
		    // is forced to zero.
		    if (fMassofLoad == 0 && fCBLoad == 0)
		    {
			    m_NetAcceleration = 0;
		    }
		    else
		    {
			    // Example: counterbalance 10 kg, load 5 kg, angle 0 gives (10 − 0) × g / 15 ≈ 6.54
			    // m/s²; a heavier load at a steep angle makes the result negative.
			    m_NetAcceleration = (fCBLoad - fMassofLoad 
							    * (float) System.Math.Sin((double) m_Angle)) * GRAVITY 
							    / (fCBLoad + fMassofLoad);
		    }
	    }
        protected override float computeAverage_Velocity(int index)
        {
            float AveVelocity = m_inputReflections.items(index).getSIValue(6);
		    m_AverageVelocity = AveVelocity * m_RatioFactor;
		    return m_AverageVelocity;
        }
    	
        protected override float computeLoadInertia(int index)
        {
            float Friction = m_inputReflections.items(index).getSIValue(7);
		    float  fLoadMass = getSIValue(LOAD_MASS);
		    float  fCBLoad = getSIValue(COUNTERBALANCE_MASS);
		    float  fLoad = Friction + fLoadMass + fCBLoad;
		    
            // Dividing mass by (2/D)² gives mass × r², its inertia at the driver sprocket: 10 kg
            // on D = 0.1 m gives 10 / 400 = 0.025 kg·m² before the drive inertia is added.
            m_LoadInertia = fLoad / (m_RatioFactor * m_RatioFactor) + m_inertiaChainSprocket;
		    return m_LoadInertia;
        }
    	
        protected override float computeTotal_Inertia(int index)
        {
            computeLoadInertia(index);
			m_effInertia = m_LoadInertia;
		    // Recomputes load inertia first, so m_effInertia and m_TotalInertia always come from
		    // the same index; COUPLING_INERTIA is the only extra term.
		    m_TotalInertia = getSIValue("COUPLING_INERTIA") + m_effInertia;
		    return m_TotalInertia;
        }
    	
        protected override float computeThrust_Torque(int index)
        {
            // Scales the value set by computeEfficiencyFactor for this index in place; the peak,
            // RMS, gravitational and friction methods below follow the same pattern.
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
            // Example: fJp = 0.25 gives a factor of 1 / 0.75 ≈ 1.333; the factor grows without
            // bound as the jerk value approaches 200.
            float computePeakFactor = 1 / (1 - fJp);
		    m_peakAccTorque = m_AccTorque * computePeakFactor;
		    return m_peakAccTorque;
        }
    	
        protected override float computeRMS_Acceleration_Torque(int index)
        {
            // The operator order gives (1 / (1 − fJp)) × sqrt((3 − 4·fJp) / 3); for fJp = 0.25
            // that is 1.333 × 0.8165 ≈ 1.089, and fJp = 0 gives exactly 1.
            float computeRMSFactor = 1 / (1 - fJp) * (float) System.Math.Sqrt((3 - 4 * fJp) / 3);
		    m_rmsAccTorque = m_AccTorque * computeRMSFactor;
		    return m_rmsAccTorque;
        }
    	
        protected override float computeAcceleration_Loss_Torque(int index)
        {
            // With 80 % efficiency while motoring, the factor is 1.25, so the loss is 0.25 ×
            // m_AccTorque; while regenerating it is 0.8, and the loss turns negative.
            m_accLossTorque = m_AccTorque * (m_EfficiencyFactor - 1);
            return m_accLossTorque;
        }
    	
        protected override float computeLoad_Loss_Torque(int index)
        {
            // Uses m_fricTorque after computeFriction_Torque has scaled it and m_accLossTorque
            // from computeAcceleration_Loss_Torque, so both of those must run earlier for this
            // index.
            m_LoadLossTorque = m_fricTorque + m_accLossTorque;
		    return m_LoadLossTorque;
        }
    	
        protected override float computePeak_Total_Torque(int index)
        {
            //m_effinertia is the motor inertia
		    float fTemp1 = (m_TotalInertia - m_effInertia) * m_Acceleration;
		    // Because computeTotal_Inertia sets m_TotalInertia to COUPLING_INERTIA + m_effInertia,
		    // fTemp1 works out to the coupling inertia times the acceleration.
		    float tempTorque = m_LoadLossTorque + m_peakThrustTorque + m_peakAccTorque + m_graTorque 
						    + fTemp1;
		    return tempTorque;
        }
        protected override float computeRMS_Total_Torque(int index)
        {
            //m_effinertia is the motor inertia
		    float fTemp1 = (m_TotalInertia - m_effInertia) * m_Acceleration;
		    // Same sum as the peak total, but with the RMS thrust and RMS acceleration torques in
		    // place of the peak ones.
		    float tempTorque = m_LoadLossTorque + m_rmsThrustTorque + m_rmsAccTorque + m_graTorque 
						    + fTemp1;
		    
		    return tempTorque;
        }
        #region Final Calculations
        
        /// <summary>
        /// Copies the input segment's curve type onto the matching final reflection item so that
        /// the output keeps the same profile shape.
        /// </summary>
        protected override void finalizeCalculations(int index)
        {
            ((Reflections)m_finalReflections).items(index).CurveType = m_inputReflections.items(index).CurveType;
        }
        
        #endregion
        
        #endregion
        
        #region Private Functions
        /// <summary>
        /// This functions computes 
        /// 1. the Efficiency factor
        /// 2. Thrust Torque
        /// 3. Peak Thrust Torque
        /// 4. RMS thrust Torque
        /// 5. Friction torque
        /// 6. Gravitational torque
        /// 7. Acceleration torque
        /// </summary>
	    protected override void computeEfficiencyFactor(int index)  
	    {
		    
		    // Dividing a force by 2 / D gives F × r: 100 N on a 0.1 m driver sprocket becomes 5
		    // N·m.
		    m_thrustTorque = m_inputReflections.items(index).getSIValue(8) / m_RatioFactor;
            m_peakThrustTorque = m_inputReflections.items(index).getSIValue(10) / m_RatioFactor;
            m_rmsThrustTorque = m_inputReflections.items(index).getSIValue(11) / m_RatioFactor;

		    float Friction = m_inputReflections.items(index).getSIValue(7);
		    
		    float LoadMass = getSIValue(LOAD_MASS);

		    float CBLoad = getSIValue(COUNTERBALANCE_MASS);

		    float fBeltMass = getSIValue("CHAIN_MASS");
		    
		    float  fMassOfLoad	= Friction + LoadMass;
		    
		    // The minus sign makes the torque oppose the net acceleration; for example, 15 kg ×
		    // 6.54 m/s² / 20 gives about −4.9 N·m on D = 0.1 m.
		    m_graTorque = -(fMassOfLoad + CBLoad) * m_NetAcceleration / m_RatioFactor;

		    // μ × m × g × cos(angle) is the normal-force friction of the load without the
		    // counterbalance, reflected through the radius like the thrust.
		    m_fricTorque = getSIValue(COEFF_OF_FRICTION) * fMassOfLoad * GRAVITY * (float) System.Math.Cos((double) m_Angle) / m_RatioFactor;	
		    
		    // Friction follows the sign of the average velocity and vanishes at standstill, so
		    // computeAverage_Velocity must have run for this index.
		    if (m_AverageVelocity < 0)
					    m_fricTorque = - 1 * m_fricTorque;
			    else if (m_AverageVelocity == 0)
				    m_fricTorque = 0 ;

		    // m_effInertia and m_Acceleration come from computeTotal_Inertia and
		    // computeAcceleration, so those must precede this method for the same index.
		    m_AccTorque = m_effInertia * m_Acceleration ;

		    // The RMS thrust torque enters here before computeRMS_Thrust_Torque scales it by the
		    // efficiency factor chosen below.
		    float NetTorqueSum = m_AccTorque + m_fricTorque + m_graTorque + m_rmsThrustTorque ;
		    
		    // When torque and velocity share a sign, the motor drives the load and losses are
		    // added (80 % gives 100/80 = 1.25). When they differ, the load drives back and the
		    // factor is 80/100 = 0.8. A zero product leaves the torques unscaled.
		    if (NetTorqueSum * m_AverageVelocity > 0)
			    m_EfficiencyFactor = 100 / getSIValue("EFFICIENCY");
		    else if (NetTorqueSum * m_AverageVelocity < 0)
			    m_EfficiencyFactor = getSIValue("EFFICIENCY") / 100;
		    else
			    m_EfficiencyFactor = 1;
            
            
	    }

        /// <summary>
        /// This function must compute all the data which are to be computed only once.
        /// i.e. ratio factor, for better performance.
        /// 
        /// This function is called in a loop during each request
        /// so that data need not be recomputed.
        /// </summary>
        protected override void computeNonSegmentParameters()
	    {
		    // At this point the factor is the driven-to-driver diameter ratio, used only to
		    // reflect the driven sprocket's inertia below; for example, 0.2 / 0.1 = 2.
		    m_RatioFactor = getSIValue("DNSP_DIAMETER") / getSIValue("DRSP_DIAMETER");
		    // Read once here and used as radians in the sin and cos terms of every segment.
		    m_Angle	= getSIValue(ORIENTATION);// Get orientation
		    // Default used until computeEfficiencyFactor replaces it per segment by direction of
		    // power flow.
		    m_EfficiencyFactor   = 100 / getSIValue("EFFICIENCY") ;

            // Chain mass times the driver radius squared gives the chain's inertia at the driver
            // sprocket.
            float ChainMass = getSIValue("CHAIN_MASS") * (getSIValue("DRSP_DIAMETER") / 2) * (getSIValue("DRSP_DIAMETER") / 2);


		    float fIdlerRatio = 0;
		    float fRatioSq = 0;
		    float fIdlerInertia = 0;

            // An idler counts only when both its diameter and inertia are positive; its inertia is
            // then scaled by (driver diameter / idler diameter)². Otherwise it adds nothing.
            if (getSIValue(IDLERSP_DIAMETER) > 0 && getSIValue(IDLERSP_INERTIA) > 0)
		    {
			    fIdlerRatio = getSIValue("DRSP_DIAMETER") / getSIValue(IDLERSP_DIAMETER);
			    fRatioSq = fIdlerRatio * fIdlerRatio;
			    fIdlerInertia = getSIValue(IDLERSP_INERTIA) * fRatioSq;
		    }
		    else
		    {
			    fIdlerRatio = 1 / m_RatioFactor;
			    fRatioSq = 1;
			    fIdlerInertia = 0;
		    }

		    // Driven sprocket inertia is divided by the diameter ratio squared: with a ratio of 2,
		    // a driven inertia of 0.004 kg·m² contributes 0.001.
		    m_inertiaChainSprocket = getSIValue("DRSP_INERTIA") + getSIValue("DNSP_INERTIA") / (m_RatioFactor * m_RatioFactor) +
						    ChainMass + fIdlerInertia;

		    // Replaces the diameter ratio with 2 / driver diameter (1 / r), the factor the
		    // per-segment methods use to turn linear values into angular ones at the driver
		    // sprocket.
		    m_RatioFactor = 2 / getSIValue("DRSP_DIAMETER");
	    }
	    
        #endregion

        /// <summary>
        /// This function initializes all the parameters for the component.
        /// </summary>
	    protected override void initializeParameters()
	    {
		    // Base parameters are registered first, and the entries below are added alongside them
		    // in the same m_objHash.
		    base.initializeParameters();
            Parameter pIdlerRspDiameter = new Parameter(IDLERSP_DIAMETER, (int)Parameter.ParamType.WRITE, "", 0, UnitSelection.getDefaultUnitID(1), 1, false);

            Parameter pIdlerRspInertia = new Parameter(IDLERSP_INERTIA, (int)Parameter.ParamType.WRITE, "", 0, UnitSelection.getDefaultUnitID(11), 11, false);
            
            Parameter pLoadMass = new Parameter(LOAD_MASS, (int)Parameter.ParamType.WRITE, "", 0, UnitSelection.getDefaultUnitID(8), 8, false);

            // Coefficient of friction defaults to 0.01 rather than 0, so friction torque is
            // nonzero unless it is set explicitly.
            Parameter pCoeffOfFriction = new Parameter(COEFF_OF_FRICTION, (int)Parameter.ParamType.WRITE, "", 0.01f, UnitSelection.getDefaultUnitID(999), 999, false);
       
            Parameter pCounterBalance = new Parameter(COUNTERBALANCE_MASS, (int)Parameter.ParamType.WRITE, "", 0, UnitSelection.getDefaultUnitID(8), 8, false);

            // Unlike the others, the orientation passes its unit id and type directly instead of
            // going through UnitSelection.getDefaultUnitID.
            Parameter pOrientation = new Parameter(ORIENTATION, (int)Parameter.ParamType.WRITE, "", 0, 2,27, false);
            
            // Stored under the public constant names, which are the keys that getSIValue lookups
            // in the calculation methods use.
            m_objHash[IDLERSP_DIAMETER] = pIdlerRspDiameter;
            m_objHash[IDLERSP_INERTIA] = pIdlerRspInertia;		    
            m_objHash[LOAD_MASS] = pLoadMass;
            m_objHash[COEFF_OF_FRICTION] = pCoeffOfFriction;		    
            m_objHash[COUNTERBALANCE_MASS] = pCounterBalance;		    
            m_objHash[ORIENTATION] = pOrientation;		        
            pIdlerRspDiameter = null;
            pIdlerRspInertia = null;
            pLoadMass = null;
            pCoeffOfFriction = null;
            pCounterBalance = null;
            pOrientation = null;
	    }
    }
}
