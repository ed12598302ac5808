/*
 * Holds a linear load as a mass and a thrust force, each in nominal, peak and RMS form. Every
 * value is stored as given, next to its own unit ID. The SI properties convert on each read
 * through a fresh UnitConverter, so the stored numbers and units never change, and the plain
 * getters return the raw numbers. The constructor tags the load type as linear and sets all six
 * values to zero in the default mass or force unit.
 */
namespace sellaro.sizing
{
	using UnitConverter = sellaro.units.UnitConverter;
	using UnitSelection = sellaro.units.UnitSelection;
	
	public class LinearLoadParameter:LoadParameters
	{
		public const System.String LOAD_TYPE = "LOAD_TYPE";
		public const System.String LOAD = "LOAD";
		public const System.String THRUST = "THRUST";
		/// <summary>
		/// Each value is only meaningful together with the unit ID stored beside it by the same
		/// setter.
		/// </summary>
		private float m_fLoad;
		private float m_fThrust;
		private int m_intThrustUnit;
		private int m_intLoadUnit;
		
		private float m_fPeakLoad;
		private float m_fPeakThrust;
		private int m_intPeakThrustUnit;
		private int m_intPeakLoadUnit;
		
		private float m_fRMSLoad;
		private float m_fRMSThrust;
		private int m_intRMSThrustUnit;
		private int m_intRMSLoadUnit;
		
		virtual public float SILoad
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				// Converted as a mass with the nominal load's own unit; the peak and RMS loads
				// below use their own units, so the three may be set in different units.
				return objUnit.ConvertToSI(m_fLoad, Parameter.UNIT_MASS, m_intLoadUnit);
			}
			
		}
		virtual public float PeakSILoad
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				return objUnit.ConvertToSI(m_fPeakLoad, Parameter.UNIT_MASS, m_intPeakLoadUnit);
			}
			
		}
		virtual public float RMSSILoad
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				return objUnit.ConvertToSI(m_fRMSLoad, Parameter.UNIT_MASS, m_intRMSLoadUnit);
			}
			
		}
		virtual public float SIThrust
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				// Same pattern for thrust, converted as a force with the thrust's own unit.
				return objUnit.ConvertToSI(m_fThrust, Parameter.UNIT_FORCE, m_intThrustUnit);
			}
			
		}
		virtual public float PeakSIThrust
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				return objUnit.ConvertToSI(m_fPeakThrust, Parameter.UNIT_FORCE, m_intPeakThrustUnit);
			}
			
		}
		virtual public float RMSSIThrust
		{
			get
			{
				UnitConverter objUnit = new UnitConverter();
				return objUnit.ConvertToSI(m_fRMSThrust, Parameter.UNIT_FORCE, m_intRMSThrustUnit);
			}
			
		}
		virtual public int LoadUnit
		{
			get
			{
				return m_intLoadUnit;
			}
			
		}
		virtual public int PeakLoadUnit
		{
			get
			{
				return m_intPeakLoadUnit;
			}
			
		}
		virtual public int RMSLoadUnit
		{
			get
			{
				return m_intRMSLoadUnit;
			}
			
		}
		virtual public int ThrustUnit
		{
			get
			{
				return m_intThrustUnit;
			}
			
		}
		virtual public int PeakThrustUnit
		{
			get
			{
				return m_intPeakThrustUnit;
			}
			
		}
		virtual public int RMSThrustUnit
		{
			get
			{
				return m_intRMSThrustUnit;
			}
			
		}
		
		public LinearLoadParameter()
		{
			// The type tag comes first, then zero values, so every SI property can convert from a
			// default unit before any setter is called.
			LoadType = LINEAR_LOAD;
			setLoad(0, UnitSelection.getDefaultUnitID(Parameter.UNIT_MASS));
			setThrust(0, UnitSelection.getDefaultUnitID(Parameter.UNIT_FORCE));
			
			setPeakLoad(0, UnitSelection.getDefaultUnitID(Parameter.UNIT_MASS));
			setPeakThrust(0, UnitSelection.getDefaultUnitID(Parameter.UNIT_FORCE));
			
			setRMSLoad(0, UnitSelection.getDefaultUnitID(Parameter.UNIT_MASS));
			setRMSThrust(0, UnitSelection.getDefaultUnitID(Parameter.UNIT_FORCE));
		}
		
		/// <summary>
		/// Value and unit are always replaced together; no setter changes the unit alone.
		/// </summary>
		virtual public void  setLoad(float param_Load, int loadUnit)
		{
			m_fLoad = param_Load;
			m_intLoadUnit = loadUnit;
		}
		
		virtual public void  setPeakLoad(float param_Load, int loadUnit)
		{
			m_fPeakLoad = param_Load;
			m_intPeakLoadUnit = loadUnit;
		}
		
		virtual public void  setRMSLoad(float param_Load, int loadUnit)
		{
			m_fRMSLoad = param_Load;
			m_intRMSLoadUnit = loadUnit;
		}
		
		virtual public float getLoad()
		{
			return m_fLoad;
		}
		
		virtual public float getPeakLoad()
		{
			return m_fPeakLoad;
		}
		virtual public float getRMSLoad()
		{
			return m_fRMSLoad;
		}
		
		virtual public void  setThrust(float param_Thrust, int thrustUnit)
		{
			m_fThrust = param_Thrust;
			m_intThrustUnit = thrustUnit;
		}
		
		virtual public void  setPeakThrust(float param_Thrust, int thrustUnit)
		{
			m_fPeakThrust = param_Thrust;
			m_intPeakThrustUnit = thrustUnit;
		}
		
		virtual public void  setRMSThrust(float param_Thrust, int thrustUnit)
		{
			m_fRMSThrust = param_Thrust;
			m_intRMSThrustUnit = thrustUnit;
		}
		
		virtual public float getThrust()
		{
			return m_fThrust;
		}
		
		virtual public float getPeakThrust()
		{
			return m_fPeakThrust;
		}
		virtual public float getRMSThrust()
		{
			return m_fRMSThrust;
		}
	}
}
