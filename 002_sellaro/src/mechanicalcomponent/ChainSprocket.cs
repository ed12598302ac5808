using System;
using sellaro.sizing;
using sellaro.exception;
using sellaro.units;

namespace sellaro.mechanicalcomponent
{
    /// <summary>
    /// This class performs all technical calculations related to the Chain-sprocket reducer.
    /// </summary>
    public class ChainSprocket : MechanicalComponent, Reducer
    {
        /// <summary>
        /// Keyword for Driver-end sprocket inertia.
        /// Units of measure are Mass x Length squared.
        /// </summary>
        public const String DRSP_INERTIA = "DRSP_INERTIA";
        /// <summary>
        /// Keyword for Driver-end sprocket diameter .
        /// Units of measure are length.
        /// </summary>
        public const String DRSP_DIAMETER = "DRSP_DIAMETER";
        /// <summary>
        /// Keyword for Driven-end sprocket diameter.
        /// Units of measure are length.
        /// </summary>
        public const String DNSP_DIAMETER = "DNSP_DIAMETER";
        /// <summary>
        /// Keyword for Driven-end sprocket inertia.
        /// Units of measure are Mass x Length squared.
        /// </summary>
        public const String DNSP_INERTIA = "DNSP_INERTIA";
        /// <summary>
        /// Keyword for Coupling inertia.
        /// Units of measure are Mass x Length squared.
        /// </summary>
        public const String COUPLING_INERTIA = "COUPLING_INERTIA";
        /// <summary>
        /// Keyword for Efficiency. Efficiency defines the power loss for this
        /// component during acceleration, deceleration, and running at 
        /// constant speed.
        /// Units are dimensionless.
        /// </summary>
        public const String EFFICIENCY = "EFFICIENCY";
        /// <summary>
        /// Keyword for Chain mass per unit length.
        /// </summary>
        public const String CHAIN_MASS = "CHAIN_MASS";
        /// <summary>
        /// Keyword for Drivar sprocket number of teeth.
        /// Units are dimensionless.
        /// </summary>
        public const String DRIVER_TEETH_NO = "DRIVER_TEETH_NO";
        /// <summary>
        /// Keyword for Driven sprocket number of teeth.
        /// Units are dimensionless.
        /// </summary>
        public const String DRIVEN_TEETH_NO = "DRIVEN_TEETH_NO";
        /// <summary>
        /// Keyword for Ratio type.
        /// Units are string.
        /// </summary>
        public const String RATIO_TYPE = "RATIO_TYPE";

		private String  m_CurveType;
		private float m_RatioFactor;
		private float m_EfficiencyFactor;
		private float m_inertiaChainSprocket;
		private float m_AccTorque;
		private float m_fricTorque;
		private float m_graTorque;
		private float m_thrustTorque;
		private float m_AverageVelocity;
		private float m_Acceleration;
		private float m_TotalInertia;
		private float m_oldTotalInertia;
		private float m_effInertia;

		/// <summary>
		/// This method determines whether the parameters set for this component are valid.
		/// </summary>
		/// <returns>
		/// Returns true is the parameter inputs are valid, otherwise false is returned.
		/// </returns>
		public override bool Valid
		{
			get
			{
				bool blnValid = false;            
				// Only efficiency, both teeth counts, the driver diameter and, for the diameter
				// ratio type, the driven diameter are checked; the inertias are not.
				blnValid = getSIValue(EFFICIENCY) > 0
					&& getSIValue(DRIVEN_TEETH_NO) > 0
					&& getSIValue(DRIVER_TEETH_NO) > 0
					&& getSIValue(DRSP_DIAMETER) > 0
					&& (!getStringValue(RATIO_TYPE).Equals("DIAMETER") || getSIValue(DNSP_DIAMETER) > 0);
				return blnValid;
			}
		}


        /// <summary>
        /// This class' constructor simply invokes the MechanicalComponent class's
        /// constructor that takes no arguments.
        /// </summary>
        public ChainSprocket() : base()
		{
		}

        public override bool isDefined()
        {
            return true;
        }


		// Method has to be called for NonSegmentedProfile
		/// Added April 1, 2003
		protected internal override void initializeCalculations(int index)
		{
			// Must run before the peak and RMS acceleration torque, which read m_CurveType and
			// would fail if it is null.
			m_CurveType = m_inputReflections.items(index).CurveType;
		}

		/// <summary>
		///  This method is used to compute ChainSprocket's Initial Velocity and returns
		/// value in this component's SI units and overrides the virtual method
		/// within the Component class.
		/// </summary>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Minus sign is neglected for all motionsegment[i] getters
		///	 		
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 		
		/// <returns>This method returns the Initial Velocity<float></returns>
		protected internal override float computeInitial_Velocity(int index)
		{
			//Begin compute Initial_Velocity
			float afpInitial_Velocity;
			afpInitial_Velocity = m_inputReflections.items(index).getSIValue(1);
			// Speeds at the motor side are the load speeds times the ratio.
			float initial_Velocity = afpInitial_Velocity * m_RatioFactor;
			return initial_Velocity;
		} //End compute Initial_Velocity

		/// <summary>
		///  This method is used to compute ChainSprocket's Final Velocity and returns value
		/// in this component's SI units and overrides the virtual method within the
		/// Component class.
		/// </summary>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Minus sign is neglected for all motionsegment[i] getters
		///	 		
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 		
		/// <returns>This method returns the final_Velocity<float></returns>
		protected internal override float computeFinal_Velocity(int index)
		{
			//Begin compute Final_Velocity
			float afpFinal_Velocity;
			afpFinal_Velocity = m_inputReflections.items(index).getSIValue(2);
			float final_Velocity = afpFinal_Velocity * m_RatioFactor;
			return final_Velocity;
		} //End compute Final_Velocity

		/// <summary>
		///  This method is used to compute ChainSprocket's Displacement and returns value
		/// in this component's SI units and overrides the virtual method within the
		/// Component class.
		/// </summary>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Minus sign is neglected for all motionsegment[i] getters
		///	 		
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 		
		/// <returns>This method returns the Displacement</float></returns>
		protected internal override float computeDisplacement(int index)
		{
			//Begin compute Displacement
			float afpDisplacement;
			afpDisplacement = m_inputReflections.items(index).getSIValue(5);
			float displacement = afpDisplacement * m_RatioFactor;
			return displacement;
		} //End compute Displacement

		/// <summary>
		/// This method is used to compute Acceleration of ChainSprocket and overrides
		/// the virtual method within the Component class. This method also sets the
		/// private variable for Acceleration to the SI--units value of parameter
		/// Acceleration.
		/// </summary>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 		
		/// <returns>This method returns the This method returns the Acceleration value of parameter.<float></returns>
		protected internal override float computeAcceleration(int index)
		{
			//Begin compute Acceleration
			float afpAcceleration;
			// Also cached for use by the inertial and acceleration torque terms.
			afpAcceleration = m_inputReflections.items(index).getSIValue(3);
			m_Acceleration = afpAcceleration * m_RatioFactor;
			return m_Acceleration;
		} //End compute Acceleration

		/// <summary>
		/// This method is used to compute ChainSprocket's Average velocity and returns
		/// value in this component's SI units and overrides the virtual method within
		/// the Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the Average velocity<float></returns>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Minus sign is neglected for all motionsegment[i] getters
		///	 		
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 		
		protected internal override float computeAverage_Velocity(int index)
		{
			//Begin compute Average_Velocity
			float afpAverage_Velocity;
			// Cached here. Its sign decides friction direction and the efficiency branch.
			afpAverage_Velocity = m_inputReflections.items(index).getSIValue(6);
			m_AverageVelocity = afpAverage_Velocity * m_RatioFactor;
			return m_AverageVelocity;
		} //End compute Average_Velocity

		/// <summary>
		/// This method is used to compute LoadInertia for this Component and
		/// overrides the virtual method within the Component class.
		/// </summary>
		/// Modified on 03/14/2003
		/// 	- Remove the Acceleration judgement, this is not location for it
		/// 	- Change method argument from double to int, need index argument
		/// 		for each inputReflection and finalReflection
		/// 	- Change age parameters (m_inputReflections to m_inputReflections[i])
		/// <returns>This method returns the Load_Inertia<float></returns>
		protected internal override float computeLoadInertia(int index)
		{
			//Begin compute Load_Inertia
			return 0.0f;
		} //End compute Load_Inertia

		/// <summary>
		/// This method is used to compute ChainSprocket's Total Inertia and returns
		/// the value by calculating Inertia gearbox, Inertia drive-end, Inertia
		/// driven-end, and Inertia coupling.
		/// </summary>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 		
		///  Added April 01, 2003
		/// 		- Added the Average_Velocity
		/// 		- Use the time inversely proportional to speed
		/// 		  to figure out the appropriate speed and time
		/// 		
		/// <returns>This method returns the Total Inertia of a component <float></returns>
		protected internal override float computeTotal_Inertia(int index)
		{
			m_oldTotalInertia = m_inputReflections.items(index).getSIValue(7);
			// Load inertia reflects by the square of the ratio. With a ratio of 3 and a load of 9,
			// the load adds 1 to the sprocket inertia. Depends on computeNonSegmentParameters
			// having set m_RatioFactor first.
			m_effInertia = m_inertiaChainSprocket + m_oldTotalInertia / (m_RatioFactor * m_RatioFactor);
			// Coupling inertia is added after the reflection because it turns at motor speed, so
			// it is not divided by the ratio.
			m_TotalInertia = m_effInertia + getSIValue(COUPLING_INERTIA); //Calculating Total_Inertia
			return m_TotalInertia;
		} //End compute Total_Inertia

		/// <summary>
		///  This method is used to compute ChainSprocket's Thrust Torque and returns
		/// value in this component's SI units and overrides the virtual method within
		/// the Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the This method returns the Thrust_Torque value of parameter.<float></returns>
		protected internal override float computeThrust_Torque(int index)
		{
			// Multiplies the cached field in place, so calling this twice for one index applies
			// efficiency twice. computeEfficiencyFactor must run before each use.
			m_thrustTorque *= m_EfficiencyFactor;
			return m_thrustTorque;
		} //End compute Thrust_Torque

		/// <summary>
		/// This method is used to compute ChainSprocket's Gravitational Torque and
		/// returns value in this component's SI units and overrides the virtual method
		/// within the Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the Gravitational_Torque<float></returns>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 	
		protected internal override float computeGravitational_Torque(int index)
		{
			// Same in-place scaling as thrust torque. Peak and RMS total torque later read the
			// scaled value.
			m_graTorque *= m_EfficiencyFactor;
			return m_graTorque;
		} //End compute Gravitational_Torque

		/// <summary>
		/// This method is used to compute ChainSprocket's Friction Torque and returns
		/// value in this component's SI units and overrides the virtual method within
		/// the Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the Friction_Torque<float></returns>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 	
		protected internal override float computeFriction_Torque(int index)
		{
			// Same in-place scaling. Friction sign was already set from the average velocity.
			m_fricTorque *= m_EfficiencyFactor;
			return m_fricTorque;
		} //End compute Friction_Torque

		/// <summary>
		/// This method is used to compute ChainSprocket's Acceleration Torque  and
		/// returns value in this component's SI units and overrides the virtual method
		/// within the Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the Acceleration_Torque<float></returns>
		/// 
		/// Modified on April 1, 2003
		/// 	- Reordered the computing sequence. Load_inertia has been computed
		/// 		in the superclass already.
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 		
		protected internal override float computeAcceleration_Torque(int index)
		{
			return m_AccTorque;
		} //End compute Acceleration_Torque

		/// <summary>
		/// This method is used to compute ChainSprocket's Peak Acceleration Torque and
		/// returns value in this component's SI units and overrides the virtual
		/// method within the Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the Peak_Acceleration_Torque<float></returns>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 	
		protected internal override float computePeak_Acceleration_Torque(int index)
		{
			//Begin Compute Peak Acceleration Torque
			float val = 1.0f;
			// Peak multiplier by curve shape. An unrecognised curve type keeps 1.0, the linear
			// value.
			if (m_CurveType.Equals("CURVE_LINEAR"))
			{
				val = 1.0f;
			}
			else if (m_CurveType.Equals("CURVE_S_1_4"))
			{
				val = 1.142857f;
			}
			else if (m_CurveType.Equals("CURVE_S_5_8"))
			{
				val = 1.454545f;
			}
			else if (m_CurveType.Equals("CURVE_S_FULL"))
			{
				val = 2.0f;
			}
			float PAT = val * m_AccTorque; //Calculating peak Acceleration torque
			return PAT;
		} //End  Compute Peak Acceleration  Torque

		/// <summary>
		/// This method is used to compute ChainSprocket's RMS Acceleration Torque and
		/// returns value in this component's SI units and overrides the virtual
		/// method within the Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the RMS_Acceleration_Torque<float></returns>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 	
		protected internal override float computeRMS_Acceleration_Torque(int index)
		{
			//Begin Compute RMS Acceleration Torque
			float val = 1.0f;
			// RMS multiplier by curve shape, with the same fallback of 1.0 for an unknown type.
			if (m_CurveType.Equals("CURVE_LINEAR"))
			{
				val = 1.0f;
			}
			else if (m_CurveType.Equals("CURVE_S_1_4"))
			{
				val = 1.043281f;
			}
			else if (m_CurveType.Equals("CURVE_S_5_8"))
			{
				val = 1.110927f;
			}
			else if (m_CurveType.Equals("CURVE_S_FULL"))
			{
				val = 1.154701f;
			}
			float RMS_AT = val * m_AccTorque; //Calculating RMS Acceleration torque
			return RMS_AT;
		} //End  Compute RMS Acceleration  Torque

		/// <summary>
		/// This method is used to compute ChainSprocket's Acceleration Loss Torque and
		/// returns value in this component's SI units and overrides the virtual
		/// method within the Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the Acceleration_Loss_Torque<float></returns>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified February 20, 2003
		///	 	1. Changed name of broken out torques in the component (i.e. － Acceleration_
		///	 		 Loss_Torque to Accceleration_Loss_Torque)
		///	     2. Used new keywords PEAK_ACCELERATION_TORQUE
		///	 							  RMS_ACCELERATION_TORQUE
		///	 
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 	
		protected internal override float computeAcceleration_Loss_Torque(int index)
		{
			//Begin Compute Acceleration_Loss_Torque
			float ALT = m_AccTorque * (m_EfficiencyFactor - 1.0f);; // Calculating Acceleration_Loss_Torque
			return ALT;
		} //End Compute Acceleration_Loss

		/// <summary>
		/// This method is used to compute ChainSprocket's Load Loss Torque and
		/// returns value in this component's SI units and overrides the virtual method
		/// within the Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the Load_Loss_Torque<float></returns>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 	
		protected internal override float computeLoad_Loss_Torque(int index)
		{
			//Begin Compute Load_Loss_Torque
			float LLT1 = m_inputReflections.items(index).getSIValue(15) * m_EfficiencyFactor * (1.0f / m_RatioFactor);
			float LLT2 = m_finalReflections.items(index).getSIValue(14);
			float LLT = LLT1 + LLT2;
			return LLT;
		} //End Compute Load_Loss_Torque

		/// <summary>
		/// This method is used to compute ChainSprocket's Peak Total Torque and
		/// returns value
		/// in this component's SI units and overrides the virtual method within the
		/// Component class.
		/// </summary>
		/// 
		/// <returns>This method returns the Peak_Total_Torque<float></returns>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 		
		///  Modified April 1, 2003
		/// 		- Changed calculation algorithm to use 
		/// 		  inertia t0 caculate the load torque
		/// 			- Need the Total_Inertia reflected from the 
		/// 			  MotorMount--Next component's Total_Inertia minus
		/// 			  the component's inertia
		///  
		///  Modified March 31, 2004
		///	 		- Added new algorithm to compute component's Inertial Load Torque
		///	 		
		protected internal override float computePeak_Total_Torque(int index)
		{
			//Begin Compute Peak Total Torque
			float ALT = m_finalReflections.items(index).getSIValue(15);
			float CNLT = m_finalReflections.items(index).getSIValue(12);
			// Load inertia beyond this stage (total minus this component's own) times
			// acceleration. Uses values cached by computeTotal_Inertia and computeAcceleration for
			// the same index, so those must run first.
			float ILT = (m_TotalInertia - m_effInertia) * m_Acceleration;
			float PLT = ALT + m_thrustTorque + CNLT + m_graTorque + ILT;  // Calculating   PLT
			return PLT;
		} //End Compute Peak Total Torque

		/// <summary>
		/// This method is used to compute ChainSprocket's RMS Total Torque and returns
		/// value
		/// in this component's SI units and overrides the virtual method within the
		/// Component class.
		/// </summary>
		///  
		///  Added  September 30, 2002
		///  
		///  Modified March 14, 2003
		///	 		- Replaced motionsegment[i]s with inputReflections[i] and finalReflections[i] 
		///	 		
		///  Modified April 1, 2003
		/// 		- Changed calculation algorithm to use 
		/// 		  inertia t0 caculate the load torque
		/// 			- Need the Total_Inertia reflected from the 
		/// 			  MotorMount--Next component's Total_Inertia minus
		/// 			  the component's inertia
		///  
		///  Modified March 31, 2004
		///	 		- Added new algorithm to compute component's Inertial Load Torque
		///	 		
		/// <returns>This method returns the RMS_Total_Torque<float></returns>
		protected internal override float computeRMS_Total_Torque(int index)
		{
			//Begin Compute RMS Total Torque
			float ALT = m_finalReflections.items(index).getSIValue(15);
			float LLT = m_finalReflections.items(index).getSIValue(13);
			// Same inertial load term as the peak total torque, with the same dependence on
			// earlier cached values.
			float ILT = (m_TotalInertia - m_effInertia) * m_Acceleration;
			float RMSLT = ALT + m_thrustTorque + LLT + m_graTorque + ILT; //Calculating RMS Torque
			return RMSLT;
		} //End Compute RMS Total Torque 

		/// <summary>
		/// This method is used to set values for reflections of acceleration torque,
		/// D-C and Life calculation used in this component
		/// </summary>
		/// 
		/// Added March 19,2003
		/// 
		///  Modified March 31, 2004
		///	 		- Changed algorithm for computing Acceleration Torque
		///	 		
		protected internal override void finalizeCalculations(int index)
		{
			// Passes the curve type on so that the next stage sees the same shape.
			m_finalReflections.items(index).CurveType = m_inputReflections.items(index).CurveType;
		}

		/// <summary>
		/// Compute the efficiency factor
		/// </summary>
		/// 
		/// Added: April 01,2003
		/// 
		///   Modified March 31, 2004
		///	 		- Added new algorithm to compute component's efficiency factor
		///	 		- Defines negative/positive friction torque
		///	 		
		protected internal override void computeEfficiencyFactor(int index)
		{
			// Load torques are divided by the ratio when they pass to the motor side. With a ratio
			// of 2, 10 at the load becomes 5 here.
			m_thrustTorque = m_inputReflections.items(index).getSIValue(8) * (1.0f / m_RatioFactor);
			m_graTorque = m_inputReflections.items(index).getSIValue(9) * (1.0f / m_RatioFactor);
			m_fricTorque = m_inputReflections.items(index).getSIValue(10) * (1.0f / m_RatioFactor);
			// Friction opposes motion, so it takes the sign of the average velocity and is zero at
			// standstill. m_AverageVelocity must already be set by computeAverage_Velocity for
			// this index.
			if (m_AverageVelocity < 0.0f)
			{
				m_fricTorque = -1.0f * m_fricTorque;
			}
			else if (m_AverageVelocity == 0.0f)
			{
				m_fricTorque = 0.0f;
			}
			// Acceleration torque uses the reflected inertia and acceleration cached for this
			// index. Coupling inertia is not included.
			m_AccTorque = m_effInertia * m_Acceleration;
			float TAcc = m_AccTorque + m_fricTorque + m_graTorque + m_thrustTorque;
			// When torque and velocity have the same sign the motor drives the load, so losses
			// raise the torque. At 90% the factor is 100/90, about 1.111.
			if (TAcc * m_AverageVelocity > 0.0f) //Driving the load
			{
				m_EfficiencyFactor = 100.0f / getSIValue(EFFICIENCY);
			}
			else if (TAcc * m_AverageVelocity < 0.0f) //Resisting the load
			{
				// When the load drives back, losses reduce the torque the motor sees. At 90% the
				// factor is 0.9.
				m_EfficiencyFactor = getSIValue(EFFICIENCY) / 100.0f;
			}
			else
			{
				// With zero torque or zero velocity no loss applies.
				m_EfficiencyFactor = 1.0f;
			}
		}

		/// <summary>
		/// Compute the non-segment dependent parameters
		/// </summary>
		/// 
		/// Added April, 01,2003
		/// 
		/// Modified April 09,2003
		/// 		- Divided by 2.0 not 20.0 because the diameter = 2.0 * radius
		/// 
		/// 	 Modified March 31, 2004
		///	 		- Added new algorithm to compute component's efficiency factor
		///	 		- Added new ratio type using diameters to get ratio factor		
		///	 		
		protected internal override void computeNonSegmentParameters()
		{
			// --new ratio factor--
			if (getStringValue(RATIO_TYPE).Equals("DIAMETER"))
			{
				// Ratio is driven over driver, so a ratio above 1 slows the load. With 0.2 and 0.1
				// it is 2. Any RATIO_TYPE other than "DIAMETER" uses the teeth counts.
				m_RatioFactor = getSIValue(DNSP_DIAMETER) / getSIValue(DRSP_DIAMETER);
			}
			else
			{
				m_RatioFactor = getSIValue(DRIVEN_TEETH_NO) / getSIValue(DRIVER_TEETH_NO);
			}

			// Default factor assumes driving. computeEfficiencyFactor replaces it per segment.
			m_EfficiencyFactor = 100.0f / getSIValue(EFFICIENCY);

			// Chain mass per unit length times the driver radius squared. With a diameter of 0.1,
			// the radius is 0.05 and the factor is 0.0025.
			float effChainMass = getSIValue(CHAIN_MASS) * (getSIValue(DRSP_DIAMETER) / 2.0f) * (getSIValue(DRSP_DIAMETER) / 2.0f);

			// Driven sprocket inertia is reflected by the ratio squared. The driver sprocket and
			// chain already turn at motor speed.
			m_inertiaChainSprocket = getSIValue(DRSP_INERTIA) + effChainMass + getSIValue(DNSP_INERTIA) / (m_RatioFactor * m_RatioFactor);
		}

		/// <summary>
		/// This method is used to create all the parameters in the ChainSprocket
		/// component that have to be defined by the user before using this
		/// component's information to size and select a Motor. This method
		/// overrides the virtual method within the Component class.
		/// </summary>
		protected internal override void initializeParameters()
		{
			//construct the parameters
			Parameter newParam1 = new Parameter(DRSP_INERTIA, 2, "", 0, UnitSelection.getDefaultUnitID(11), 11, false);
			Parameter newParam2 = new Parameter(DRSP_DIAMETER, 2, "", 0, UnitSelection.getDefaultUnitID(1), 1, false);
			Parameter newParam3 = new Parameter(DNSP_INERTIA, 2, "", 0, UnitSelection.getDefaultUnitID(11), 11, false);
			Parameter newParam4 = new Parameter(COUPLING_INERTIA, 2, "", 0, UnitSelection.getDefaultUnitID(11), 11, false);
			// Efficiency is in percent, with a default of 90. Validity requires it to be above 0.
			Parameter newParam5 = new Parameter(EFFICIENCY, 2, "", 90, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter newParam6 = new Parameter(CHAIN_MASS, 2, "", 0, UnitSelection.getDefaultUnitID(8), 8, false);
			Parameter newParam7 = new Parameter(DRIVER_TEETH_NO, 2, "", 1, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter newParam8 = new Parameter(DRIVEN_TEETH_NO, 2, "", 1, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter newParam9 = new Parameter(DNSP_DIAMETER, 2, "", 0, UnitSelection.getDefaultUnitID(1), 1, false);
			// The default uses diameters, so both diameters must be set. The driven diameter
			// defaults to 0, which gives a zero ratio.
			Parameter newParam10 = new Parameter(RATIO_TYPE, 1, "DIAMETER", 0, 0, 0, false);

			//store the parameters in the subclass's hashtable
			m_objHash[DRSP_INERTIA] = newParam1;
			m_objHash[DRSP_DIAMETER] = newParam2;
			m_objHash[DNSP_INERTIA] = newParam3;
			m_objHash[COUPLING_INERTIA] = newParam4;
			m_objHash[EFFICIENCY] = newParam5;
			m_objHash[CHAIN_MASS] = newParam6;
			m_objHash[DRIVER_TEETH_NO] = newParam7;
			m_objHash[DRIVEN_TEETH_NO] = newParam8;
			m_objHash[DNSP_DIAMETER] = newParam9;
			m_objHash[RATIO_TYPE] = newParam10;

			newParam1 = null;
			newParam2 = null;
			newParam3 = null;
			newParam4 = null;
			newParam5 = null;
			newParam6 = null;
			newParam7 = null;
			newParam8 = null;
			newParam9 = null;
			newParam10 = null;
		}

		protected internal override float computePeak_Thrust_Torque(int index)
		{
			throw new DataException("Method is not implemented.");
		}
		protected internal override float computeRMS_Thrust_Torque(int index)
		{
			throw new DataException("Method is not implemented.");
		}
    }
}
