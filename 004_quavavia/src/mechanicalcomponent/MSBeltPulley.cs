/*
 * Reflects each motion segment's values through a driver/driven pulley stage: kinematic values are
 * multiplied by the diameter ratio, torques are divided by it and the reflected load inertia is
 * divided by its square. computeNonSegmentParameters derives the ratio, the stage's own inertia
 * and a starting efficiency factor, and the per-segment methods all read these. Per segment, the
 * acceleration, average velocity and total inertia methods store results in fields.
 * computeEfficiencyFactor then reads those fields to set the torque fields and the efficiency
 * factor, which the torque methods apply. Several totals also add values already present in
 * m_finalReflections.
 */
using System;

namespace quavavia.mechanicalcomponent
{
	public class MSBeltPulley : sellaro.mechanicalcomponent.BeltPulley
	{
		private string m_CurveType;
		/// <summary>
		/// Half the segment's jerk percentage, set by getJerkPercentage; the peak and RMS
		/// acceleration torque formulas read it, so those need getJerkPercentage called first for
		/// the segment.
		/// </summary>
		private float fJp = 0.0f;

		/// <summary>
		/// Driven diameter over driver diameter; kinematic values are multiplied by it, torques
		/// divided by it and reflected load inertia divided by its square.
		/// </summary>
		private float m_ratioFactor;
		private float m_BeltPulleyInertia;
		/// <summary>
		/// Starts as 100/EFFICIENCY, then computeEfficiencyFactor resets it per segment to
		/// 100/EFFICIENCY, EFFICIENCY/100 or 1.
		/// </summary>
		private float m_EfficiencyFactor;
		private float m_AverageVelocity;
		private float m_Acceleration;
		private float m_AccTorque;
		private float m_fricTorque;
		private float m_graTorque;
		private float m_thrustTorque;
		private float m_peakThrustTorque;
		private float m_rmsThrustTorque;
		private float m_TotalInertia;
		private float m_oldTotalInertia;
		/// <summary>
		/// Pulley-stage inertia plus reflected load inertia, without coupling inertia, so
		/// m_TotalInertia minus this field equals COUPLING_INERTIA.
		/// </summary>
		private float m_effInertia;

		public  override bool Valid														
		{
			get
			{
				bool valid = false;
				// Both diameters must be positive because computeNonSegmentParameters divides by
				// them, and efficiency must be positive because it is the divisor in
				// 100/EFFICIENCY.
				valid = getSIValue("EFFICIENCY") > 0 && getSIValue("DN_DIAMETER") > 0 && getSIValue("DR_DIAMETER") > 0;
				return valid;
			}
		}

		public MSBeltPulley()
		{
		}

		public override bool isDefined()
		{
			return(true);
		}

		protected override void initializeCalculations(int index)
		{
			m_CurveType = m_inputReflections.items(index).CurveType;
		 }

		protected override float getJerkPercentage(int index)
		{
			float fTemp = m_inputReflections.items(index).getSIValue(9);	
			// Returns the raw percentage but keeps half of it in fJp, so 100 percent gives fJp =
			// 0.5.
			fJp = fTemp / 200;
			return fTemp;
		}

		protected override float computeInitial_Velocity(int index)
		{
			float velocity = m_inputReflections.items(index).getSIValue(1);
			// Example: DN_DIAMETER 100 and DR_DIAMETER 50 give a ratio of 2, so an input velocity
			// of 10 becomes 20; the other kinematic methods scale the same way.
			float temp = velocity * m_ratioFactor;
			return temp;
		}

		protected override float computeFinal_Velocity(int index)
		{
			float velocity = m_inputReflections.items(index).getSIValue(2);
			float temp = velocity * m_ratioFactor;
			return temp;
		}


		protected override float computeAcceleration(int index)
		{
			float accInROH = m_inputReflections.items(index).getSIValue(3);	
			// Stored because computeEfficiencyFactor and the total torque methods multiply inertia
			// by it.
			m_Acceleration = accInROH * m_ratioFactor;
			return m_Acceleration;			
		}

		protected override float computeDisplacement(int index)
		{
			float displacement = m_inputReflections.items(index).getSIValue(5);		
			float temp = displacement * m_ratioFactor;
			return temp ;
		}

		protected override float computeAverage_Velocity(int index)
		{	
			float avgVelocity = m_inputReflections.items(index).getSIValue(6);
			m_AverageVelocity = avgVelocity * m_ratioFactor;			
			return m_AverageVelocity;			
		}

		protected override float computeLoadInertia(int index)
		{
			// Zero here; this stage's own inertia enters through m_BeltPulleyInertia in
			// computeTotal_Inertia.
			return 0.0f;
		}

		protected override float computeTotal_Inertia(int index)
		{
			m_oldTotalInertia = m_inputReflections.items(index).getSIValue(7);
			// Example: a load inertia of 8 through a ratio of 2 adds 8/4 = 2 to the pulley
			// inertia.
			m_effInertia = m_BeltPulleyInertia + (m_oldTotalInertia/(m_ratioFactor * m_ratioFactor));
			m_TotalInertia = m_effInertia + getSIValue("COUPLING_INERTIA");
			return m_TotalInertia;
		}
		
		protected override float computeThrust_Torque(int index)
		{				
			// Scales the value that computeEfficiencyFactor set, so this method and the peak, RMS,
			// gravitational and friction methods rely on that method having run for the segment.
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
			// Example: a jerk of 50 percent gives fJp 0.25, so peak torque is the acceleration
			// torque times 1/0.75 ≈ 1.333.
			float temp1 = 1f/(1-fJp);
			float temp = m_AccTorque *temp1;
			return temp ;
		}	

		protected override float computeRMS_Acceleration_Torque(int index)
		{
			// With fJp 0.25 the factor is 1.333 × sqrt(2/3) ≈ 1.089; with fJp 0 it is 1, which
			// equals the plain acceleration torque.
			float temp = (1f/(1f -fJp)) * (float)Math.Sqrt((3-(4*fJp))/3);
			float temp1 = m_AccTorque * temp;
			return temp1;
		}	

		protected override float computeAcceleration_Loss_Torque(int index)
		{
			// Extra torque from the efficiency factor: a factor of 1.111 gives +0.111 ×
			// m_AccTorque, and a factor of 0.9 gives −0.1 × m_AccTorque.
			float tempVal = m_AccTorque * (m_EfficiencyFactor -1);
			return tempVal;
		}
		
		protected override float computeLoad_Loss_Torque(int index)
		{
			float temp;
			float tempVal;
			float temp1;
		
			temp = m_inputReflections.items(index).getSIValue(16);
			// Input value 16 is scaled by the efficiency factor and divided by the ratio, then
			// added to value 15 already stored in this segment's final reflection.
			tempVal = temp *  m_EfficiencyFactor * (1/m_ratioFactor);
			temp1 = ((sellaro.sizing.Reflections)m_finalReflections).items(index).getSIValue(15); 
			return  (tempVal + temp1);
		}

		protected override float computePeak_Total_Torque(int index)
		{
			float temp;
			float temp1;
			float temp2;

			temp = ((sellaro.sizing.Reflections)m_finalReflections).items(index).getSIValue(16); 
			temp1 = ((sellaro.sizing.Reflections)m_finalReflections).items(index).getSIValue(13); 
			// Because m_TotalInertia = m_effInertia + COUPLING_INERTIA, this term is the coupling
			// inertia times the acceleration.
			temp2 = (m_TotalInertia - m_effInertia) * m_Acceleration;	 

			return (temp + m_peakThrustTorque + temp1 + m_graTorque + temp2);
		}
		
		protected override float computeRMS_Total_Torque(int index)
		{
			float temp;
			float temp1;
			float temp2;

			temp = ((sellaro.sizing.Reflections)m_finalReflections).items(index).getSIValue(16); 
			temp1 = ((sellaro.sizing.Reflections)m_finalReflections).items(index).getSIValue(14); 
			temp2 = (m_TotalInertia - m_effInertia) * m_Acceleration;	 
			return (temp + m_rmsThrustTorque + temp1 + m_graTorque + temp2);
		}

		protected override void finalizeCalculations(int index)
		{
			((sellaro.sizing.Reflections)m_finalReflections).items(index).CurveType = m_inputReflections.items(index).CurveType;
		}

		protected override void computeEfficiencyFactor(int index)
		{			
			// Input torques are only divided by the ratio here; the individual torque methods
			// apply the efficiency factor later.
			m_thrustTorque = m_inputReflections.items(index).getSIValue(8) * (1/m_ratioFactor);
			m_peakThrustTorque = m_inputReflections.items(index).getSIValue(20) * (1/m_ratioFactor);
			m_rmsThrustTorque = m_inputReflections.items(index).getSIValue(21) * (1/m_ratioFactor);
			m_graTorque = m_inputReflections.items(index).getSIValue(10) * (1/m_ratioFactor);
			m_fricTorque = m_inputReflections.items(index).getSIValue(11) * (1/m_ratioFactor);	 
			// Negative average velocity forces friction negative, zero velocity removes it, and
			// positive velocity keeps the reflected value with its own sign.
			if (m_AverageVelocity < 0)
				m_fricTorque = Math.Abs(m_fricTorque) * -1;
			else if(m_AverageVelocity == 0 )
 				m_fricTorque = 0;
						
			// Uses m_effInertia and m_Acceleration, so computeTotal_Inertia and
			// computeAcceleration must already have run for this segment.
			m_AccTorque = m_effInertia * m_Acceleration;
			float temp = m_rmsThrustTorque + m_graTorque + m_fricTorque + m_AccTorque;				

			// If the torque sum and velocity share a sign, torques are divided by efficiency (90
			// gives 1.111). If the signs differ, torques are multiplied by it (0.9). A zero
			// product leaves torques unchanged.
			if( (temp * m_AverageVelocity) > 0)
				m_EfficiencyFactor = 100/getSIValue("EFFICIENCY") ;
			else if( (temp * m_AverageVelocity) < 0)
				m_EfficiencyFactor = getSIValue("EFFICIENCY")/100;
			else
				m_EfficiencyFactor = 1;		
		}

		protected override void computeNonSegmentParameters()
		{
			// Guards the ratio and reflected inertia below, which divide by the diameters.
			if(getSIValue("DR_DIAMETER")==0 || getSIValue("DN_DIAMETER")==0)
				throw new sellaro.exception.DataException("Divide By Zero Exception");

			m_ratioFactor = getSIValue("DN_DIAMETER") / getSIValue("DR_DIAMETER");
			m_EfficiencyFactor = 100/getSIValue("EFFICIENCY");

			float NIiR = getSIValue("DN_INERTIA") / (m_ratioFactor * m_ratioFactor);
			// BELT_MASS times the squared driver radius; for example, a diameter of 0.1 gives
			// 0.05² = 0.0025 times the mass.
			float mass = getSIValue("BELT_MASS") * (float)(Math.Pow(getSIValue("DR_DIAMETER")/2,2));
			m_BeltPulleyInertia = getSIValue("DR_INERTIA") + NIiR + mass;
		}

		protected override void initializeParameters()
		{
			// Registers the seven parameters that getSIValue reads; all default to 0 except
			// EFFICIENCY, which defaults to 90.
			sellaro.sizing.Parameter temp = new sellaro.sizing.Parameter("DR_INERTIA", 2, "",0f,sellaro.units.UnitSelection.getDefaultUnitID(11),11,false);
			sellaro.sizing.Parameter temp1 = new sellaro.sizing.Parameter("DR_DIAMETER", 2, "",0f,sellaro.units.UnitSelection.getDefaultUnitID(1),1,false);
			sellaro.sizing.Parameter temp2 = new sellaro.sizing.Parameter("DN_INERTIA", 2, "",0f,sellaro.units.UnitSelection.getDefaultUnitID(11),11,false);
			sellaro.sizing.Parameter temp3 = new sellaro.sizing.Parameter("DN_DIAMETER",	2, "",0f,sellaro.units.UnitSelection.getDefaultUnitID(1),1,false);
			sellaro.sizing.Parameter temp4 = new sellaro.sizing.Parameter("COUPLING_INERTIA", 2, "",0f,sellaro.units.UnitSelection.getDefaultUnitID(11),11,false);
			sellaro.sizing.Parameter temp5 = new sellaro.sizing.Parameter("EFFICIENCY", 2, "", 90f,sellaro.units.UnitSelection.getDefaultUnitID(999),999,false);
			sellaro.sizing.Parameter temp6 = new sellaro.sizing.Parameter("BELT_MASS", 2, "", 0.0f,sellaro.units.UnitSelection.getDefaultUnitID(8),8,false);

			m_objHash["DR_INERTIA"] = temp;
			m_objHash["DR_DIAMETER"] = temp1;
			m_objHash["DN_INERTIA"] = temp2;
			m_objHash["DN_DIAMETER"] = temp3 ;
			m_objHash["COUPLING_INERTIA"] = temp4;
			m_objHash["EFFICIENCY"] = temp5;
			m_objHash["BELT_MASS"] = temp6;             

			temp = null;
			temp1 = null;
			temp2 = null;
			temp3 = null;
			temp4 = null;
			temp5 = null;
			temp6 = null;
		}
	}	  
}
