using System;
using sellaro.sizing;
using sellaro.exception;
using sellaro.units;

namespace sellaro.mechanicalcomponent
{
	/// <summary>
	/// Description of FeedRoll.
	/// </summary>
	public class FeedRoll : MechanicalComponent, Actuator
	{
		//------------------------------------------------------------------
		//-- Constants
		//------------------------------------------------------------------
		/// <summary>
		/// Keyword for the parameter "Driver Inertia".
		/// </summary>
		public const String DRIVER_INERTIA = "DRIVER_INERTIA";
		/// <summary>
		/// Keyword for the parameter "Driver Diameter".
		/// </summary>
		public const String DRIVER_DIAMETER = "DRIVER_DIAMETER";
		/// <summary>
		/// Keyword for the parameter "Driven Inertia".
		/// </summary>
		public const String DRIVEN_INERTIA = "DRIVEN_INERTIA";
		/// <summary>
		/// Keyword for the parameter "Driven Diameter".
		/// </summary>
		public const String DRIVEN_DIAMETER = "DRIVEN_DIAMETER";
		/// <summary>
		/// Keyword for the parameter "Material Mass".
		/// </summary>
		public const String MATERIAL_MASS = "MATERIAL_MASS";
		/// <summary>
		/// Keyword for the parameter "Roller Tension".
		/// </summary>
		public const String ROLLER_TENSION = "ROLLER_TENSION";
		/// <summary>
		/// Keyword for the parameter "Coupling Inertia".
		/// </summary>
		public const String COUPLING_INERTIA = "COUPLING_INERTIA";
		//-- END Constants
		
		//------------------------------------------------------------------
		//-- Methods
		//------------------------------------------------------------------
		/// <summary>
		/// Simple constructor.
		/// </summary>
		public FeedRoll()
		{
			// Zero until computeLoadInertia runs, so a total inertia read before that point leaves
			// the load term out.
			m_LoadInertia  = (Single) 0.0;
		}

		/// <summary>
		/// Verifies if the actuator has been specified.
		/// </summary>
		public override Boolean Valid
		{
			get
			{
				Boolean val = false;
              
                // Both diameters must be positive. Radius comes from the driver diameter and every
                // velocity, displacement and acceleration divides by it, and the driven diameter
                // is the divisor of the inertia ratio.
                val = (this.getSIValue(DRIVEN_DIAMETER)>0 && this.getSIValue(DRIVER_DIAMETER)>0);
				return val;
			}
		}
      
        /// <summary>
        /// FeedRoll
        /// </summary>
        public override bool isDefined()
        {
            return true;
        }
		
		/// <summary>
		/// Variables that are needed later in the calculation can be initialized
		/// in this method for better performance.
		/// </summary>
		protected internal override void initializeCalculations(int index)
		{
			// The curve type is cached per segment here. The peak and RMS acceleration torque
			// factors read it, so this must run before them.
			m_CurveType	   = m_inputReflections.items(index).CurveType;
		}

		/// <summary>
		/// Computes the Initial Velocity of the Actuator.
		/// </summary>
		/// <param name="index">
		/// Segment index.
		/// </param>
		protected internal override Single computeInitial_Velocity(int index)
		{
            // first convert to radian
			Single t_Initial_Velocity = m_inputReflections.items(index).getSIValue((int) MoveParameter.INITIAL_VELOCITY);
			// Converts linear speed to angular speed by dividing by the roll radius, for example
			// 0.5 m/s / 0.05 m = 10 rad/s. computeNonSegmentParameters must already have set
			// m_Radius.
			Single t_IV = (Single) (t_Initial_Velocity / m_Radius);
         
            return t_IV; // velocity value in radians
		}

		/// <summary>
		/// Computes the Final_velocity of the Actuator.
		/// </summary>
		/// <param name="index">
		/// Segment index.
		/// </param>
		protected internal override Single computeFinal_Velocity(int index)
		{
            // first convert to radian
			Single t_Final_Velocity = m_inputReflections.items(index).getSIValue((int) MoveParameter.FINAL_VELOCITY);
			Single t_FV = (Single)(t_Final_Velocity / m_Radius);

			return t_FV; // velocity value in radians
		}

		/// <summary>
		/// Computes the Acceleration Displacement.
		/// </summary>
		/// <param name="index">
		/// Segment index.
		/// </param>
		protected internal override Single computeDisplacement(int index)
		{
			Single t_Displacement = m_inputReflections.items(index).getSIValue((int) MoveParameter.DISPLACEMENT);
            // Linear distance over radius gives the roll angle, for example 0.2 m / 0.05 m = 4
            // rad.
            Single t_Disp = (Single)(t_Displacement / m_Radius);
            return t_Disp; // displacement value in radians
		}

      /// <summary>
      /// Computes the Acceleration.
      /// </summary>
      /// <param name="index">
      /// Segment index.
      /// </param>
      protected internal override Single computeAcceleration(int index)
      {
         Single t_Acc = m_inputReflections.items(index).getSIValue((int) MoveParameter.ACCELERATION);
         
         // Stored because the acceleration torque and the coupling inertia torque reuse it, so
         // this must run before computeEfficiencyFactor and the total torques.
         m_Acceleration = (Single)(t_Acc /m_Radius);
         return m_Acceleration;
      }

      /// <summary>
      /// Computes the Average velocity.
      /// </summary>
      /// <param name="index">
      /// Segment index.
      /// </param>
      protected internal override Single computeAverage_Velocity(int index)
      {
         // Reads the final reflections, so the initial and final velocities must already be
         // written there in rad/s.
         Single t_Initial_Velocity = m_finalReflections.items(index).getSIValue((int) MoveParameter.INITIAL_VELOCITY);
         Single t_Final_Velocity   = m_finalReflections.items(index).getSIValue((int) MoveParameter.FINAL_VELOCITY);
         m_AverageVelocity = (Single)(t_Initial_Velocity + t_Final_Velocity)/2;

         return m_AverageVelocity;
      }

        /// <summary>
        /// computeLoadInertia
        /// </summary>
        /// <param name="index">
        /// Segment index.
        /// </param>
        protected internal override Single computeLoadInertia(int index)
		{
            Single t_Inertia = m_inputReflections.items(index).getSIValue((int)MoveParameter.LOAD_INERTIA);
			// Reflects the load to the roll as m·r². For example 2 kg at r = 0.05 m gives 0.005
			// kg·m².
			m_LoadInertia = t_Inertia * m_Radius * m_Radius;
			return m_LoadInertia;
		}

		/// <summary>
		/// Computes the Total Inertia.
		/// </summary>
		/// <param name="index">
		/// Segment index.
		/// </param>
		protected internal override Single computeTotal_Inertia(int index)
		{
			computeLoadInertia(index);
            // Effective inertia leaves out the coupling. Only that difference is later multiplied
            // by the acceleration in the total torques.
            m_effInertia  = getSIValue(DRIVER_INERTIA) + m_feedRollInertia + m_LoadInertia;
			m_totInertia = m_effInertia + (Single) getSIValue(COUPLING_INERTIA);
			return m_totInertia;
		}
	
		/// <summary>
		/// Computes the Thrust Torque.
		/// </summary>
		/// <param name="index">
		/// Segment index.
		/// </param>
		protected internal override  Single computeThrust_Torque(int index)
		{
            return m_thrustTorque;
		}

		/// <summary>
		/// Computes the Gravitational Torque.
		/// </summary>
		/// <param name="index">
		/// Segment index.
		/// </param>
		protected internal override Single computeGravitational_Torque(int index)
		{
            return m_graTorque;
		}

      /// <summary>
      /// Computes the Friction Torque.
      /// </summary>
      ///<param name="index">
      /// Segment index.
      /// </param>
		protected internal override Single computeFriction_Torque(int index)
		{
            return m_fricTorque;
		}

      /// <summary>
      /// Computes the Acceleration Torque.
      /// </summary>
      ///<param name="index">
      /// Segment index.
      /// </param>
		protected internal override Single computeAcceleration_Torque(int index)
		{
         return m_AccTorque;
		}
      /// <summary>
      /// compute Peak Acceleration Torque
      /// </summary>
      /// <param name="index">
      /// Segment index.
      /// </param>  
        protected internal override Single computePeak_Acceleration_Torque(int index)
        {
            // Kfac = Curve Type factor
            Single t_Kfac = 1;
            // An unknown or unmatched curve type falls through with factor 1, the same as linear.
            // Equals throws if initializeCalculations has not set the curve type.
            if (m_CurveType.Equals("CURVE_LINEAR"))
            {
                t_Kfac = 1;
            }
            else if (m_CurveType.Equals("CURVE_S_1_4"))
            {
                t_Kfac = 1.142857f;
            }
            else if (m_CurveType.Equals("CURVE_S_5_8"))
            {
                t_Kfac = 1.454545f;
            }
            else if (m_CurveType.Equals("CURVE_S_FULL"))
            {
                t_Kfac = 2f;
            }
            // Peak factor. For example, 10 N·m with CURVE_S_FULL gives 20 N·m.
            Single t_AccTorque = (Single)(m_AccTorque * t_Kfac);
            return t_AccTorque;
        }
        /// <summary>
        /// compute RMS Acceleration Torque
        /// </summary>
        /// <param name="index">
        /// Segment index.
        /// </param>  
        protected internal override Single computeRMS_Acceleration_Torque(int index)
        {
            // Kfac = Curve Type factor
            Single t_KfacRMS = 1;
            if (m_CurveType.Equals("CURVE_LINEAR"))
            {
                t_KfacRMS = 1;
            }
            else if (m_CurveType.Equals("CURVE_S_1_4"))
            {
                t_KfacRMS = 1.043281f;
            }
            else if (m_CurveType.Equals("CURVE_S_5_8"))
            {
                t_KfacRMS = 1.110927f;
            }
            else if (m_CurveType.Equals("CURVE_S_FULL"))
            {
                t_KfacRMS = 1.154701f;
            }
            // RMS factor. For example, 10 N·m with CURVE_S_FULL gives about 11.55 N·m.
            Single t_AccTorque = (Single)(m_AccTorque * t_KfacRMS);
            return t_AccTorque;
        }

      /// <summary>
      /// Computes the Acceleration Loss Torque.
      /// </summary>
      /// <param name="index">
      /// Segment index.
      /// </param>
        protected internal override Single computeAcceleration_Loss_Torque(int index)
      {
            return (Single)0.0;
      }

      /// <summary>
      /// Computes the Load Loss Torque.
      /// </summary>
      /// <param name="index">
      /// Segment index.
      /// </param>
        protected internal override Single computeLoad_Loss_Torque(int index)
      {
         // The acceleration loss torque must already be in the final reflections for this segment.
         // Tension times radius turns the roller force into torque, for example 100 N × 0.05 m = 5
         // N·m.
         Single t_loadLossTorque = m_finalReflections.items(index).getSIValue((int) ForceModel.ACCELERATION_LOSS_TORQUE);
            Single load_Loss_Torque = t_loadLossTorque + m_fricTorque + (Single)(getSIValue(ROLLER_TENSION) * m_Radius);
            return load_Loss_Torque;
      }
		
      /// <summary>
      /// Computes the Peak Total Torque.
      /// </summary>
      /// <param name="index">
      /// Segment index.
      /// </param>
        protected internal override Single computePeak_Total_Torque(int index)
		{
         Single t_Torque  = m_finalReflections.items(index).getSIValue((int)ForceModel.LOAD_LOSS_TORQUE);
         Single t_aTorque = m_finalReflections.items(index).getSIValue((int) ForceModel.PEAK_ACCELERATION_TORQUE);
            // Only the coupling inertia is added here, because the acceleration torque already
            // covers the effective inertia. For example, 0.001 kg·m² × 200 rad/s² = 0.2 N·m.
            Single t_InteriaTorque = (m_totInertia - m_effInertia) * m_Acceleration;
            // Needs the load loss and peak acceleration torques already stored in the final
            // reflections for this segment.
            Single t_pTotTorque   = t_Torque + m_thrustTorque + t_aTorque + m_graTorque + t_InteriaTorque;
            return t_pTotTorque;
		}

      /// <summary>
      /// Computes the Rms Total Torque.
      /// </summary>
      /// <param name="index">
      /// Segment index.
      /// </param>
        protected internal override Single computeRMS_Total_Torque(int index)
      {
            Single t_Torque = m_finalReflections.items(index).getSIValue((int)ForceModel.LOAD_LOSS_TORQUE);
            Single t_rTorque = m_finalReflections.items(index).getSIValue((int)ForceModel.RMS_ACCELERATION_TORQUE);
            // Uses the same coupling term as the peak total, with the RMS acceleration torque in
            // place of the peak one.
            Single t_InteriaTorque = (m_totInertia - m_effInertia) * m_Acceleration;
            Single t_rTotTorque = t_Torque + m_thrustTorque + t_rTorque + m_graTorque + t_InteriaTorque;
          return t_rTotTorque;
      }

		/// <summary>
		/// Save the moveType to the final reflections array.
		/// </summary>
		protected internal override void finalizeCalculations(int index)
		{
			m_finalReflections.items(index).CurveType  = m_inputReflections.items(index).CurveType;
		}
		/// <summary>
		/// Computes the Efficiency Factor.
		/// </summary>
		/// <param name="index">
		/// Segment index.
		/// </param>
		protected internal override void computeEfficiencyFactor(int index)
		{
            // ////////////////////////////////////////////////////
			//
            // INPUT Reflections
			//
            m_thrustTorque   = (Single) (m_inputReflections.items(index).getSIValue((int) MoveParameter.THRUST) * m_Radius);
            // Takes the load inertia parameter as a mass and applies g = 9.81, so gravitational
            // torque is m·g·r.
            m_graTorque      = (Single) (m_inputReflections.items(index).getSIValue((int) MoveParameter.LOAD_INERTIA) * 9.81f * m_Radius);
            m_fricTorque     = (Single) 0.0;
         
			//
			// FINAL Reflections
			//
            m_AccTorque          = (Single)(m_effInertia * m_Acceleration);
		} 

      /// <summary>
      /// Compute the non segment specific paramters.
      /// The inertia of the feedroller and the radius of the roller are calculated.
      /// </summary>
      protected internal override void computeNonSegmentParameters()
      {
          // The radius comes from the driver diameter only. Every angular conversion depends on
          // this running before any segment calculation.
          m_Radius             = (float)(getSIValue(DRIVER_DIAMETER) / 2);
          Single mass         = getSIValue(MATERIAL_MASS);
          Single drumInertia  = mass * m_Radius * m_Radius;
          // Reflects the driven roller's inertia through the square of the diameter ratio. For
          // example, driver 0.1 m and driven 0.05 m gives 4.
          Single fac          = (Single)Math.Pow((Double)(getSIValue(DRIVER_DIAMETER) / getSIValue(DRIVEN_DIAMETER)), 2);
          Single rollerInertia = getSIValue(DRIVEN_INERTIA) * fac;
          Single feedRInertia = (Single)(drumInertia + rollerInertia);
          m_feedRollInertia  = feedRInertia;
      }

      /// <summary>
      /// Used to initialite all of the parameters, values, that are used during the
      /// computation of the element.
      /// </summary>
      protected internal override void initializeParameters()
      {
         // Create new Parameter objects as well as the new Range objects as needed for each parameter
         Parameter p1 = new Parameter(
             DRIVER_INERTIA,
             (Int32) Parameter.ACTUATOR_SELECTION,
             "",
             (Single) 0,
             UnitSelection.getDefaultUnitID(UnitSelection.INERTIA_MODULUS),
             (Int32)UnitSelection.INERTIA_MODULUS,
             false);

         // Diameters default to zero, which leaves Valid false until both are set.
         Parameter p2 = new Parameter(
            DRIVER_DIAMETER,
            (Int32)Parameter.ACTUATOR_SELECTION,
            "",
            (Single)0,
            UnitSelection.getDefaultUnitID(UnitSelection.DISTANCE),
            (Int32)UnitSelection.DISTANCE,
            false);

         Parameter p3 = new Parameter(
            DRIVEN_INERTIA,
            (Int32)Parameter.ACTUATOR_SELECTION,
            "",
            (Single)0,
            UnitSelection.getDefaultUnitID(UnitSelection.INERTIA_MODULUS),
            (Int32)UnitSelection.INERTIA_MODULUS,
            false);

         Parameter p4 = new Parameter(
            DRIVEN_DIAMETER,
            (Int32)Parameter.ACTUATOR_SELECTION,
            "",
            (Single)0,
            UnitSelection.getDefaultUnitID(UnitSelection.DISTANCE),
            (Int32)UnitSelection.DISTANCE,
            false);

         // Only this parameter has a non-zero default, 0.5 in the default mass unit.
         Parameter p5 = new Parameter(
            MATERIAL_MASS,
            (Int32)Parameter.ACTUATOR_SELECTION,
            "",
            (Single)0.5,
            UnitSelection.getDefaultUnitID(UnitSelection.MASS),
            (Int32)UnitSelection.MASS,
            false);

         Parameter p6 = new Parameter(
            ROLLER_TENSION,
            (Int32)Parameter.ACTUATOR_SELECTION,
            "",
            (Single)0,
            UnitSelection.getDefaultUnitID(UnitSelection.FORCE),
            (Int32)UnitSelection.FORCE,
            false);

         Parameter p7 = new Parameter(
            COUPLING_INERTIA,
            (Int32)Parameter.ACTUATOR_SELECTION,
            "",
            (Single)0,
            UnitSelection.getDefaultUnitID(UnitSelection.INERTIA_MODULUS),
            (Int32)UnitSelection.INERTIA_MODULUS,
            false);

         // Then add the parameters and ranges to the hashtable in this class
         m_objHash[DRIVER_INERTIA] = p1;
         // The keyword constants are the hashtable keys that getSIValue looks up.
         m_objHash[DRIVER_DIAMETER] = p2;
         m_objHash[DRIVEN_INERTIA] = p3;
         m_objHash[DRIVEN_DIAMETER] = p4;
         m_objHash[MATERIAL_MASS] = p5;
         m_objHash[ROLLER_TENSION] = p6;
         m_objHash[COUPLING_INERTIA] = p7;

         // Nullify the parameters and range for each of the items in the Actuator class
         p1 = null;
         p2 = null;
         p3 = null;
         p4 = null;
         p5 = null;
         p6 = null;
         p7 = null;
      }
		//-- END Methods

		//-- Fields
		private Single m_LoadInertia;
		//-- END Fields

        //-- Fields
        private Single m_feedRollInertia;
        private Single m_Acceleration;
        private String m_CurveType;

        private Single m_AccTorque;
        private Single m_fricTorque;
        private Single m_graTorque;
        private Single m_thrustTorque;
        private Single m_AverageVelocity;
        private Single m_Radius;
        private Single m_totInertia;
        private Single m_effInertia;
        //-- END Fields

        //-- Methods
        /// <summary>
        /// This method is a stud method for expanisng the capabilities of the actuator class
        /// in the future. The use of this sub method computePeak_Acceleration_Torque shows that
        /// it does not need to be implimented at this time.
        /// </summary>
        protected internal override float computePeak_Thrust_Torque(int index)
        {
            // Always throws, so callers must not request peak thrust torque from this actuator.
            throw new DataException("Method is not implemented.");
        }

        /// <summary>
        /// This method is a stud method for expanisng the capabilities of the actuator class
        /// in the future. The use of this sub method computePeak_Acceleration_Torque shows that
        /// it does not need to be implimented at this time.
        /// </summary>
        protected internal override float computeRMS_Thrust_Torque(int index)
        {
            // Always throws, like the peak thrust torque.
            throw new DataException("Method is not implemented.");
        }
        //-- END Methods
	}
}
