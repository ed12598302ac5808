/*
 * Works out how much excess energy an amplifier must shed while driving a multi-segment rotary
 * motion profile, then classifies whether that need is met. computeShuntRequirement can run only
 * after setm_objRotReflection and setm_objAppPreferences have been called. It turns the AC line
 * voltage into a DC level and from that gets the energy the amplifier capacitance can hold. It
 * then replays the profile segments several times, storing the results in the AmplifierData.
 * getShuntAvailabliltyMessage reads those stored results back and compares them with the internal
 * capacities and the drive limits, using a safety margin from the preferences. Each step is traced
 * to a text file in the temp folder.
 */
using System;
namespace quavavia.shunt
{
	
	public class ShuntCalculator:quavavia.velsavan.NordaZaTemplate
	{
		/// <summary>
		/// Convergence tolerance for the replay loop in calculatePowerRequirement. It is compared
		/// directly with the absolute fractional change in stored amplifier energy between passes,
		/// so 0.01 stops once a pass changes it by less than 1%.
		/// </summary>
		private float m_fltAmplifierEnergyPercentVariance = 0.01f;
		private sellaro.sizing.RotaryReflections m_objRotReflection;
		private quavavia.accessories.MSPreferences m_objAppPreferences;
		private float m_fltMotorInertia;
		
		/// <summary>
		/// Trace writer that receives the detailed log of every computeShuntRequirement call; it is
		/// reopened at the start of each call.
		/// </summary>
		private sellaro.webcd.CmpFileOutputWriter out1 = new sellaro.webcd.CmpFileOutputWriter(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "ShuntDetail.txt"));
		
		public override System.String getOutputFileName()
		{
			return "C:\\ShuntCalcDetail.txt";
		}
		
		/// <summary>
		/// These page lifecycle hooks from the base class do nothing here.
		/// </summary>
		public override void  initializePage()
		{
		}
		
		public override void  setPageData(System.String str)
		{
		}
		
		public override void  uninitializePage()
		{
		}
		
		/// <summary>
		/// Reads the requirements that computeShuntRequirement stored, so it gives a meaningful
		/// answer only after that call; m_objAppPreferences must also be set. Checks run in order
		/// and the first one that passes decides the result. For example, with capacity 100 W,
		/// requirement 70 W and margin 20, (100-70)/100*100 = 30 &gt;= 20, so if the peak check
		/// also passes it returns "Not Required". Single.Parse throws if the preference text is not
		/// a number.
		/// </summary>
		public virtual System.String getShuntAvailabliltyMessage(AmplifierData objAmpData)
		{
			float fltShuntRequirContPower = objAmpData.getm_fltContPowerRequirement();
			float fltShuntRequirPeakPower = objAmpData.getm_fltPeakPowerRequirement();

			System.String keyVal = "";
			keyVal = m_objAppPreferences.getParameter("SAFEMARG_SHUNT").StringValue;
			float fltPrefSafetyMargin = (float) System.Single.Parse(keyVal);

			float fltShuntCapaContPower = objAmpData.getm_objInternalShunt().getm_fltContPowerCapacity();
			float fltShuntCapaPeakPower = objAmpData.getm_objInternalShunt().getm_fltPeakPowerCapacity();

			// If the profile produced no excess power in either measure, nothing more is checked.
			if(fltShuntRequirContPower == (float) 0 && fltShuntRequirPeakPower == (float) 0.0)
			{
				return "Not Required";
			}

			// A zero capacity skips the internal comparison, which also avoids dividing by zero.
			if(fltShuntCapaContPower != (float) 0 && fltShuntCapaPeakPower != (float) 0.0)
			{
				if((((fltShuntCapaContPower-fltShuntRequirContPower)/fltShuntCapaContPower)*100 >= fltPrefSafetyMargin) &&
					(((fltShuntCapaPeakPower-fltShuntRequirPeakPower)/fltShuntCapaPeakPower)*100 >= fltPrefSafetyMargin))
				{
					return "Not Required";
				}
			}


			// The drive's own power limits are checked next, with the same margin formula.
			System.Single fltPrimaryContPower = objAmpData.getm_fltContPowerLimit();
			System.Single fltPrimaryPeakPower = objAmpData.getm_fltPeakPowerLimit();

			if(fltPrimaryContPower != (float) 0 && fltPrimaryPeakPower != (float) 0.0)
			{
				if((((fltPrimaryContPower-fltShuntRequirContPower)/fltPrimaryContPower)*100 >= fltPrefSafetyMargin) &&
					(((fltPrimaryPeakPower-fltShuntRequirPeakPower)/fltPrimaryPeakPower)*100 >= fltPrefSafetyMargin))
				{
					return "Required";
				}
			}

			// Reached when neither the internal capacity nor the drive limits leave the required
			// margin on both the continuous and the peak values.
			return "Drive Overload";
		}
		
		/// <summary>
		/// Sets the inherited OutputWriter to the trace file, then checks the three required inputs
		/// before doing any math. intLineVoltage is taken as an AC value and converted.
		/// </summary>
		public virtual void  computeShuntRequirement(AmplifierData objAmpData, int intLineVoltage)
		{
			OutputWriter = out1;
			
			((sellaro.webcd.CmpFileOutputWriter) out1).openFile();
			
			if(m_objRotReflection == null)
				throw new sellaro.exception.DataException("Rotary Reflection is null. It must be set before computing shunt requirement.");
			
			if(m_objAppPreferences == null)
				throw new sellaro.exception.DataException("Application Preferences is null. It must be set before computing shunt requirement.");
			
			if(objAmpData == null)
				throw new sellaro.exception.DataException("Amplifier Data parameter is null.");
			
			int intShuntOnValue = objAmpData.getm_intVShuntOn();
			out1.println("Shunt Turn ON = " + intShuntOnValue);
			
			float fltCapacitance = objAmpData.getm_fltCapacitance();
			out1.println("Capacitance = " + fltCapacitance);
			
			//First convert AC to DC
			float fltLineVoltInDC = getDCValue(intLineVoltage);
			out1.println("Line Voltage = " + fltLineVoltInDC);
			
			// A shunt-on voltage below the DC line voltage makes this limit negative.
			float fltAmpEnergyLimit = calculateAmpEnergyLimit(fltCapacitance, intShuntOnValue, fltLineVoltInDC);
			out1.println("Amp Energy Limit = " + fltAmpEnergyLimit);
			
			out1.println("--------------------------------------------------------");
			out1.println("CALCULATING POWER REQUIREMENT");
			out1.println("--------------------------------------------------------");
			calculatePowerRequirement(fltAmpEnergyLimit, objAmpData);
			
			out1.closeFile();
		}
		
		private float getDCValue(int AC_Voltage)
		{
			// Multiplies by the square root of 2. For example, 230 becomes about 325.27.
			return (float) (AC_Voltage * System.Math.Sqrt(2));
		}
		
		private float calculateAmpEnergyLimit(float fltCapacitance, int intShuntOnVoltage, float fltLineVoltageInDC)
		{
			return (float) (5e-07 * fltCapacitance * (System.Math.Pow(intShuntOnVoltage, 2) - System.Math.Pow(fltLineVoltageInDC, 2)));
		}
		
		/// <summary>
		/// Models the energy stored in the amplifier across consecutive segments. Energy the load
		/// returns raises it, energy the load draws lowers it, and it is clamped between zero and
		/// the limit. Any amount above the limit counts as excess for that segment. The stored
		/// energy carries over from one pass to the next, so repeated passes let it settle to a
		/// steady cycle.
		/// </summary>
		private void  calculatePowerRequirement(float fltAmpEnergyLimit, AmplifierData objAmpData)
		{
			float fltSegmentTorque = (float) 0.0;	// in Nm or Lb-in
			float fltSegmentTime = (float) 0.0;	// in s
			float fltSumShuntEnergy = (float) 0.0;	// in Joule
			float fltSumRegenEnergy = (float) 0.0;	// in Joule
			float fltSumSegmentTime = (float) 0.0;	// in s
			float fltSegmentEnergyJoule = (float) 0.0;	// in Joule
			float fltLocalAmpEnergy = (float) 0.0;	// in Joule
			float fltSegmentShuntEnergy = (float) 0.0;	// in Joule
			float fltSegmentShuntPower = (float) 0.0;	// in Watt
			float fltShuntEnergyPerSegment = (float) 0.0;	// in Watt
			float fltPeakShuntPower = (float) 0.0;		// in Watt
			float fltTotContPower = (float) 0.0;		// in Watt
			float fltContPowerRequirement = (float) 0.0;	// in Watt
			float fltLocalPreAmpEnergy = (float) 0.0;	// in Joule
			
			int intSegmentCount = m_objRotReflection.Count;
			// The profile is replayed at most five times, even if it has not converged.
			int intIterationCount = 5;
			
			for (int intCycle = 0; intCycle < intIterationCount; intCycle++)
			{
				out1.println("LOOP " + (intCycle + 1));
				out1.println("---------------------------------------------------------------------");
				// Per-pass sums restart here, so the stored excess and regen totals come from the
				// last pass run. The peak and continuous requirements keep their maximum over all
				// passes.
				fltSumShuntEnergy = (float) 0.0;
				fltSumRegenEnergy = (float) 0.0;
				fltSumSegmentTime = (float) 0.0;
				
				for (int intSegmentIdx = 0; intSegmentIdx < intSegmentCount; intSegmentIdx++)
				{
					out1.println("\tSegment " + (intSegmentIdx + 1));
					
					fltSegmentTime = m_objRotReflection.items(intSegmentIdx).getSIValue(4);
					fltSumSegmentTime += fltSegmentTime;
					out1.println("\t\tSegmentTime =  " + fltSegmentTime + " Profile Time = " + fltSumSegmentTime);
					
					fltSegmentTorque = computeSegmentAverageTorque(intSegmentIdx);
					out1.println("\t\tAverage Torque = " + fltSegmentTorque);
					
					fltSegmentEnergyJoule = calculateEnergySuppToLoad(intSegmentIdx, fltSegmentTorque, fltSegmentTime);
					out1.println("\t\tLoad Joules = " + fltSegmentEnergyJoule);
					
					// Example with a limit of 23.15: the stored energy is 10 and the segment
					// returns 20 (load energy -20). The stored energy rises to 30, the excess is
					// 6.85, and the stored energy is capped at 23.15.
					fltLocalAmpEnergy -= fltSegmentEnergyJoule;
					fltLocalAmpEnergy = (fltLocalAmpEnergy < 0 ) ? 0 : fltLocalAmpEnergy;
					out1.println("\t\tAmp Energy = " + fltLocalAmpEnergy);
					
					fltSegmentShuntEnergy = (fltLocalAmpEnergy > fltAmpEnergyLimit) ? fltLocalAmpEnergy - fltAmpEnergyLimit : 0;
					fltLocalAmpEnergy = (fltLocalAmpEnergy > fltAmpEnergyLimit) ? fltAmpEnergyLimit : fltLocalAmpEnergy;
					out1.println("\t\tShunt Segment Energy = " + fltSegmentShuntEnergy);
					
					fltSegmentShuntPower = calculateSegmentShuntPower(fltSegmentShuntEnergy, fltSegmentTime);
					out1.println("\t\tShunt Segment Power = " + fltSegmentShuntPower);
					
					fltSumShuntEnergy += fltSegmentShuntEnergy;
					out1.println("\t\tTotal Shunt Energy = " + fltSumShuntEnergy);
					
					// Only negative segment energies are added, so this total is zero or negative.
					fltSumRegenEnergy = (fltSegmentEnergyJoule < 0) ? fltSumRegenEnergy + fltSegmentEnergyJoule : fltSumRegenEnergy;
					out1.println("\t\tTotal Regen Energy = " + fltSumRegenEnergy);
					
					// Holds the larger of this segment's power and the running peak.
					fltShuntEnergyPerSegment = ((float) (fltSegmentShuntPower) > fltPeakShuntPower) ? fltSegmentShuntPower : fltPeakShuntPower;
					out1.println("\t\tPeak Shunt Power = " + fltShuntEnergyPerSegment);
					
					fltPeakShuntPower = ((float) (fltShuntEnergyPerSegment ) > fltPeakShuntPower) ? fltShuntEnergyPerSegment : fltPeakShuntPower;
					out1.println("\t\tPeak Shunt Power Requirement = " + fltPeakShuntPower);
					
					out1.println("---------------------------------------------------------------------");
				}
				
				// Average excess power over the pass. With no segments or zero total time this is
				// a float division by zero and gives NaN or infinity, not an exception.
				fltTotContPower = fltSumShuntEnergy/fltSumSegmentTime;
				out1.println("\tShunt Cont Power = " + fltTotContPower);
				
				fltContPowerRequirement = (fltTotContPower > fltContPowerRequirement) ? fltTotContPower : fltContPowerRequirement;
				out1.println("\tShunt Cont Power Requirement = " + fltContPowerRequirement);
				
				out1.println("\tPrevious cycle Amp Energy = " + fltLocalPreAmpEnergy);
				out1.println("\tCycle Amp Energy = " + fltLocalAmpEnergy);
				out1.println("\tVariance = " + ((fltLocalPreAmpEnergy - fltLocalAmpEnergy) / fltLocalAmpEnergy));
				// The first pass compares against a previous value of 0, so the ratio's magnitude
				// is 1 and the loop cannot stop there with the default tolerance. A stored energy
				// of 0 makes the ratio NaN or infinite and the loop continues.
				if (System.Math.Abs((fltLocalPreAmpEnergy - fltLocalAmpEnergy) / fltLocalAmpEnergy) < getm_fltAmplifierEnergyPercentVariance())
					break;
				
				fltLocalPreAmpEnergy = fltLocalAmpEnergy;
			}
			
			// These stored values are what getShuntAvailabliltyMessage later compares against the
			// capacities and limits.
			objAmpData.setm_fltAmpEnergyLimit(fltAmpEnergyLimit);
			objAmpData.setm_fltExcessEnergy(fltSumShuntEnergy);
			objAmpData.setm_fltTotalRegenEnergy(fltSumRegenEnergy);
			objAmpData.setm_fltContPowerRequirement(fltContPowerRequirement);
			objAmpData.setm_fltPeakPowerRequirement(fltPeakShuntPower);
		}
		
		/// <summary>
		/// Adds four torque terms from the segment's SI values. The acceleration term is increased
		/// by motor inertia times SI value 3, so setm_fltMotorInertia must be called first or that
		/// part is zero.
		/// </summary>
		private float computeSegmentAverageTorque(int intSegmentIdx)
		{
			float fltNormalAccelTorque = (float) 0.0;	// in Nm or Lb-in
			float fltMotorTorque = (float) 0.0;	// in Nm or Lb-in
			float fltAccelTorque = (float) 0.0;	// in Nm or Lb-in
			float fltThrustTorque = (float) 0.0;	// in Nm or Lb-in
			float fltFloorTorque = (float) 0.0;	// in Nm or Lb-in
			float fltGravTorque = (float) 0.0;	// in Nm or Lb-in
			
			fltNormalAccelTorque = m_objRotReflection.items(intSegmentIdx).getSIValue(12);
			out1.println("\t\tAverage Acceleration Torque = " + fltNormalAccelTorque);
			
			fltMotorTorque = getm_fltMotorInertia() * m_objRotReflection.items(intSegmentIdx).getSIValue(3);
			fltAccelTorque = fltNormalAccelTorque + fltMotorTorque;
			out1.println("\t\tMotor Inertia = " + getm_fltMotorInertia());
			out1.println("\t\tAv. Acceleration = " + m_objRotReflection.items(intSegmentIdx).getSIValue(3));
			out1.println("\t\tMotor Torque = " + fltMotorTorque);
			out1.println("\t\tAverage Acceleration Torque at Motor input shaft = " + fltAccelTorque);
			
			fltThrustTorque = m_objRotReflection.items(intSegmentIdx).getSIValue(8);
			out1.println("\t\tThrust Torque = " + fltThrustTorque);
			
			fltFloorTorque = m_objRotReflection.items(intSegmentIdx).getSIValue(16);
			out1.println("\t\tLoad Loss Torque = " + fltFloorTorque);
			
			fltGravTorque = m_objRotReflection.items(intSegmentIdx).getSIValue(10);
			out1.println("\t\tGrav. Torque = " + fltGravTorque);
			
			return fltAccelTorque + fltThrustTorque + fltFloorTorque + fltGravTorque;
		}
		
		/// <summary>
		/// Torque times SI value 6 times segment time; a negative result means the load returns
		/// energy.
		/// </summary>
		private float calculateEnergySuppToLoad(int intSegmentIdx, float fltAvgSegmentTorque, float fltSegmentTime)
		{
			out1.println("\t\tAverage Velocity = " + m_objRotReflection.items(intSegmentIdx).getSIValue(6));
			return (float) (fltAvgSegmentTorque * m_objRotReflection.items(intSegmentIdx).getSIValue(6) * fltSegmentTime);
		}
		
		private float calculateSegmentShuntPower(float fltSegmentShuntEnergy, float fltSegmentTime)
		{
			// A zero segment time gives infinity or NaN, which then feeds the peak comparison.
			return (float) (fltSegmentShuntEnergy / fltSegmentTime);
		}
		public virtual sellaro.sizing.RotaryReflections getm_objRotReflection()
		{
			return m_objRotReflection;
		}
		public virtual quavavia.accessories.MSPreferences getm_objAppPreferences()
		{
			return m_objAppPreferences;
		}
		public virtual float getm_fltMotorInertia()
		{
			return m_fltMotorInertia;
		}
		public virtual float getm_fltAmplifierEnergyPercentVariance()
		{
			return m_fltAmplifierEnergyPercentVariance;
		}
		/// <summary>
		/// Must be set before computeShuntRequirement; its Count sets how many segments each pass
		/// replays.
		/// </summary>
		public virtual void  setm_objRotReflection(sellaro.sizing.RotaryReflections rotaryReflections)
		{
			m_objRotReflection = rotaryReflections;
		}
		/// <summary>
		/// Supplies the SAFEMARG_SHUNT margin and is checked for null by computeShuntRequirement.
		/// </summary>
		public virtual void  setm_objAppPreferences(quavavia.accessories.MSPreferences pref)
		{
			m_objAppPreferences = pref;
		}
		/// <summary>
		/// Multiplies SI value 3 in computeSegmentAverageTorque.
		/// </summary>
		public virtual void  setm_fltMotorInertia(float f)
		{
			m_fltMotorInertia = f;
		}
		/// <summary>
		/// Changing this tolerance changes when the replay loop stops early.
		/// </summary>
		public virtual void  setm_fltAmplifierEnergyPercentVariance(float f)
		{
			m_fltAmplifierEnergyPercentVariance = f;
		}
	}
}
