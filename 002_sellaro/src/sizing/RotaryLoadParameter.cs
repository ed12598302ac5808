/*
 * Holds a rotary load as an inertia and a torque, each in nominal, peak and RMS form. Every value
 * is stored with the unit ID the caller gave and converted to SI on each read through a fresh
 * UnitConverter. The constructor tags the type as rotary and sets nominal inertia to 1 and torque
 * to 0 in the default units. Peak and RMS values and their unit IDs stay at 0 until their setters
 * run.
 */
namespace sellaro.sizing
{
	using UnitConverter = sellaro.units.UnitConverter;
	using UnitSelection = sellaro.units.UnitSelection;
	
	public class RotaryLoadParameter:LoadParameters
	{
		virtual public float SIInertia
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				// Converted with the nominal inertia's own unit; RotaryLoad adds this to a
				// segment's inertia to get the total inertia.
				return objUnit.ConvertToSI(m_fInertia, Parameter.UNIT_INERTIA, m_intInertiaUnit);
			}
			
		}
		virtual public float PeakSIInertia
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				return objUnit.ConvertToSI(m_fPeakInertia, Parameter.UNIT_INERTIA, m_intPeakInertiaUnit);
			}
			
		}
		virtual public float RMSSIInertia
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				return objUnit.ConvertToSI(m_fRMSInertia, Parameter.UNIT_INERTIA, m_intRMSInertiaUnit);
			}
			
		}
		virtual public float SITorque
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				// Nominal torque in SI; RotaryLoad uses it both as a segment's thrust torque and
				// as the size of the load's friction torque.
				return objUnit.ConvertToSI(m_fTorque, Parameter.UNIT_TORQUE, m_intTorqueUnit);
			}
			
		}
		/// <summary>
		/// Converted with PeakTorqueUnit, the unit the peak torque was set in.
		/// </summary>
		virtual public float PeakSITorque
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				return objUnit.ConvertToSI(m_fPeakTorque, Parameter.UNIT_TORQUE, m_intPeakTorqueUnit);
			}
			
		}
		/// <summary>
		/// Like the peak value, converted with its own unit, RMSTorqueUnit.
		/// </summary>
		virtual public float RMSSITorque
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				return objUnit.ConvertToSI(m_fRMSTorque, Parameter.UNIT_TORQUE, m_intRMSTorqueUnit);
			}
			
		}
		virtual public int InertiaUnit
		{
			get
			{
				return m_intInertiaUnit;
			}
			
		}
		virtual public int PeakInertiaUnit
		{
			get
			{
				return m_intPeakInertiaUnit;
			}
			
		}
		virtual public int RMSInertiaUnit
		{
			get
			{
				return m_intRMSInertiaUnit;
			}
			
		}
		virtual public int TorqueUnit
		{
			get
			{
				return m_intTorqueUnit;
			}
			
		}
		virtual public int PeakTorqueUnit
		{
			get
			{
				return m_intPeakTorqueUnit;
			}
			
		}
		virtual public int RMSTorqueUnit
		{
			get
			{
				return m_intRMSTorqueUnit;
			}
			
		}
		
		private float m_fInertia;
		private float m_fTorque;
		private int m_intInertiaUnit;
		private int m_intTorqueUnit;
		
		private float m_fPeakInertia;
		private float m_fPeakTorque;
		private int m_intPeakInertiaUnit;
		private int m_intPeakTorqueUnit;
		
		private float m_fRMSInertia;
		private float m_fRMSTorque;
		private int m_intRMSInertiaUnit;
		private int m_intRMSTorqueUnit;
		
		public RotaryLoadParameter()
		{
			LoadType = ROTARY_LOAD;
			// Inertia starts at 1, not 0, so a fresh object adds one default unit of inertia
			// wherever it is used as a segment or load inertia.
			setInertia(1, UnitSelection.getDefaultUnitID(Parameter.UNIT_INERTIA));
			setTorque(0, UnitSelection.getDefaultUnitID(Parameter.UNIT_TORQUE));
		}
		
		/// <summary>
		/// Value and unit are set as a pair, and the SI properties use the unit from the last call.
		/// </summary>
		virtual public void  setInertia(float param_Inertia, int InertiaUnit)
		{
			m_fInertia = param_Inertia;
			m_intInertiaUnit = InertiaUnit;
		}
		
		virtual public void  setPeakInertia(float param_Inertia, int InertiaUnit)
		{
			m_fPeakInertia = param_Inertia;
			m_intPeakInertiaUnit = InertiaUnit;
		}
		
		virtual public void  setRMSInertia(float param_Inertia, int InertiaUnit)
		{
			m_fRMSInertia = param_Inertia;
			m_intRMSInertiaUnit = InertiaUnit;
		}
		
		virtual public float getInertia()
		{
			return m_fInertia;
		}
		
		virtual public float getPeakInertia()
		{
			return m_fPeakInertia;
		}
		virtual public float getRMSInertia()
		{
			return m_fRMSInertia;
		}
		
		virtual public void  setTorque(float param_Torque, int TorqueUnit)
		{
			m_fTorque = param_Torque;
			m_intTorqueUnit = TorqueUnit;
		}
		
		virtual public void  setPeakTorque(float param_Torque, int TorqueUnit)
		{
			m_fPeakTorque = param_Torque;
			m_intPeakTorqueUnit = TorqueUnit;
		}
		
		virtual public void  setRMSTorque(float param_Torque, int TorqueUnit)
		{
			m_fRMSTorque = param_Torque;
			m_intRMSTorqueUnit = TorqueUnit;
		}
		
		virtual public float getTorque()
		{
			return m_fTorque;
		}
		
		virtual public float getPeakTorque()
		{
			return m_fPeakTorque;
		}
		virtual public float getRMSTorque()
		{
			return m_fRMSTorque;
		}
	}
}
