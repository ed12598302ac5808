using System;
using sellaro.sizing;
using sellaro.exception;
using sellaro.units;
using sellaro.mechanicalcomponent.Constant;

namespace sellaro.mechanicalcomponent
{
	/// <summary>
	/// This class contains member data of a MechanicalComponent object and
	/// methods to perform sizing calculations on the Mechanical Component object.
	/// </summary>
	public class Conveyor : MechanicalComponent, Actuator
	{
		/// <summary>
		/// Indicates the Driver Inertia perameter
		/// </summary>
		public const string DRIVER_INERTIA = "DRIVER_INERTIA";
		/// <summary>
		/// Indicates the Driver Diameter perameter
		/// </summary>
		public const string DRIVER_DIAMETER = "DRIVER_DIAMETER";
		/// <summary>
		/// Indicates the Driven Inertia perameter
		/// </summary>
		public const string DRIVEN_INERTIA = "DRIVEN_INERTIA";
		/// <summary>
		/// Indicates the Driven Diameter perameter
		/// </summary>
		public const string DRIVEN_DIAMETER = "DRIVEN_DIAMETER";
		/// <summary>
		/// Indicates the Efficiency perameter
		/// </summary>
		public const string EFFICIENCY = "EFFICIENCY";	
		/// <summary>
		/// Indicates the Orientation perameter
		/// </summary>
		public const string ORIENTATION = "ORIENTATION";
		/// <summary>
		/// Indicates the Cof_Friction perameter
		/// </summary>
		public const string COF_FRICTION = "COF_FRICTION";
		/// <summary>
		/// Indicates the Belt_Mass perameter
		/// </summary>
		public const string BELT_MASS = "BELT_MASS";
		/// <summary>
		/// Indicates the Coupling_Inertia perameter
		/// </summary>
		public const string COUPLING_INERTIA = "COUPLING_INERTIA";
		/// <summary>
		/// Indicates the No_Of_Idler_Rollers perameter
		/// </summary>
		public const string NO_OF_IDLER_ROLLERS = "NO_OF_IDLER_ROLLERS";
		/// <summary>
		/// Indicates the Idler_Diameter perameter
		/// </summary>
		public const string IDLER_DIAMETER = "IDLER_DIAMETER";
		/// <summary>
		/// Indicates the Idler_Inertia perameter
		/// </summary>
		public const string IDLER_INERTIA = "IDLER_INERTIA";

		/// <summary>
		/// Starts at -1 until computeNonSegmentParameters sets it; the torque methods multiply by
		/// it, so they depend on that call having run first.
		/// </summary>
		private float m_EfficiencyFactor = -1;
		private float m_LoadInertia;
		private float m_conveyorInertia;
		private double m_Angle;
		private string m_CurveType;
		private float m_AccTorque;
		private float m_fricTorque;
		private float m_graTorque;
		private float m_thrustTorque;
		private float m_AverageVelocity;
		private float m_Radius;
		private float m_Acceleration;
		private float m_totInertia;
		private float m_effInertia;
		
		/// <summary>
		/// Determines whether the member data of the object is valid for sizing calculations or not.
		/// </summary>
		public override bool Valid
		{
			get
			{
				bool bVal = false;
				// All three must be positive because the radius, the diameter ratio and the
				// efficiency factor each divide by one of them.
				bVal = ((getSIValue(EFFICIENCY) > 0 && getSIValue(DRIVEN_DIAMETER) > 0 && getSIValue(DRIVER_DIAMETER) > 0));					
				return bVal;
			}
		}

		/// <summary>
		/// This is for userdefined models(actuators)
		/// </summary>
		/// <returns>True</returns>
		public override bool isDefined()
		{
			return true;
		}

		/// <summary>
		/// Initializes perameters required for calculations.
		/// </summary>
		protected internal override void initializeCalculations(int index)
		{
			// The curve-shape factor methods read this value, so it has to be set before
			// computePeak_Acceleration_Torque or computeRMS_Acceleration_Torque runs for the same
			// segment.
			m_CurveType = m_inputReflections.items(index).CurveType;
		}

		/// <summary>
		/// Returns the Initial Velocity at Motor 
		/// </summary>
		/// <returns>Initial Velocity at Motor</returns>
		protected internal override float computeInitial_Velocity(int index)
		{
			float val = (float)m_inputReflections.items(index).getSIValue(SegmentReflections.INITIAL_VELOCITY);
			// Linear to angular by dividing by the driver pulley radius; m_Radius is zero until
			// computeNonSegmentParameters has run.
			float retVal = val/m_Radius;
			return retVal;
		}

		/// <summary>
		/// Returns the Final Velocity at Motor 
		/// </summary>
		/// <returns>Final Velocity at Motor</returns>
		protected internal override float computeFinal_Velocity(int index)
		{
			float val = (float)m_inputReflections.items(index).getSIValue(SegmentReflections.FINAL_VELOCITY);
			float retVal = val/m_Radius;
			return retVal;
		}

		/// <summary>
		/// Returns the Displacement of the mechanical component
		/// </summary>
		/// <returns>Displacement</returns>
		protected internal override float computeDisplacement(int index)
		{
			float val = (float)m_inputReflections.items(index).getSIValue(SegmentReflections.DISPLACEMENT);
			float retVal = val/m_Radius;
			return retVal;
		}

		/// <summary>
		/// Returns the Acceleration of the mechanical component
		/// </summary>
		/// <returns>Acceleration</returns>
		protected internal override float computeAcceleration(int index)
		{
			float val = (float)m_inputReflections.items(index).getSIValue(SegmentReflections.ACCELERATION);
			// Kept in a field because computeEfficiencyFactor and the total-torque methods reuse
			// it for the same segment.
			m_Acceleration = val/m_Radius;
			return m_Acceleration;
		}

		/// <summary>
		/// Returns the Average Velocity of the mechanical component
		/// </summary>
		/// <returns>Average Velocity</returns>
		protected internal override float computeAverage_Velocity(int index)
		{
			// Reads the already reflected motor-side velocities from the final reflections, so the
			// initial and final velocities must be computed before this.
			float v1 = (float)m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.INITIAL_VELOCITY);
			float v2 = (float)m_finalReflections.items(index).getSIValue(SegmentRotaryReflections.FINAL_VELOCITY);
			// Only the sign of this average is used later, to set the friction direction and to
			// pick which way the efficiency acts.
			m_AverageVelocity = (v1 + v2)/2;
			return m_AverageVelocity;
		}

		/// <summary>
		/// Returns the Load Inertia
		/// </summary>
		/// <returns>Load Inertia</returns>
		protected internal override float computeLoadInertia(int index)
		{
			float m = (float)m_inputReflections.items(index).getSIValue(SegmentReflections.LOADMASS);
			// The load mass sits on the belt at the pulley radius, so J = m·r². For example, 10 kg
			// at r = 0.05 m gives 0.025 kg·m².
			m_LoadInertia = m*m_Radius*m_Radius;
			return m_LoadInertia;
		}

		/// <summary>
		/// Returns the Total Intertia of the system
		/// </summary>
		/// <returns>Total Intertia</returns>
		protected internal override float computeTotal_Inertia(int index)
		{
			// Refreshes m_LoadInertia so that the sum below uses the current segment's mass.
			computeLoadInertia(index);
			// The effective inertia excludes the coupling; the coupling part is split back out
			// later as (total − effective) × acceleration.
			m_effInertia = m_LoadInertia + (float)getSIValue(DRIVER_INERTIA)+m_conveyorInertia;
			m_totInertia = m_effInertia + (float)getSIValue(COUPLING_INERTIA);
			return m_totInertia;
		}

		/// <summary>
		/// Computes the thrust torque form the segment parameters
		/// </summary>
		/// <param name="index"></param>
		/// <returns>Thrust Torque</returns>
		protected internal override float computeThrust_Torque(int index)
		{
			// Scales the value computeEfficiencyFactor stored; each call multiplies again, so call
			// it only once per segment.
			m_thrustTorque *=m_EfficiencyFactor;
			return m_thrustTorque;
		}

		/// <summary>
		/// Computes the gravitational torque form the segment parameters
		/// </summary>
		/// <param name="index"></param>
		/// <returns>Gravitational Torque</returns>
		protected internal override float computeGravitational_Torque(int index)
		{
			// Multiplies in place like thrust, so a second call would apply the efficiency factor
			// twice.
			m_graTorque *= m_EfficiencyFactor;
			return m_graTorque;
		}

		/// <summary>
		/// Computes the friction torque form the segment parameters
		/// </summary>
		/// <param name="index"></param>
		/// <returns>Friction Torque</returns>
		protected internal override float computeFriction_Torque(int index)
		{
			// Multiplies in place; computeLoad_Loss_Torque reads m_fricTorque afterwards, so its
			// result depends on whether this has already run.
			m_fricTorque *=m_EfficiencyFactor;
			return m_fricTorque;
		}
        protected internal override float computePeak_Thrust_Torque(int index)
        {
            throw new DataException("Method is not implemented.");
        }
        protected internal override float computeRMS_Thrust_Torque(int index)
        {
            throw new DataException("Method is not implemented.");
        }
        /// <summary>
        /// Computes the GetAccelerationTorque form the segment parameters
        /// </summary>
        /// <param name="index"></param>
        /// <returns>Acceleration Torque</returns>
		protected internal override float computeAcceleration_Torque(int index)
		{
			// Returned without the efficiency factor; the loss part is reported separately by
			// computeAcceleration_Loss_Torque.
			return m_AccTorque;
		}

		/// <summary>
		/// Computes the GetAccelerationTorque form the segment parameters
		/// </summary>
		/// <param name="index"></param>
		/// <returns>Acceleration Torque</returns>
		protected internal override float computePeak_Acceleration_Torque(int index)
		{
			float curveFactor = 1.0F;
			// An unknown curve name keeps the linear factor of 1. m_CurveType must be non-null, or
			// Equals throws.
			if(m_CurveType.Equals("CURVE_LINEAR"))
				curveFactor = 1.0F;
			else if(m_CurveType.Equals("CURVE_S_1_4"))
				curveFactor = (float)1.1428572;
			else if(m_CurveType.Equals("CURVE_S_5_8"))
				curveFactor = (float)1.4545455;
			else if(m_CurveType.Equals("CURVE_S_FULL"))
				curveFactor = 2.0F;
			float acceltor = m_AccTorque*curveFactor;
			return acceltor;
		}


		/// <summary>
		/// Computes the GetAccelerationTorque form the segment parameters
		/// </summary>
		/// <param name="index"></param>
		/// <returns>Acceleration Torque</returns>
		protected internal override float computeRMS_Acceleration_Torque(int index)
		{
			// These factors are smaller than the peak factors for the same curve, because an RMS
			// value of an S-curve profile rises less than its peak.
			float curveFactor = 1.0F;
			if(m_CurveType.Equals("CURVE_LINEAR"))
				curveFactor = 1.0F;
			else if(m_CurveType.Equals("CURVE_S_1_4"))
				curveFactor = (float)1.0432811;
			else if(m_CurveType.Equals("CURVE_S_5_8"))
				curveFactor = (float)1.1109275;
			else if(m_CurveType.Equals("CURVE_S_FULL"))
				curveFactor = (float)1.1547005;
			float acceltor = m_AccTorque * curveFactor;
			return acceltor;
		}

		/// <summary>
		/// Computes the AccelerationLoss Torque form the segment parameters
		/// </summary>
		/// <param name="index"></param>
		/// <returns>AccelerationLoss Torque</returns>
		protected internal override float computeAcceleration_Loss_Torque(int index)
		{
			// Gives the extra torque the efficiency adds. For example, factor 100/90 on 9 N·m
			// gives 9 × 0.111 ≈ 1 N·m, and factor 0.9 gives a negative loss.
			float accLossTorq = m_AccTorque*(m_EfficiencyFactor-1);
			return accLossTorq;
		}

		/// <summary>
		/// Computes the LoadLoss Torque form the segment parameters
		/// </summary>
		/// <param name="index"></param>
		/// <returns>LoadLoss Torque</returns>
		protected internal override float computeLoad_Loss_Torque(int index)
		{
			float _loadTorque = (float)m_finalReflections.items(index).getSIValue(SegmentReflections.LOAD_TORQUE);
			float loadLosstor = (float)(_loadTorque+m_fricTorque);
			return loadLosstor;
		}

		/// <summary>
		/// Computes the PeakTotal Torque of the mechanical components
		/// </summary>
		/// <returns>PeakTotal Torque</returns>
		protected internal override float computePeak_Total_Torque(int index)
		{
			float _peakLoadTorque = (float)m_finalReflections.items(index).getSIValue(SegmentReflections.PEAK_LOAD_TORQUE);
			float _peakLoadMassTorque = (float)m_finalReflections.items(index).getSIValue(SegmentReflections.PEAK_LOAD_MASS_TORQUE); 
			// The coupling inertia is the only part of the total inertia left out of the effective
			// inertia, so this is the coupling's torque at the motor.
			float _extInertiaTorque = (m_totInertia-m_effInertia)*m_Acceleration;
			float _peakTotalTorque = _peakLoadTorque+m_thrustTorque+_peakLoadMassTorque+m_graTorque+_extInertiaTorque;			
			return _peakTotalTorque;
		}

		/// <summary>
		/// Computes the RMSTotal Torque of the mechanical components
		/// </summary>
		/// <returns>RMSTotal Torque</returns>
		protected internal override float computeRMS_Total_Torque(int index)
		{
			float RMSLoadTorque = (float)m_finalReflections.items(index).getSIValue(SegmentReflections.RMS_LOAD_TORQUE);
			float _peakLoadTorque = (float)m_finalReflections.items(index).getSIValue(SegmentReflections.PEAK_LOAD_TORQUE); 
			float _extInertiaTorque = (m_totInertia-m_effInertia)*m_Acceleration;
			// Uses the peak load torque as well as the RMS load torque, so this sum is not the
			// same as the peak total.
			float RMSTotalTorque = _peakLoadTorque+m_thrustTorque+RMSLoadTorque+m_graTorque+_extInertiaTorque;			
			return RMSTotalTorque;
		}

		/// <summary>
		/// Copies the curve type of the segment to the final reflections
		/// </summary>
		protected internal override void finalizeCalculations(int index)
		{
			// The curve type is copied to the output reflections so it is kept with the result.
			m_finalReflections.items(index).CurveType = m_inputReflections.items(index).CurveType;
		}
		
		/// <summary>
		/// Computes the efficiency factor 
		/// </summary>
		protected internal override void computeEfficiencyFactor(int index)
		{
			// Force to torque at the pulley radius. Uses m_Radius and m_Angle from
			// computeNonSegmentParameters, and m_effInertia, m_Acceleration and m_AverageVelocity
			// from this segment's earlier compute calls.
			m_thrustTorque = (float)m_inputReflections.items(index).getSIValue(SegmentReflections.THRUST_FORCE)*m_Radius;
			// Sin of the orientation angle: zero on a flat belt, full m·g·r on a vertical one. The
			// angle is taken as radians by Math.Sin.
			m_graTorque = (float)m_inputReflections.items(index).getSIValue(SegmentReflections.LOADMASS)*GRAVITY*(float)System.Math.Sin(m_Angle)*m_Radius;
			m_fricTorque = (float)m_inputReflections.items(index).getSIValue(SegmentReflections.LOADMASS)*GRAVITY*(float)System.Math.Cos(m_Angle)*getSIValue(COF_FRICTION)* m_Radius; 
			// Friction always opposes the motion: its sign follows the average velocity, and it
			// drops to zero when the average velocity is zero.
			if(m_AverageVelocity < 0)
			{
				m_fricTorque = -1*m_fricTorque;
			}
			else if (m_AverageVelocity == 0)
			{
				m_fricTorque = 0;
			}
			m_AccTorque = m_effInertia*m_Acceleration;
			float netTorq = m_AccTorque + m_fricTorque + m_graTorque + m_thrustTorque;
			// When net torque and velocity share a sign, the motor drives the load and the torque
			// is raised (100/η). When they differ, the load drives back and the torque is reduced
			// (η/100). For example, η = 90 gives 1.111 or 0.9.
			if(netTorq * m_AverageVelocity > 0)
				m_EfficiencyFactor = 100/(float)getSIValue(EFFICIENCY);
			else if(netTorq*m_AverageVelocity < 0)
				m_EfficiencyFactor = (float)getSIValue(EFFICIENCY)/100;
			else
				// if net torque is zero assume factor as 1 no efficiency factor
				m_EfficiencyFactor = 1;
		}

		/// <summary>
		/// Computes the parameters that are used for sizing calculations
		/// </summary>
		protected internal override void computeNonSegmentParameters()
		{
			float beltMass = (float)getSIValue(BELT_MASS);
			// Sizes are taken from the driver diameter only; the driven diameter enters only
			// through the ratio below.
			m_Radius = (float)getSIValue(DRIVER_DIAMETER)/2;
			//calculate belt inertia
			float beltInertia = beltMass * m_Radius * m_Radius;
			// now  calculate no of rollers inertia
			float rollersInertia;
			// now get ratio for ratio squre
			float sprocketRatio = 0;
			float diaSquare;
			if(getSIValue(NO_OF_IDLER_ROLLERS) > 0)
			{
				// With idler rollers the ratio is taken to the idler diameter, and each roller's
				// inertia is reflected by that ratio squared. For example, a 0.1 m driver with
				// 0.05 m idlers gives a ratio of 2, so each idler counts 4×.
				sprocketRatio = (float)getSIValue(DRIVER_DIAMETER)/(float)getSIValue(IDLER_DIAMETER);
				diaSquare = sprocketRatio * sprocketRatio;
				rollersInertia = (float)getSIValue(IDLER_INERTIA) * diaSquare * ((float)getSIValue(NO_OF_IDLER_ROLLERS));
				sprocketRatio = (float)getSIValue(DRIVER_DIAMETER)/(float)getSIValue(DRIVEN_DIAMETER);
			}
			else
			{
				// Without rollers, rollersInertia stays 0 and diaSquare is unused.
				sprocketRatio =(float)getSIValue(DRIVER_DIAMETER)/(float)getSIValue(DRIVEN_DIAMETER);
				diaSquare = 1;
				rollersInertia = 0;
			}
			float sprocketRatioSquare;
			sprocketRatioSquare = sprocketRatio * sprocketRatio;
			// The driven pulley inertia is reflected with the driver/driven ratio in both
			// branches above.
			float drivenInertiaReflected = (float)getSIValue(DRIVEN_INERTIA)*sprocketRatioSquare;
			float conveyorInertia = drivenInertiaReflected + beltInertia + rollersInertia;
			m_conveyorInertia = conveyorInertia;
			// A default drive-direction factor (100/η). computeEfficiencyFactor overwrites it for
			// each segment.
			m_EfficiencyFactor = 100/(float)getSIValue(EFFICIENCY);
			m_Angle = getSIValue(ORIENTATION);	
		}

		/// <summary>
		/// Initializes the perameters to default values
		/// </summary>
		protected internal override void initializeParameters()
		{
			Parameter EDriverInertia = new Parameter(DRIVER_INERTIA,(int)PARAMETERTYPE.SizingInput,"",(float)0,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypeInertia),(int)UNITTYPE.TypeInertia,false);
			Parameter EDriverDiameter = new Parameter(DRIVER_DIAMETER,(int)PARAMETERTYPE.SizingInput,"",(float)0,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypeLinear),(int)UNITTYPE.TypeLinear,false);
			Parameter EDrivenInertia = new Parameter(DRIVEN_INERTIA,(int)PARAMETERTYPE.SizingInput,"",(float)0,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypeInertia),(int)UNITTYPE.TypeInertia,false);
			Parameter EDrivenDiameter = new Parameter(DRIVEN_DIAMETER,(int)PARAMETERTYPE.SizingInput,"",(float)0,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypeLinear),(int)UNITTYPE.TypeLinear,false);
			Parameter EEfficiency = new Parameter(EFFICIENCY,(int)PARAMETERTYPE.SizingInput,"",90,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypePercentageunit),(int)UNITTYPE.TypePercentageunit,false);
			// The angle parameter uses the fixed unit id 2 instead of the default unit for its
			// type.
			Parameter EOrientation = new Parameter(ORIENTATION,(int)PARAMETERTYPE.SizingInput,"",0,(int)2,(int)UNITTYPE.TypeAngle,false);
			Parameter ECOFFriction = new Parameter(COF_FRICTION,(int)PARAMETERTYPE.SizingInput,"",(float).05,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypePercentageunit),(int)UNITTYPE.TypePercentageunit,false);
			Parameter EBeltMass = new Parameter(BELT_MASS,(int)PARAMETERTYPE.SizingInput,"",(float).5,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypeMass),(int)UNITTYPE.TypeMass,false);
			Parameter ECouplingInertia = new Parameter(COUPLING_INERTIA,(int)PARAMETERTYPE.SizingInput,"",0,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypeInertia),(int)UNITTYPE.TypeInertia,false);
			Parameter ENoOfIdlerRollers = new Parameter(NO_OF_IDLER_ROLLERS,(int)PARAMETERTYPE.SizingInput,"",0,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypePercentageunit),(int)UNITTYPE.TypePercentageunit,false);
			Parameter EIdlerDiameter = new Parameter(IDLER_DIAMETER,(int)PARAMETERTYPE.SizingInput,"",0,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypeLinear),(int)UNITTYPE.TypeLinear,false);
			Parameter EIdlerInertia = new Parameter(IDLER_INERTIA,(int)PARAMETERTYPE.SizingInput,"",0,(int)UnitSelection.getDefaultUnitID((int)UNITTYPE.TypeInertia),(int)UNITTYPE.TypeInertia,false);
			m_objHash[DRIVER_INERTIA] = EDriverInertia;
			m_objHash[DRIVER_DIAMETER] = EDriverDiameter;
			m_objHash[DRIVEN_INERTIA] = EDrivenInertia;
			m_objHash[DRIVEN_DIAMETER] = EDrivenDiameter;
			m_objHash[EFFICIENCY] = EEfficiency;
			m_objHash[ORIENTATION] = EOrientation;
			m_objHash[COF_FRICTION] = ECOFFriction;
			m_objHash[BELT_MASS] = EBeltMass;
			m_objHash[COUPLING_INERTIA] = ECouplingInertia;
			m_objHash[NO_OF_IDLER_ROLLERS] = ENoOfIdlerRollers;
			m_objHash[IDLER_DIAMETER] = EIdlerDiameter;
			m_objHash[IDLER_INERTIA] = EIdlerInertia;

			// The parameter objects stay reachable through m_objHash, so clearing these local
			// variables has no effect on them.
			EDriverInertia = null;
			EDriverDiameter = null;
			EDrivenInertia = null;
			EDrivenDiameter = null;
			EEfficiency = null;
			EOrientation = null;
			ECOFFriction = null;
			EBeltMass = null;
			ECouplingInertia = null;
			ENoOfIdlerRollers = null;
			EIdlerDiameter = null;
			EIdlerInertia = null;
		}
	}
}
