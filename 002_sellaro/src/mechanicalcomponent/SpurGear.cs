using System;
using sellaro.units;
using sellaro.exception;
using sellaro.sizing;

namespace sellaro.mechanicalcomponent
{
	/// <summary>
	/// SpurGear is a Mechanical component class for the spur gear motion component. This class extends the class MechanicalComponent.
	/// </summary>
	///
	/// <remarks> SpurGear class holds the spur gear properties,their calculations and validations.
	///See Also: <seealso cref="MechanicalComponent"/>
	///See Also: <seealso cref="Reducer"/>
	/// </remarks>
	public class SpurGear : MechanicalComponent , Reducer
	{
        /// <summary>
        /// Constant field for internal use only. 
        /// </summary>
        /// <remarks>
        /// Description of SpurGear parameters:
        /// DR_GEAR_INERTIA:  A constant field that stores the inertia of the drive gear(less than load gear)
        /// </remarks>
        public const string DR_GEAR_INERTIA = "DR_GEAR_INERTIA";
        /// <summary>
        /// Constant field for internal use only.
        /// </summary>
        /// <remarks>
        /// Description of SpurGear parameters:
        /// DR_GEAR_NO_OF_TEETH:  A constant field that stores the type no of teeth for the diriving gear
        /// </remarks>
        public const string DR_GEAR_NO_OF_TEETH = "DR_GEAR_NO_OF_TEETH";
        /// <summary>
        /// Constant field for internal use only.
        /// </summary>
        /// <remarks>
        /// Description of SpurGear parameters:
        /// DN_GEAR_INERTIA:  A constant field that stores the inertia of the driven gear(load gear)
        /// </remarks>
        public const string DN_GEAR_INERTIA = "DN_GEAR_INERTIA";
        /// <summary>
        /// Constant field for internal use only.
        /// </summary>
        /// <remarks>
        /// Description of SpurGear parameters:
        /// DN_GEAR_NO_OF_TEETH:  A constant field that stores the no of teeth for the driven gear
        /// </remarks>
        public const string DN_GEAR_NO_OF_TEETH = "DN_GEAR_NO_OF_TEETH";
        /// <summary>
        /// Constant field for internal use only.
        /// </summary>
        /// <remarks>
        /// Description of SpurGear parameters:
        /// COUPLING_INERTIA:  A constant field that stores the coulping inertia
        /// </remarks>
        public const string COUPLING_INERTIA = "COUPLING_INERTIA";
        /// <summary>
        /// Constant field for internal use only.
        /// </summary>
        /// <remarks>
        /// Description of SpurGear parameters:
        /// EFFICIENCY:  A constant field that stores the efficiency 
        /// </remarks>
		public const string EFFICIENCY = "EFFICIENCY";

        /// <summary>
        /// CurveType:  A field that stores the curve type of spur gear acceleration
        /// </summary>
		private string m_CurveType;
        /// <summary>
        /// ratioFactor:  A field that stores the ratio factor of driven gear no of teeth to drive gear no of teeth
        /// </summary>
		private float m_ratioFactor;
        /// <summary>
        /// EfficiencyFactor:  A field that stores the efficiency factor of the spur gear
        /// </summary>
		private float m_EfficiencyFactor;
        /// <summary>
        /// m_GearInertia:  A field that stores the driven gear inertia reflected through the gear ratio
        /// </summary>
		private float m_GearInertia;
        /// <summary>
        /// Variable used for internal calculations.
        /// </summary>
        private float m_AccTorque;
        /// <summary>
        /// Used for internal calculations only.
        /// </summary>
		private float m_fricTorque;
        /// <summary>
        /// Used for internal calculations only.
        /// </summary>
		private float m_graTorque;
        /// <summary>
        /// Used for internal calculations only.
        /// </summary>
        private float m_thrustTorque;
        /// <summary>
        /// Used for internal calculations only.
        /// </summary>
        private float m_AverageVelocity;
        /// <summary>
        /// Used for internal calculations only.
        /// </summary>
		private float m_Acceleration;		
        /// <summary>
        /// Used for internal calculations only.
        /// </summary>
        private float m_TotalInertia;
        /// <summary>
        /// Used for internal calculations only.
        /// </summary>
		private float m_oldTotalInertia;
        /// <summary>
        /// Used for internal calculations only.
        /// </summary>
		private float m_effInertia;

        /// <summary>
        /// Property which takes no input and returns whether the current SpurGear component is a valid one or not
        /// </summary>
		public override bool Valid
		{
			// Teeth counts and efficiency are used as divisors, so a zero or negative value would
			// lead to division by zero or a sign-flipped result.
			get
			{
				bool bret = false;
				if(getSIValue(SpurGear.EFFICIENCY) > 0 && getSIValue(SpurGear.DN_GEAR_NO_OF_TEETH) > 0 && getSIValue(SpurGear.DR_GEAR_NO_OF_TEETH) > 0)
				{
					bret = true;
				}
				return bret;
			}
		}
		//<summary>
		//SpurGear is a  constructor.
		//</summary>
		public SpurGear():base()
		{
		}

		///<summary>
		/// <code>isDefined()</code> is a abstract method used to indicate if this 
		///component needs to be used in the computation.
		///</summary>
		public override bool isDefined()
		{
			return true;
		}

		///<summary>
		/// <code>initializeCalculations()</code> is a abstract method used to intilaize the 
		/// calculation fields.
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override void initializeCalculations(int index)
		{
			// The curve type is stored per index here and read later by the peak and RMS torque
			// factors.
			m_CurveType = m_inputReflections.items(index).CurveType;
		}


		///<summary>
		/// <code>computeInitial_Velocity()</code> is a abstract method for calculating the 
		/// iniaial velocity.
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeInitial_Velocity(int index)
		{
			// The numeric arguments to getSIValue are positional slots in the reflection entry: 1
			// initial velocity, 2 final velocity, 3 acceleration, 5 displacement, 6 average
			// velocity, 7 total inertia, and 8–10 thrust, gravity and friction torque.
			float input = m_inputReflections.items(index).getSIValue(1);
			// Speed on the drive side is the load speed times the teeth ratio; for example, 60
			// driven and 20 drive teeth give a ratio of 3, so 10 rad/s becomes 30 rad/s.
			float out_Renamed = (float) ((input * m_ratioFactor));
			return out_Renamed;
		}

		///<summary>
		/// <code>computeFinal_Velocity()</code> is a abstract method for calculating the 
		/// final velocity.
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeFinal_Velocity(int index)
		{
			float input = m_inputReflections.items(index).getSIValue(2);
			float out_Renamed = (float) ((input * m_ratioFactor));
			return out_Renamed;
		}
		///<summary>
		/// <code>computeAcceleration()</code> is a abstract method for calculating the 
		///acceleration.
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeAcceleration(int index)
		{
			float input = m_inputReflections.items(index).getSIValue(3);
			// The result is cached for the torque methods; computeAcceleration must run before
			// computeEfficiencyFactor.
			m_Acceleration = (float) ((input * m_ratioFactor));
			return m_Acceleration;
		}

		///<summary>
		/// <code>computeDisplacement()</code> is a abstract method for calculating the 
		///displacement.
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeDisplacement(int index)
		{
			float input = m_inputReflections.items(index).getSIValue(5);
			float out_Renamed = (float) ((input * m_ratioFactor));
			return out_Renamed;
		}

		///<summary>
		/// <code>computeAverage_Velocity()</code> is a abstract method for calculating the 
		/// Average Velocity
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeAverage_Velocity(int index)
		{
			float input = m_inputReflections.items(index).getSIValue(6);
			// The cached average velocity sets the sign of the friction torque and selects the
			// efficiency direction.
			m_AverageVelocity = (float) ((input * m_ratioFactor));
			return m_AverageVelocity;
		}

		///<summary>
		/// <code>computeLoadInertia()</code> is a abstract method for calculating the 
		/// load inertia 
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeLoadInertia(int index)
		{
			// The gear adds its inertia through computeTotal_Inertia, so it reports no separate
			// load inertia.
			return 0;
		}

		///<summary>
		/// <code>computeTotal_Inertia()</code> is a abstract method for calculating the 
		/// Total inertia.
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeTotal_Inertia(int index)
		{
			//Total_Inertia = Drive_Gear_Inertia + Gear_Inertia +( Old_Total_Inertia / ( ratioFactor ^2 ) )+ coupling Inertia
			m_oldTotalInertia = (float) m_inputReflections.items(index).getSIValue(7);
			// Downstream inertia is divided by the ratio squared; for example, 0.9 kg·m² behind a
			// 3:1 ratio contributes 0.1. m_GearInertia has already been reduced the same way in
			// computeNonSegmentParameters.
			m_effInertia = (float) (getSIValue(DR_GEAR_INERTIA) + m_GearInertia + (m_oldTotalInertia / (m_ratioFactor * m_ratioFactor)));
			// Coupling inertia is added after m_effInertia, so it is left out of the acceleration
			// torque computed in computeEfficiencyFactor.
			m_TotalInertia = (float) (m_effInertia + getSIValue(COUPLING_INERTIA));
			return m_TotalInertia;
		}

		///<summary>
		/// <code>computeThrust_Torque()</code> is a abstract method for calculating the 
		/// thrust torque.
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeThrust_Torque(int index)
		{		
			// This scales the value set in computeEfficiencyFactor, which must run first; calling
			// this twice applies the efficiency factor twice.
			m_thrustTorque = (float) (m_thrustTorque * m_EfficiencyFactor); 
			return m_thrustTorque;
		}

		///<summary>
		/// <code>computeGravitational_Torque()</code> is a abstract method for calculating the 
		/// Gravitational Torque
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeGravitational_Torque(int index)
		{
			m_graTorque = (float) (m_graTorque * m_EfficiencyFactor); 
			return m_graTorque;
		}

		///<summary>
		/// <code>computeFriction_Torque()</code> is a abstract method for calculating the 
		/// friction torque
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeFriction_Torque(int index)
		{
			m_fricTorque = (float) (m_fricTorque * m_EfficiencyFactor); 
			return m_fricTorque;
		}

		///<summary>
		/// <code>computeAcceleration_Torque()</code> is a abstract method for calculating the 
		/// Acceleration torque
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeAcceleration_Torque(int index)
		{
			// This is the value computed in computeEfficiencyFactor; the efficiency factor is
			// applied separately in computeAcceleration_Loss_Torque.
			return m_AccTorque;
		}

		/// <summary>
		/// <code>computePeak_Acceleration_Torque()</code> is a abstract method for calculating the 
		///Peak acceleration torque
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computePeak_Acceleration_Torque(int index)
		{
			float curveFactor = 1;

			// An unrecognised curve type keeps a factor of 1, the same as linear; a null curve
			// type throws.
			if (m_CurveType.Equals("CURVE_LINEAR"))
			{
				curveFactor = 1;
			}
			else if (m_CurveType.Equals("CURVE_S_1_4"))
			{
				// S-curve profiles need more peak torque than linear ones for the same average
				// acceleration; a full S-curve doubles it.
				curveFactor = 8/7f;
			}
			else if (m_CurveType.Equals("CURVE_S_5_8"))
			{
				curveFactor = 8/5.5f;
			}
			else if (m_CurveType.Equals("CURVE_S_FULL"))
			{
				curveFactor = 2;
			}

			float out_Renamed = (float) (m_AccTorque * curveFactor);
			return out_Renamed;
		}

		///<summary>
		/// <code>computeRMS_Acceleration_Torque()</code> is a abstract method for calculating the 
		///RMS acceleration torque.
		/// </summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeRMS_Acceleration_Torque(int index)
		{
			float curveFactor = 1;
			float out_Renamed;

			if (m_CurveType.Equals("CURVE_LINEAR"))
			{
				curveFactor = 1;
			}
			else if (m_CurveType.Equals("CURVE_S_1_4"))
			{
				curveFactor = 1.043281f;
			}
			else if (m_CurveType.Equals("CURVE_S_5_8"))
			{
				curveFactor = 1.110927f;
			}
			else if (m_CurveType.Equals("CURVE_S_FULL"))
			{
				// For a full S-curve the RMS factor is 1/0.866, so the RMS torque is about 15.5%
				// above the linear value.
				curveFactor = (1.0f / 0.866025404f);
				}
			
			out_Renamed = (float) (m_AccTorque * curveFactor);
			return out_Renamed;
			}

		///<summary>
		/// <code>computeAcceleration_Loss_Torque()</code> is a abstract method for calculating the 
		///Acceleration Loss torque
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeAcceleration_Loss_Torque(int index)
		{
			//Acceleration_Loss_Torque = Acceleration_Torque * ( efficiencyfactor - 1 )
		    float out_Renamed = ((m_AccTorque) * (m_EfficiencyFactor - 1));
		    return out_Renamed;
		}

		///<summary>
		/// <code>computeLoad_Loss_Torque()</code> is a abstract method for calculating the 
		///load Loss torque
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeLoad_Loss_Torque(int index)
		{
			float	out_Renamed;
			
			float inputLoadLossTorque = m_inputReflections.items(index).getSIValue(15);
			
			// Upstream load loss is reduced by the ratio and scaled by efficiency, then the loss
			// already in the final reflection is added.
			out_Renamed = inputLoadLossTorque *  m_EfficiencyFactor * (1/m_ratioFactor) ; 			
			
			float finalLoadLoss = m_finalReflections.items(index).getSIValue(14);
			out_Renamed += finalLoadLoss;

			return out_Renamed;
		}

		///<summary>
		/// <code>computePeak_Total_Torque()</code> is a abstract method for calculating the 
		/// Peak Total torque
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computePeak_Total_Torque(int index)
		{
			float hpGrav;	//high pass filtered gravitational torque
			
            // Slot 15 of the final reflection is read as the gravitational component, while slots
            // 12 and 13 hold the peak and RMS friction respectively.
            hpGrav = m_finalReflections.items(index).getSIValue(15);
			float hpFrict = m_finalReflections.items(index).getSIValue(12);
			// TotalInertia minus effInertia leaves only the coupling inertia, so only its
			// acceleration torque is added here; the rest is carried by the acceleration torque
			// terms.
			float inertiaTorque = (m_TotalInertia - m_effInertia) * m_Acceleration;
			float out_Renamed = hpGrav
				                  + m_thrustTorque
								  + hpFrict
								  + m_graTorque
								  + inertiaTorque ;
			return out_Renamed;
		}

		///<summary>
		/// <code>computeRMS_Total_Torque()</code> is a abstract method for calculating the 
		///RMS Total torque
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeRMS_Total_Torque(int index)
		{
			float hpGrav;	//high pass filtered gravitational torque

            hpGrav = m_finalReflections.items(index).getSIValue(15);
            float hpFrict = m_finalReflections.items(index).getSIValue(13);
			float inertiaTorque = (m_TotalInertia - m_effInertia) * m_Acceleration;
			float out_Renamed = hpGrav
				                  + m_thrustTorque
								  + hpFrict
		           				  + m_graTorque
				                  + inertiaTorque ;
			return out_Renamed;
		}

		///<summary>
		/// <code>finalizeCalculations()</code> is a abstract method for finalizing the 
		/// calculations.
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override void finalizeCalculations(int index)
		{
			m_finalReflections.items(index).CurveType= m_inputReflections.items(index).CurveType;
		}

		///<summary>
		/// <code>computeEfficiencyFactor()</code> is a abstract method for finding the 
		/// efficiency factor
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override void computeEfficiencyFactor(int index)
		{
			// Reflected torques are divided by the ratio before the efficiency factor is applied
			// later in the individual compute methods.
			m_thrustTorque = (float)( m_inputReflections.items(index).getSIValue(8) * (1/m_ratioFactor));
			m_graTorque = (float) ( m_inputReflections.items(index).getSIValue(9) * (1/m_ratioFactor));
			m_fricTorque = (float) ( m_inputReflections.items(index).getSIValue(10) * (1/m_ratioFactor));
			// Friction always opposes motion, so it follows the sign of the average velocity and
			// is zero at standstill.
			if(m_AverageVelocity < 0)
			{
				m_fricTorque = -1 * m_fricTorque;
			}
			else if(m_AverageVelocity == 0)
			{
				m_fricTorque = 0;
			}

			m_AccTorque = m_effInertia * m_Acceleration;

			//efficiency factor
			float effTorque = m_AccTorque
				                + m_fricTorque
						        + m_graTorque
						        + m_thrustTorque;
			// When torque and velocity have the same sign the motor drives the load, so losses are
			// added (100/eff); when they differ the load back-drives and the loss is taken off
			// (eff/100); a zero product means no correction.
			if((effTorque * m_AverageVelocity) > 0)
			{
				m_EfficiencyFactor = 100/ getSIValue(SpurGear.EFFICIENCY);
				return;
			}
			else if((effTorque * m_AverageVelocity) < 0)
			{
				m_EfficiencyFactor = getSIValue(SpurGear.EFFICIENCY)/100;
				return;
			}
			m_EfficiencyFactor = 1;
		}
		
		///<summary>
		/// <code>computeNonSegmentParameters()</code> is a abstract method  for calculating the 
		///gear ratio factor,efficiency factor and gear inertia.
		///</summary>

		protected internal override void computeNonSegmentParameters()
		{
			// ratio factors
			m_ratioFactor = getSIValue(DN_GEAR_NO_OF_TEETH)/getSIValue(DR_GEAR_NO_OF_TEETH);
			// This is a provisional driving-direction factor; computeEfficiencyFactor replaces it
			// for each segment.
			m_EfficiencyFactor = 100 / getSIValue(EFFICIENCY);
			//gear inertia calculations
			float temInertia = (float) (getSIValue(DN_GEAR_INERTIA) / (m_ratioFactor * m_ratioFactor));
			m_GearInertia = temInertia;
		}
		
		///<summary>
		/// <code>initializeParameters()</code> is a  method for defining the 
		///DR_GEAR_INERTIA,DR_GEAR_NO_OF_TEETH,DN_GEAR_INERTIA,DN_GEAR_NO_OF_TEETH,COUPLING_INERTIA,EFFICIENCY.
		///</summary>
		protected internal override void initializeParameters()
		{			
			//initialize
			Parameter param_DR_GEAR_INERTIA = new Parameter(DR_GEAR_INERTIA, Parameter.INPUT, "", (float)0, UnitSelection.getDefaultUnitID(11), 11, false);
			// The teeth counts default to 1 and efficiency to 90, so a fresh gear is a 1:1 ratio
			// and passes Valid without dividing by zero.
			Parameter param_DR_GEAR_NO_OF_TEETH = new Parameter(DR_GEAR_NO_OF_TEETH, Parameter.INPUT, "", (float)1, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_DN_GEAR_INERTIA = new Parameter(DN_GEAR_INERTIA, Parameter.INPUT, "", (float)0, UnitSelection.getDefaultUnitID(11), 11, false);
			Parameter param_DN_GEAR_NO_OF_TEETH = new Parameter(DN_GEAR_NO_OF_TEETH, Parameter.INPUT, "", (float)1, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_COUPLING_INERTIA = new Parameter(COUPLING_INERTIA, Parameter.INPUT, "", (float)0, UnitSelection.getDefaultUnitID(11), 11, false);
			Parameter param_EFFICIENCY = new Parameter(EFFICIENCY, Parameter.INPUT, "", (float)90, UnitSelection.getDefaultUnitID(999), 999, false);
				
			//set all parameters
			m_objHash[DR_GEAR_INERTIA] = param_DR_GEAR_INERTIA;
			m_objHash[DR_GEAR_NO_OF_TEETH] = param_DR_GEAR_NO_OF_TEETH;
			m_objHash[DN_GEAR_INERTIA] = param_DN_GEAR_INERTIA;
			m_objHash[DN_GEAR_NO_OF_TEETH] = param_DN_GEAR_NO_OF_TEETH;			
			m_objHash[COUPLING_INERTIA] = param_COUPLING_INERTIA;
			m_objHash[EFFICIENCY] = param_EFFICIENCY;
			
			param_DR_GEAR_INERTIA = null;
			param_DR_GEAR_NO_OF_TEETH = null;
			param_DN_GEAR_INERTIA = null;
			param_DN_GEAR_NO_OF_TEETH = null;
			param_COUPLING_INERTIA = null;
			param_EFFICIENCY = null;
		}

		///<summary>
		/// <code>computePeak_Thrust_Torque()</code> is not supported in this class and throws an exception.
		/// Since there is no inertia in this class it doesnot make any sense to implement this calculation.
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computePeak_Thrust_Torque(int index)
		{
		//	impossible to implement in this class.
            throw new DataException("Method is not implemented.");
		}

		///<summary>
		/// <code>computeRMS_Thrust_Torque()</code> is not supported in this class and throws an exception.
		/// Since there is no inertia in this class it doesnot make any sense to implement this calculation
		///</summary>
		///
		/// <param name="index">
		/// <code>index</code> is used as an index into the <code> InputReflection </code>
		///	VectorReady to step through all combinations of load and above motion segments.
		/// </param>
		protected internal override float computeRMS_Thrust_Torque(int index)
		{
		//	impossible to implement in this class.
            throw new DataException("Method is not implemented.");
		}
	}
}
