/*
 * Computes bus power and regeneration figures for the current sizing solution from per-segment
 * rotary reflection values. setPageData parses the sizing string and requires at least one profile
 * group and validated load and reduction pages. It then reads the motor and drive part numbers,
 * voltage and motor inertia from getCurrentSolution and calls computePowerRequirement; any failed
 * check or exception clears all results. computePowerRequirement sums each segment's energy:
 * positive energy feeds the bus watts, and negative energy feeds the average and peak
 * regeneration. The reflection and preferences are static, so every instance sees the values set
 * last.
 */
using System;
using System.Collections;
using quavavia.sizing;
using sellaro.sizing;
using sellaro.units;
using sellaro.exception;
using quavavia.accessories;
using quavavia.shunt;

namespace quavavia.velsavan 
{
	public class PowerSizing : ResultsPage
	{
		private const int RATIOENTITYID_ROTARY = 29;
		private const int RATIOENTITYID_LINEAR = 30;
		private string m_strMotorSelected;
		private string m_strAmpSelected;
		private float m_fltBusWatt = 0f;
		private float m_fltAvgRegen = 0f;
		private float m_fltPeakRegen = 0f;
		private string m_strVoltage;
		private ProfilePage objProfilePage = new ProfilePage();
		private sellaro.sizing.SizingStringFactory objString;
        private sellaro.sizing.MechanicalComponent m_omechcomp;
        /// <summary>
        /// Static fields are shared by all PowerSizing instances; setPageData resets the reflection
        /// and preferences for every instance at once.
        /// </summary>
        public static string strPrevValue = "";
		private string strSizingString;
		private static sellaro.sizing.RotaryReflections m_objRotReflection;
		private static quavavia.accessories.MSPreferences m_objAppPreferences;
		private int nReducer = 0;
		private quavavia.sizing.MSUserInfo objUserInfo = new quavavia.sizing.MSUserInfo();
		private sellaro.units.UnitEntity m_objUnitEntity = new sellaro.units.UnitEntity();
		protected string strLine = "";
		private System.Collections.Hashtable hshInertiaDataToPrint = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable());

        /// <summary>
        /// Pairs of a percent-encoded sequence and the text it stands for; the encoded CR LF pair
        /// maps to an HTML &lt;br&gt; line break instead of a raw newline.
        /// </summary>
        private static string[][] escape = new string[][]
                {
                    new string[2] {"%0D%0A", "<br>"}
                    , new string[2] {"%3B", ";"}
                    , new string[2] {"%20", " "}
                    , new string[2] {"%2C", ","}
                    , new string[2] {"%7E", "~"}
                    , new string[2] {"%5E", "^"}
                    , new string[2] {"%21", "!"}
                    , new string[2] {"%24", "$"}               //$
                    , new string[2] {"%25", "%"}               //%
                    , new string[2] {"%26", "&"}
                    , new string[2] {"%28", "("}
                    , new string[2] {"%29", ")"}
                    , new string[2] {"%23", "#"}               //#
                    , new string[2] {"%60", "`"}
                    , new string[2] {"%27", "'"}
                    , new string[2] {"%22", "\""}
                    , new string[2] {"%3A", ":"}
                    , new string[2] {"%3C", "<"}
                    , new string[2] {"%3E", ">"}
                    , new string[2] {"%3F", "?"}
                    , new string[2] {"%7B", "{"}
                    , new string[2] {"%7D", "}"}
                    , new string[2] {"%5B", "["}
                    , new string[2] {"%5D", "]"}
                    , new string[2] {"%5C", "\\"}
                    , new string[2] {"%3D", "="}               //=
                    , new string[2] {"%7C", "|"}               //|
                };

		
		public PowerSizing() : base()
		{
		}
		
		
		public override void  initializePage()
		{
		}
		/// <summary>
		/// Resets every result and part number to empty or zero, so a page whose data can't be
		/// computed shows no stale figures from an earlier call.
		/// </summary>
		private void  clearData()
		{
			m_strMotorSelected = "";
			m_strAmpSelected = "";
			m_fltAvgRegen = 0f;
			m_fltBusWatt = 0f;
			m_fltPeakRegen = 0f;
			m_strVoltage = "";
		}
		
		public virtual void  setMotorPartNumber(string strMotPN)
		{
			m_strMotorSelected = strMotPN;
		}
		public string getMotorPartNumber()
		{
			return m_strMotorSelected;
		}
		
		public virtual void  setAmpPartNumber(string strAmpPN)
		{
			m_strAmpSelected = strAmpPN;
		}
		public string getAmpPartNumber()
		{
			return m_strAmpSelected;
		}
		
		public virtual void  setBusWatt(float fltBusWatt)
		{
			m_fltBusWatt = fltBusWatt;
		}
		public float getBusWatt()
		{
			return m_fltBusWatt;
		}
		
		public virtual void  setAvgRegen(float fltAvgRegen)
		{
			m_fltAvgRegen = fltAvgRegen;
		}
		public float getAvgRegen()
		{
			return m_fltAvgRegen;
		}
		
		public virtual void  setPeakRegen(float fltPeakRegen)
		{
			m_fltPeakRegen = fltPeakRegen;
		}
		public float getPeakRegen()
		{
			return m_fltPeakRegen;
		}
		
		public virtual void  setVoltage(string strVoltage)
		{
			m_strVoltage = strVoltage;
		}
		public string getVoltage()
		{
			return m_strVoltage;
		}

		public static void setm_objRotReflection(sellaro.sizing.RotaryReflections rotaryReflections)
		{
			m_objRotReflection = rotaryReflections;
		}
		
		public static void  setm_objAppPreferences(quavavia.accessories.MSPreferences pref)
		{
			m_objAppPreferences = pref;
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
		public virtual void  setm_fltMotorInertia(float f)
		{
			m_fltMotorInertia = f;
		}
		private float m_fltMotorInertia;
		
		/// <summary>
		/// Resets the static reflection and preferences to null before loading, so
		/// computePowerRequirement throws unless they are set again for this sizing string; that
		/// exception is caught below and clears all figures and part numbers.
		/// </summary>
		public override void  setPageData(string SystemPageSizingString)
		{
			strSizingString = SystemPageSizingString;
			objString = new sellaro.sizing.SizingStringFactory(SystemPageSizingString, "");
			
			m_objRotReflection = null;
			m_objAppPreferences = null;
			nReducer = 0;
			
			base.setPageData(SystemPageSizingString);
			
			objProfilePage = null;
			objProfilePage = new ProfilePage();
			objProfilePage.setPageData(SystemPageSizingString);
			
			// Without any profile group there are no segments to size, so results are cleared
			// before any solution is requested.
			if (objProfilePage.m_objGroupCollection.GroupCount == 0)
			{
				clearData();
				return ;
			}

			// Power figures are only computed when both the load and reduction pages report that
			// they have been validated.
			if (LoadPage.isValidated == false || ReductionPage.isValidated == false)
			{
				clearData();
				return;
			}
			
			SystemSizingSolution objSolution = null;
			AmplifierData objAmpData = null;
			string strAccepted = "Solution Accepted";
			try
			{
				objSolution = getCurrentSolution();
				
				setMotorPartNumber(objSolution.MotorPN);
				setAmpPartNumber(objSolution.DrivePN);
				setVoltage(objSolution.SystemVoltage);
				
				objAmpData = objSolution.AmplifierData;
				
				// The cast truncates the float, so 230.7 becomes 230.
				int nLineVoltage = (int) objSolution.getParameter("SYS_VOLTAGE").FloatValue;
				
				String MOTOR_INERTIA;
				
				// Picks the brake or non-brake motor inertia key according to the selector, so the
				// inertia matches the chosen motor variant.
				if(m_objSelector.hasBrake())
				    MOTOR_INERTIA = "MOTOR_INERTIA_BRAKE";
				    else
				    MOTOR_INERTIA = "MOTOR_INERTIA";
				    
				
				// Must be set before computePowerRequirement, because computeSegmentAverageTorque
				// reads it through getm_fltMotorInertia.
				setm_fltMotorInertia(objSolution.getSIValue(MOTOR_INERTIA));
			    
				computePowerRequirement(objAmpData, nLineVoltage);
            }
            catch (System.Exception)
            {
				// Any failure, including the null checks in computePowerRequirement, leaves every
				// result cleared rather than partly filled.
				clearData();
			}
		}

        public virtual void computePowerRequirement(quavavia.shunt.AmplifierData objAmpData, int intLineVoltage)
		{
			// Preconditions: the static reflection, the preferences and the amplifier data must
			// all be non-null, or a DataException is thrown before any result is changed.
			if (m_objRotReflection == null)
				throw new sellaro.exception.DataException("Rotary Reflection is null. It must be set before power sizing.");
			if (m_objAppPreferences == null)
				throw new sellaro.exception.DataException("Application Preferences is null. It must be set before computing shunt requirement.");
			if (objAmpData == null)
				throw new sellaro.exception.DataException("Amplifier Data parameter is null.");
			
			float fltSegTime = 0;
			
			float fltSegAvgTorque = 0;
			float fltET = 0;
			float fltTotalTime = 0;
			float fltEs = 0;
			float fltPs = 0;
			float fltEnerPos = 0;
			float fltPeakRegen = 0;
			
			int nSegCount = m_objRotReflection.Count;
			
			for (int x = 0; x < nSegCount; x++)
			{
				fltSegTime = m_objRotReflection.items(x).getSIValue(4);
                fltTotalTime = fltTotalTime + fltSegTime;
				fltSegAvgTorque = computeSegmentAverageTorque(x);
				
				float fltEs_SEG = calculateEnergySuppToLoad(x, fltSegAvgTorque, fltSegTime);
				
				// Non-negative energy counts as supplied from the bus. Negative energy is
				// regenerated, and it adds to the regen total and to the peak check.
				if (fltEs_SEG >= 0)
					fltEnerPos = fltEnerPos + fltEs_SEG;
				else
				{
                    // Zero-time segments give zero energy and take the first branch, so this
                    // division sees only segments whose time is not zero.
                    fltPs = fltEs_SEG / fltSegTime;
					fltET = fltET + fltEs_SEG;
					// Tracks magnitudes, so the peak is the largest regenerated power of any
					// single segment regardless of sign.
					fltPeakRegen = System.Math.Max(System.Math.Abs(fltPs), System.Math.Abs(fltPeakRegen));
				}
				
			}
			// Example: segments of 2 s with +100 and 1 s with −30 give 100/3 ≈ 33.3 bus watts,
			// −30/3 = −10 average regen and a peak of 30. With no segments, both divisions are 0/0
			// in float and yield NaN.
			float fltBusWatt = fltEnerPos / fltTotalTime;
			float fltAvgRegen = fltET / fltTotalTime;
			// Negated so the stored peak has the same negative sign as the average regeneration
			// (−30 in the example above).
			float fltPeakRegenInWatts = - fltPeakRegen;
			
			
			setBusWatt(fltBusWatt);
			setAvgRegen(fltAvgRegen);
			setPeakRegen(fltPeakRegenInWatts);
		}
		
		//Added for module called earlier by Shunt Display on 24-JAN-2005
		private float computeSegmentAverageTorque(int intSegmentIdx)
		{
            float fltSegTorque = 0;
            float fltAccTorque = 0;
            float fltNetAccTorque = 0;
            float fltFriTorque = 0;
            float fltGraTorque = 0;
            float fltAvgTorque = 0;

            fltSegTorque = m_objRotReflection.items(intSegmentIdx).getSIValue(12);
			// Adds the motor's own inertia term, motor inertia times item value 3, to the segment
			// torque, so the sum includes the torque for the motor rotor as well as the load.
			fltAccTorque = getm_fltMotorInertia() * m_objRotReflection.items(intSegmentIdx).getSIValue(3);
			fltNetAccTorque = fltSegTorque + fltAccTorque;
			fltFriTorque = m_objRotReflection.items(intSegmentIdx).getSIValue(8);
			fltGraTorque = m_objRotReflection.items(intSegmentIdx).getSIValue(16);
			// Item values 12, 8, 16 and 10 are summed with the motor term; for example, 2 + 0.5 +
			// 1 + 0.3 + 0.2 gives 4.0.
			fltAvgTorque = fltNetAccTorque  + fltFriTorque + fltGraTorque + m_objRotReflection.items(intSegmentIdx).getSIValue(10);
			
			return fltAvgTorque;
		}
		
		//Added for module called earlier by Shunt Display on 24-JAN-2005
		private float calculateEnergySuppToLoad(int intSegmentIdx, float fltAvgSegmentTorque, float fltSegmentTime)
		{
			// Energy for the segment is torque times item value 6 times segment time; its sign
			// follows the product, and that sign decides the branch in computePowerRequirement.
			return (fltAvgSegmentTorque * m_objRotReflection.items(intSegmentIdx).getSIValue(6) * fltSegmentTime);
		}
	}
}
