using System;
using sellaro.sizing;
using sellaro.units;

namespace sellaro.mechanicalcomponent
{
	/// <summary>
	///     This class implements MechanicalComponent interface.
	///     This class has the design equations and attributes required by a linear load.
	///     A linear load is capable of transforming the rotary motion into translatory
	///     motion and vice versa.
	///     
	/// </summary>
	public class UserDefinedLinearLoad : MechanicalComponent, Actuator
	{
	
	    /// <summary>
	    ///    Returns true if the efficiency, the converted diameter and the
	    ///     actuator inertia are all greater than zero.
	    /// </summary>
	    public override bool Valid 
	    {
	        get 
	        {
	            bool blnIsValid = false;
	
	            // ACT_INERTIA is also required to be positive, unlike the pinion inertia of the
	            // rack and pinion.
	            blnIsValid = getSIValue(EFFICIENCY) > 0 && getSIValue(CONV_DIA) > 0 && getSIValue(ACT_INERTIA) > 0;
	            return blnIsValid;
	        }

	    }
	
	    public const string ACT_INERTIA = "ACT_INERTIA";
	    public const string LINEAR_MASS = "LINEAR_MASS";
	    public const string CONV_DIA = "CONV_DIA";
	    public const string EFFICIENCY = "EFFICIENCY";
	    public const string OPP_FORCE = "OPP_FORCE";
	
	
		private float m_LDTotalInertia;
		private float m_LoadInertia;
	
		private String m_CurveType;
		private float m_EfficiencyFactor;
	    private float m_AccTorque;
	    private float m_fricTorque;
	    private float m_graTorque;
	    private float m_thrustTorque;
		private float m_AverageVelocity;
		private float m_Ratio;
		private float m_Acceleration;
	    private float m_totInertia;
	    private float m_effInertia;
	
	    /// <summary>
	    ///     Default constructor for linear Load that creates an object.
	    /// </summary>
		public UserDefinedLinearLoad() : base()
		{
		}
	
	    /// <summary>
	    ///     Because the object has already been defined, it
	    ///     returns true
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
			m_CurveType = m_inputReflections.items(index).CurveType;
		}
	
	    /// <summary>
	    ///     This method returns the initial velocity by dividing it
	    ///     by the ratio. The SI unit of velocity is m/s and of ratio is m.
	    /// </summary>
		protected internal override float computeInitial_Velocity(int index)
		{
			float qVel = m_inputReflections.items(index).getSIValue(1);
			// m_Ratio is half of CONV_DIA, so dividing linear values by it gives rotary values. It
			// is zero until computeNonSegmentParameters has run.
			float sVel = qVel / m_Ratio;
			return sVel;
		}
	
	    /// <summary>
	    ///     This method returns the final velocity by dividing it
	    ///     by the ratio. The SI unit of velocity is m/s and of ratio is m.
	    /// </summary>
		protected internal override float computeFinal_Velocity(int index)
		{
			float qVel = m_inputReflections.items(index).getSIValue(2);
			float sVel = qVel / m_Ratio;
			return sVel;
		}
	
	    /// <summary>
	    ///     This method returns the displacement by dividing it
	    ///     by the ratio. The SI unit of displacement is m and of ratio is m.
	    ///     
	    /// </summary>
		protected internal override float computeDisplacement(int index)
		{
			float qDisp = m_inputReflections.items(index).getSIValue(5);
			float sDisp = qDisp / m_Ratio;
			return sDisp;
	
		}
	
	    /// <summary>
	    ///     This method returns the acceleration by dividing it
	    ///     by the ratio. The SI unit of acceleration is m/s/s and of ratio is m.
	    /// </summary>
		protected internal override float computeAcceleration(int index)
		{
			float qAcc = m_inputReflections.items(index).getSIValue(3);
			m_Acceleration = qAcc / m_Ratio;
			
			return m_Acceleration;
	
		}
	
	    /// <summary>
	    ///     This method calculates the average velocity in m/s
	    ///     by adding final and initial velocity and dividing the sum by 2.
	    ///     
	    /// </summary>
		protected internal override float computeAverage_Velocity(int index)
		{
			float sinitvel = m_finalReflections.items(index).getSIValue(1);
			float sfinalvel = m_finalReflections.items(index).getSIValue(2);
			m_AverageVelocity = (sfinalvel + sinitvel) / 2;
			return m_AverageVelocity;
	
		}
	
	    /// <summary>
	    ///     This method computes and returns the Load Inertia in
	    ///     kg m/m with the product of ratio squared and load inertia.
	    /// </summary>
		protected internal override float computeLoadInertia(int index)
		{
			float ldinertia = m_inputReflections.items(index).getSIValue(7);
			float sLdInertia = ldinertia * m_Ratio * m_Ratio;
			m_LoadInertia = sLdInertia;
			return sLdInertia;
		}
	
	
	
	    /// <summary>
	    ///     This method returns the total inertia in SI system i.e. kg m/m with the sum of 
	    ///     linear load's load inertia, actuator inertia and effective inertia.
	    /// </summary>
		protected internal override float computeTotal_Inertia(int index)
		{
			computeLoadInertia(index);
			// No effective inertia is kept separately here, so the acceleration torque below uses
			// the total inertia.
			m_effInertia = (float) 0.0;

	        // The LINEAR_MASS inertia from computeNonSegmentParameters and the segment load
	        // inertia are both counted in the total.
	        m_totInertia = m_effInertia + m_LDTotalInertia + m_LoadInertia + getSIValue(ACT_INERTIA);
			return m_totInertia;
	
		}
	
	    /// <summary>
	    ///     This method takes the loss due to efficiency and computes
	    ///     thrust torque by multiplying the same with efficiency factor.
	    ///     
	    /// </summary>
		protected internal override float computeThrust_Torque(int index)
		{
			// This multiplies the cached value in place, so computeEfficiencyFactor must run
			// before each call.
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
	    ///     This method returns the friction torque, which is zero for this load.
	    /// </summary>
		protected internal override float computeFriction_Torque(int index)
		{
			// The friction torque is always 0 here, because computeEfficiencyFactor sets it to
			// zero.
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
	    ///     * curve factor = 1.142857 incase of CURVE_S_1_4
	    ///     * curve factor = 1.454545 incase of CURVE_S_5_8
	    ///     * curve factor = 2 incase of CURVE_S_FULL
	    ///     
	    /// </summary>
		protected internal override float computePeak_Acceleration_Torque(int index)
		{
			float CurveFactor = 1.0f;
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
	    ///     * curve factor = 1.043281 incase of S-1/4
	    ///     * curve factor = 1.110927 incase of S-5/8
	    ///     * curve factor = 1.154701 incase of S-Full
	    ///     
	    /// </summary>
		protected internal override float computeRMS_Acceleration_Torque(int index)
		{
			float CurveFactor = 1.0f;
	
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
			float lossTorque = m_AccTorque * (m_EfficiencyFactor - 1); //efficiencyFactor came from 
																		//efficiencyfactor method
			return lossTorque;
		}
	
	    /// <summary>
	    ///     This method returns load Torque Losses, which is the thrust loss.
	    /// </summary>
		protected internal override float computeLoad_Loss_Torque(int index)
		{
			float lossThrust = m_finalReflections.items(index).getSIValue(14);
			float loadTorque = lossThrust;
			return loadTorque;
		}
	
	    /// <summary>
	    ///     This method does the calculations of total torque including the effect
	    ///     of the efficiency which is given by the percent efficiency.
	    /// </summary>
		protected internal override float computePeak_Total_Torque(int index)
		{
			float lossTorque = m_finalReflections.items(index).getSIValue(15);
			float Torque = m_finalReflections.items(index).getSIValue(12);
			// There is no coupling term, since all inertia is already inside the acceleration
			// torque.
			float peakTotalTorque = lossTorque + m_thrustTorque + Torque + m_graTorque;
			return peakTotalTorque;
	
		}
	
	    /// <summary>
	    ///     This method does the calculations of total RMS torque including the effect
	    ///     of efficiency which is given by the percent efficiency.
	    /// </summary>
		protected internal override float computeRMS_Total_Torque(int index)
		{
			float rms = m_finalReflections.items(index).getSIValue(13);
			float lossTorque = m_finalReflections.items(index).getSIValue(15);
	
			float rmsTotalTorque = lossTorque + m_thrustTorque + rms + m_graTorque;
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
	
			// Unlike the rack and pinion, the thrust comes from the OPP_FORCE parameter and not
			// from the segment's slot 8.
			float thrust = getSIValue(OPP_FORCE);
			m_thrustTorque = thrust * m_Ratio;
			float mass = getSIValue(LINEAR_MASS);
			// The full weight is applied with no orientation angle, so the load is treated as
			// vertical.
			m_graTorque = mass * 9.81f * m_Ratio;
			m_fricTorque=0;
			// This uses the total inertia, which makes m_effInertia unused in this class.
			m_AccTorque = m_totInertia * m_Acceleration;
			float netTorque = m_AccTorque + m_fricTorque + m_graTorque + m_thrustTorque;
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
	    ///     This method computes the load inertia of the linear mass, the efficiency factor
	    ///     and the ratio given by half the converted diameter.
	    /// </summary>
		protected internal override void computeNonSegmentParameters()
		{
			float mass = getSIValue(LINEAR_MASS);
			// For example the default CONV_DIA of 0.393701 in the default linear unit is converted
			// by getSIValue first, and then the mass times (diameter/2)² gives the inertia.
			float sHubInertia = mass * (float) (Math.Pow(getSIValue(CONV_DIA) / 2, 2));
			m_LDTotalInertia = sHubInertia;
			m_EfficiencyFactor = 100/getSIValue(EFFICIENCY);
			float ratio = getSIValue(CONV_DIA) / 2;
			m_Ratio = ratio;
		}
	
	    /// <summary>
	    ///     Initialisation of the parameters specific to the linear load object
	    ///     
	    /// </summary>
		protected internal override void initializeParameters()
		{
			Parameter objPactInertia = new Parameter(ACT_INERTIA, Parameter.NUMERICPARAM, "", 0f, UnitSelection.getDefaultUnitID(UnitSelection.INERTIA), UnitSelection.INERTIA, false);
			Parameter objPradiusRatio = new Parameter(LINEAR_MASS, Parameter.NUMERICPARAM, "", 0.5f, UnitSelection.getDefaultUnitID(UnitSelection.MASS), UnitSelection.MASS, false);
			Parameter objPconvDia = new Parameter(CONV_DIA, Parameter.NUMERICPARAM, "", 0.393701f, UnitSelection.getDefaultUnitID(UnitSelection.LINEAR), UnitSelection.LINEAR, false);
			Parameter objPefficiency = new Parameter(EFFICIENCY, Parameter.NUMERICPARAM, "", 90.0f, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter objPoppForce = new Parameter(OPP_FORCE, Parameter.NUMERICPARAM, "", 0.0f, UnitSelection.getDefaultUnitID(UnitSelection.FORCE), UnitSelection.FORCE, false);
	
			m_objHash[ACT_INERTIA] = objPactInertia;
			m_objHash[LINEAR_MASS] = objPradiusRatio;
			m_objHash[CONV_DIA] = objPconvDia;
			m_objHash[EFFICIENCY] = objPefficiency;
			m_objHash[OPP_FORCE] = objPoppForce;
	
			objPactInertia = null;
			objPradiusRatio = null;
			objPconvDia = null;
			objPefficiency = null;
			objPoppForce = null;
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
