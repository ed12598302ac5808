using System;
using sellaro.sizing;
using sellaro.units;

namespace sellaro.mechanicalcomponent
{
/// <summary>
///     Implementation of MechanicalComponent interface for a rack and pinion.
/// </summary>
	public class RackPinion : MechanicalComponent, Actuator
	{
	
	    /// <summary>
	    ///     Returns true if the efficiency and the diameter of the pinion
	    ///     are both greater than zero.
	    /// </summary>
	    public override bool Valid
	    {
	        get
	        {
	            bool blnIsValid = false;
	
	            // Both factors must be positive because EFFICIENCY is a divisor in the efficiency
	            // factor and half of DIAMETER_PINION is the radius that every reflected value
	            // divides by.
	            blnIsValid = getSIValue(EFFICIENCY) > 0 && getSIValue(DIAMETER_PINION) > 0;
	            return blnIsValid;
	        }

	    }

	    public const string INERTIA_PINION = "INERTIA_PINION";
	    public const string DIAMETER_PINION = "DIAMETER_PINION";
	    public const string EFFICIENCY = "EFFICIENCY";
	    public const string ORIENTATION = "ORIENTATION";
	    public const string COF_FRICTION = "COF_FRICTION";
	    public const string RACK_MASS = "RACK_MASS";
	    public const string COUPLING_INERTIA = "COUPLING_INERTIA";
	
		private float m_LoadInertia;
		private float m_rackpinionInertia;
		private float m_EfficiencyFactor;
		private double m_Angle;
		private String m_CurveType;
	    private float m_AccTorque;
	    private float m_fricTorque;
	    private float m_graTorque;
	    private float m_thrustTorque;
		private float m_AverageVelocity;
		private float m_radius;
		private float m_Acceleration;
	    private float m_totInertia;
	    private float m_effInertia;
	
        /// <summary>
        /// Default RackPinion Constructor that creates a new object and
        ///     performs the basic one time initialisation of class variables.
        /// </summary>
		public RackPinion() : base()
		{
		    m_LoadInertia = 0.0f;
			// The value -1 stands only until computeNonSegmentParameters or
			// computeEfficiencyFactor assigns a real factor.
			m_EfficiencyFactor = - 1.0f;
		}
	
	    /// <summary>
	    ///    Returns true meaning that object is defined.
	    ///    
	    /// </summary>
		public override bool isDefined()
		{
	        return true;
		}
	
	    /// <summary>
	    ///     This method is used to retrieve the curveType from motionsegment while creating
	    ///     instances of final reflections.
	    /// </summary>
		protected internal override void initializeCalculations(int index)
		{
			// The curve type is read here and used later by the peak and RMS acceleration torque
			// methods, so this must run first for each segment.
			m_CurveType = m_inputReflections.items(index).CurveType;
		}
	
	    /// <summary>
	    ///     This method returns the initial velocity by dividing it
	    ///     by the radius. The SI unit of velocity is m/s and radius is m.
	    /// </summary>
		protected internal override float computeInitial_Velocity(int index)
		{
			float qVel = m_inputReflections.items(index).getSIValue(1);
			// Linear speed over pinion radius gives angular speed; for example 0.5 m/s on a 0.025
			// m radius gives 20 rad/s. The radius is zero until computeNonSegmentParameters has
			// run.
			float qsvel = qVel / m_radius;
			return qsvel;
		}
	
		
	    /// <summary>
	    ///     This method returns the final velocity by dividing it
	    ///     by the radius. The SI unit of velocity is m/s and radius is m.
	    /// </summary>
		protected internal override float computeFinal_Velocity(int index)
		{
			float qVel = m_inputReflections.items(index).getSIValue(2);
			float qsvel = qVel / m_radius;
			return qsvel;
		}
	
	    /// <summary>
	    ///     This method returns the displacement by dividing it
	    ///     by the radius. The SI unit of displacement is m and radius is m.
	    /// </summary>
		protected internal override float computeDisplacement(int index)
		{
			float qdisp = m_inputReflections.items(index).getSIValue(5);
			float sDisp = qdisp / m_radius;
			return sDisp;
		}
	
	    /// <summary>
	    ///     This method returns the acceleration by dividing it
	    ///     by the radius. The SI unit of acceleration is m/s/s and radius is m.
	    /// </summary>
		protected internal override float computeAcceleration(int index)
		{
			float qAcc = m_inputReflections.items(index).getSIValue(3);
			// The result is cached because the efficiency factor and the coupling acceleration
			// torque both reuse it.
			m_Acceleration = qAcc / m_radius;
			return m_Acceleration;
		}
	
	    /// <summary>
	    ///     This method calculates the average velocity in m/s
	    ///     by adding final and initial velocity and dividing the sum by 2.
	    /// </summary>
		protected internal override float computeAverage_Velocity(int index)
		{
			float sinitvel = m_finalReflections.items(index).getSIValue(1);
			float sfinalvel = m_finalReflections.items(index).getSIValue(2);
			// This reads the already reflected rotary velocities, so the initial and final
			// velocities must be computed before this call. The cached sign decides the friction
			// direction and the efficiency branch.
			m_AverageVelocity = (sinitvel + sfinalvel) / 2;
			return m_AverageVelocity;
		}
	
	    /// <summary>
	    ///     This method computes and returns the Load Inertia in
	    ///     kg m/m with the product of radius squared and load inertia.
	    /// </summary>
		protected internal override float computeLoadInertia(int index)
		{
			float qLoadInertia = m_inputReflections.items(index).getSIValue(7);
			// Mass times radius squared reflects a linear mass to the pinion shaft; for example 10
			// kg on a 0.025 m radius gives 0.00625 kg m².
			float sLdInertia = qLoadInertia * m_radius * m_radius;
			m_LoadInertia = sLdInertia;
	
			return sLdInertia;
		}
	
	
	    /// <summary>
	    ///     This method returns the total inertia in SI system i.e. kg m/m with the sum of 
	    ///     rack pinion inertia, load inertia, pinion inertia and coupling inertia.
	    /// </summary>
		
		protected internal override float computeTotal_Inertia(int index)
		{
			computeLoadInertia(index);
			// The effective inertia leaves out the coupling, so acceleration torque from it
			// carries the efficiency factor and the coupling term does not.
			m_effInertia = m_rackpinionInertia + m_LoadInertia + getSIValue(INERTIA_PINION);
			// The coupling inertia is added after efficiency, and the total torque methods add its
			// share as (total - effective) * acceleration.
			m_totInertia = m_effInertia + getSIValue(COUPLING_INERTIA);
			return m_totInertia;
		}
	    /// <summary>
	    ///     This method takes the loss due to efficiency and computes
	    ///     thrust torque by multiplying the same with efficiency factor.
	    /// </summary>
		protected internal override float computeThrust_Torque(int index)
		{
			// This multiplies the cached value in place, so a second call for the same segment
			// applies the factor twice. computeEfficiencyFactor must run first to reset it.
			m_thrustTorque = m_thrustTorque * m_EfficiencyFactor;
			return m_thrustTorque;
		}
	
	    /// <summary>
	    ///     This method takes the loss due to efficiency and computes
	    ///     gravitational torque by multiplying the same with efficiency factor.
	    /// </summary>
		protected internal override float computeGravitational_Torque(int index)
		{
			m_graTorque = m_graTorque * m_EfficiencyFactor;
			return m_graTorque;
		}
	
	    /// <summary>
	    ///     This method takes the additional friction loss due to efficiency
	    ///     and computes friction torque by multiplying the same with efficiency factor.
	    /// </summary>
		protected internal override float computeFriction_Torque(int index)
		{
			m_fricTorque = m_fricTorque * m_EfficiencyFactor;
			return m_fricTorque;
		}
	    /// <summary>
	    ///     This method returns the acceleration torque computed together
	    ///     with the efficiency factor.
	    /// </summary>
		protected internal override float computeAcceleration_Torque(int index)
		{
			return m_AccTorque;
		}
	
	    /// <summary>
	    ///     This method returns acceleration torque which is the product of acceleration
	    ///     torque and curve factor depending upon the curve type.
	    ///     
	    ///     * curve factor = 1 incase of linear
	    ///     * curve factor = 1.142857 incase of s_curve_1_4
	    ///     * curve factor = 1.454545 incase of s_curve_5_8
	    ///     * curve factor = 2 incase of s_curve_full
	    /// </summary>
		protected internal override float computePeak_Acceleration_Torque(int index)
		{
			float CurveFactor = 1.0f;
			// An unknown curve type keeps the factor at 1, the same as linear. A null curve type
			// throws here.
			if (m_CurveType.Equals("CURVE_LINEAR")) {
				CurveFactor = 1.0f;
			}
			else if (m_CurveType.Equals("CURVE_S_1_4")) {
				CurveFactor = 1.142857f;
			}
			else if (m_CurveType.Equals("CURVE_S_5_8")) {
				CurveFactor = 1.454545f;
			}
			else if (m_CurveType.Equals("CURVE_S_FULL")) {
				CurveFactor = 2.0f;
			}

	        float actorq = m_AccTorque * CurveFactor;
	        return actorq;
		}
	
	    /// <summary>
	    ///     This method returns acceleration torque which is the product of acceleration
	    ///     torque and curve factor depending upon the curve type.
	    ///     
	    ///     * curve factor = 1 incase of LINEAR
	    ///     * curve factor = 1.043281 incase of S_Curve_1_4
	    ///     * curve factor = 1.110927 incase of S_Curve_5_8
	    ///     * curve factor = 1.154701 incase of S_Curve_full
	    /// </summary>
		protected internal override float computeRMS_Acceleration_Torque(int index)
		{
			float CurveFactor = 1.0f;
	
			// These factors apply to RMS torque and are smaller than the peak factors for the same
			// curve type.
			if (m_CurveType.Equals("CURVE_LINEAR")) {
				CurveFactor = 1.000000f;
			}
			else if (m_CurveType.Equals("CURVE_S_1_4")) {
				CurveFactor = 1.043281f;
			}
			else if (m_CurveType.Equals("CURVE_S_5_8")) {
				CurveFactor = 1.110927f;
			}
			else if (m_CurveType.Equals("CURVE_S_FULL")) {
				CurveFactor = 1.154701f;
			}
	
			float actorq = m_AccTorque * CurveFactor;
			return actorq;
		}
	
	    /// <summary>
	    ///     This methodreturns the loss due to acceleration torque of the mechanical
	    ///     component which is the product of acceleration torque and efficiency factor.
	    /// </summary>
		protected internal override float computeAcceleration_Loss_Torque(int index)
		{
			// Only the extra loss beyond the plain acceleration torque is returned; for example
			// with efficiency 95 and driving, the factor is about 1.0526, so the loss is about
			// 5.26% of the acceleration torque.
			float lossTorque = m_AccTorque * (m_EfficiencyFactor - 1); //efficiencyFactor came from 
																		//efficiencyfactor method
	    	return lossTorque;
		}
	
	    /// <summary>
	    ///     This metho returns load Torque Losses and is the sum of friction
	    ///     loss and thrust loss.
	    /// </summary>
		protected internal override float computeLoad_Loss_Torque(int index)
		{
			float lossRackForce = m_finalReflections.items(index).getSIValue(14);
			// Slot 14 of the final reflections is read here, so it must already hold its value
			// before this call.
			float loadTorque = lossRackForce + m_fricTorque;
			return loadTorque;
		}
	
	    /// <summary>
	    ///     This method does the calculations of total torque including the effect
	    ///     of the efficiency which is given by the percent efficiency.
	    ///     
	    ///     The torque needed to accelerate the coupling inertia is added.
	    ///     
	    /// </summary>
		protected internal override float computePeak_Total_Torque(int index)
		{
			float lossTorque = m_finalReflections.items(index).getSIValue(15);
			float Torque = m_finalReflections.items(index).getSIValue(12);
			// This is the torque needed to accelerate only the coupling inertia, with no
			// efficiency applied.
			float accTorque = (m_totInertia - m_effInertia) * m_Acceleration;
			// Slots 15 and 12 are read back from the final reflections, so they must be filled
			// before this sum is computed.
			float peakTotalTorque = lossTorque + m_thrustTorque+ Torque + m_graTorque + accTorque;
			return peakTotalTorque;
		}
	
	    /// <summary>
	    ///    This method does the calculations of total RMS torque including the effect
	    ///     of efficiency which is given by the percent efficiency.
	    ///     
	    ///     The torque needed to accelerate the coupling inertia is added.
	    ///     
	    /// </summary>
		protected internal override float computeRMS_Total_Torque(int index)
		{
			float rms = m_finalReflections.items(index).getSIValue(13);
			float lossTorque = m_finalReflections.items(index).getSIValue(15);
			float accTorque = (m_totInertia - m_effInertia) * m_Acceleration;
			float rmsTotalTorque = m_thrustTorque + lossTorque + rms + m_graTorque + accTorque;
			return rmsTotalTorque;
		}
	
	    /// <summary>
	    ///     This method sets the curveType from m_inputReflection reflection
	    ///     to the final reflections.
	    /// </summary>
		protected internal override void finalizeCalculations(int index)
		{
			m_finalReflections.items(index).CurveType = m_inputReflections.items(index).CurveType;
		}
	
	    /// <summary>
	    ///     This method does the calculations of torque losses due to the efficiency.
	    ///     Also loss due to gravitational torque , friction and thrust is computed.
	    /// </summary>
		protected internal override void computeEfficiencyFactor(int index)
		{
			float thrust = m_inputReflections.items(index).getSIValue(8);
			m_thrustTorque = thrust * m_radius;
			// Load mass (slot 7) plus rack mass, times g times the sine of the orientation, gives
			// the gravity force along the rack. The orientation is passed to Math.Sin as radians.
			m_graTorque = (getSIValue(RACK_MASS) + m_inputReflections.items(index).getSIValue(7)) * 9.81f * (float) Math.Sin(m_Angle) * m_radius;
			m_fricTorque = (getSIValue(RACK_MASS) + m_inputReflections.items(index).getSIValue(7)) * 9.81f * (float) Math.Cos(m_Angle) * getSIValue(COF_FRICTION) * m_radius;
			// The friction torque is made to oppose the motion direction and is set to zero at
			// standstill.
			if (m_AverageVelocity < 0){
				m_fricTorque = (- 1) * m_fricTorque;
			}else if (m_AverageVelocity == 0){
				m_fricTorque = 0f;
			}
			// The acceleration torque uses the effective inertia, so computeTotal_Inertia and
			// computeAcceleration must run before this for the same segment.
			m_AccTorque = m_effInertia * m_Acceleration;
			float netTorque = m_AccTorque + m_fricTorque + m_graTorque + m_thrustTorque;
			// When the motor drives the load (torque and velocity have the same sign), the factor
			// is 100/eff and the losses raise the torque. When the load back-drives, the factor is
			// eff/100. At zero power the factor is 1.
			if (netTorque * m_AverageVelocity > 0) {
				m_EfficiencyFactor = 100 / getSIValue(EFFICIENCY);
			}
			else if (netTorque * m_AverageVelocity < 0) {
				m_EfficiencyFactor = getSIValue(EFFICIENCY) / 100;
			}
			else {
				m_EfficiencyFactor = 1;
			}
	
		}
	
	    /// <summary>
	    ///     This method computes efficiency factor and radius of pinion
	    /// </summary>
		protected internal override void computeNonSegmentParameters()
		{
			float rackMass = getSIValue(RACK_MASS);
			// DIAMETER_PINION is a diameter; every reflection uses the radius.
			m_radius = getSIValue(DIAMETER_PINION) / 2;
	
			float rackInertia = rackMass * m_radius * m_radius;
			m_rackpinionInertia = rackInertia;
			// This preset assumes the drive is driving; computeEfficiencyFactor replaces it for
			// each segment.
			float efficiency = 100/getSIValue(EFFICIENCY);
			m_EfficiencyFactor = efficiency;
			m_Angle = getSIValue(ORIENTATION);
	
		}
	
	    /// <summary>
	    ///     Initialisation of the parameters specific to the rack and pinion object
	    /// </summary>
		protected internal override void initializeParameters()
		{
			Parameter objPactInertia = new Parameter(INERTIA_PINION, Parameter.NUMERICPARAM, "", 0f, UnitSelection.getDefaultUnitID(UnitSelection.INERTIA), UnitSelection.INERTIA, false);
			Parameter objPradius = new Parameter(DIAMETER_PINION, Parameter.NUMERICPARAM, "", 0f, UnitSelection.getDefaultUnitID(UnitSelection.LINEAR), UnitSelection.LINEAR, false);
			Parameter objPefficiency = new Parameter(EFFICIENCY, Parameter.NUMERICPARAM, "", 95f, UnitSelection.getDefaultUnitID(999), 999, false);
			// The unit ID and unit type are given as literals here, unlike the other parameters.
			Parameter objporientation = new Parameter(ORIENTATION, Parameter.NUMERICPARAM, "", 0f, 2, 27, false);
			Parameter objPEntryType = new Parameter(COF_FRICTION, Parameter.NUMERICPARAM, "", 0.05f, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter objPSeries = new Parameter(RACK_MASS, Parameter.NUMERICPARAM, "", 1f, UnitSelection.getDefaultUnitID(UnitSelection.MASS), UnitSelection.MASS, false);
			Parameter objPForce = new Parameter(COUPLING_INERTIA, Parameter.NUMERICPARAM, "", 0f, UnitSelection.getDefaultUnitID(UnitSelection.INERTIA), UnitSelection.INERTIA, false);
	
			m_objHash[INERTIA_PINION] = objPactInertia;
			m_objHash[DIAMETER_PINION] = objPradius;
			m_objHash[EFFICIENCY] = objPefficiency;
			m_objHash[ORIENTATION] = objporientation;
			m_objHash[COF_FRICTION] = objPEntryType;
			m_objHash[RACK_MASS] = objPSeries;
			m_objHash[COUPLING_INERTIA] = objPForce;
	
			objPactInertia = null;
			objPradius = null;
			objPefficiency = null;
			objporientation = null;
			objPEntryType = null;
			objPSeries = null;
			objPForce = null;
		}
	

	    /// <summary>
	    ///     This method is part of Actuator interface implementation.
	    ///     It is not supported by this class and throws a DataException.
	    /// </summary>
		protected internal override float computePeak_Thrust_Torque(int index)
		{
			throw new sellaro.exception.DataException("Method is not implemented.");
		}
	
	    /// <summary>
	    ///     This method is part of Actuator interface implementation.
	    ///     It is not supported by this class and throws a DataException.
	    /// </summary>
		protected internal override float computeRMS_Thrust_Torque(int index)
		{
			throw new sellaro.exception.DataException("Method is not implemented.");
		}
	
	}
}
