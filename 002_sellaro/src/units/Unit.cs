using System;
namespace sellaro.units
{
	
	/// <summary>
	/// A Unit object contains data for a UNIT that needs to be stored in the database.
	/// </summary>
	public class Unit
	{
		
		/// <summary>Getter/setter for UnitID. Read/Write </summary>
		virtual public int UnitID
		{
			get
			{
				return m_intUnitID;
			}
			
			set
			{
				m_intUnitID = value;
			}
			
		}
		
		/// <summary>Getter/setter for EntityID. Read/Write </summary>
		virtual public int EntityID
		{
			get
			{
				return m_intEntityID;
			}
			
			set
			{
				m_intEntityID = value;
			}
			
		}
		
		/// <summary>Getter/setter for UnitName. Read/Write </summary>
		virtual public System.String UnitName
		{
			get
			{
				return m_strUnitName;
			}
			set
			{
				m_strUnitName = value;
			}
		}

		/// <summary>Getter/setter for Con. Read/Write </summary>
		virtual public float Conversion
		{
			get
			{
				return m_fltConversion;
			}
			set
			{
				m_fltConversion = value;
			}
		}

		/// <summary>Getter/setter for SI_Default. Read/Write </summary>
		virtual public int SI_Default
		{
			get
			{
				return m_intSI_Default;
			}
			set
			{
				m_intSI_Default = value;
			}
		}
		
		/// <summary>Getter/setter for Metric_Default. Read/Write </summary>
		virtual public int Metric_Default
		{
			get
			{
				return m_intMetric_Default;
			}
			set
			{
				m_intMetric_Default = value;
			}
		}
		
		/// <summary>Getter/setter for Imperial_Default. Read/Write </summary>
		virtual public int Imperial_Default
		{
			get
			{
				return m_intImperial_Default;
			}
			set
			{
				m_intImperial_Default = value;
			}
		}

		/// <summary>Getter/setter for AI_Flag. Read/Write </summary>
		virtual public int AI_Flag
		{
			get
			{
				return m_intAI_Flag;
			}
			set
			{
				m_intAI_Flag = value;
			}
		}
		
		/// <summary>Getter/setter for Unit_System. Read/Write </summary>
		virtual public System.String  Unit_System
		{
			get
			{
				return m_strUnit_System;
			}
			set
			{
				m_strUnit_System = value;
			}
		}
		/// <summary>
		/// The short name for each unit
		/// </summary>
		private System.String m_strUnitName;
		/// <summary>
		/// A unique ID for every unit that is possible.
		/// </summary>
		private int m_intUnitID;
		/// <summary>
		/// The entity to which the unit belongs
		/// </summary>
		private int m_intEntityID;
		/// <summary>
		/// Conversion factor between the input to standard_SI
		/// </summary>
		private float m_fltConversion;
		/// <summary>
		/// 1 if default SI unit
		/// </summary>
		private int m_intSI_Default;
		/// <summary>
		/// 1 if default METRIC unit
		/// </summary>
		private int m_intMetric_Default;
		/// <summary>
		/// 1 if default Imperial unit
		/// </summary>
		private int m_intImperial_Default;
		/// <summary>
		/// Gives flag if instAbcd&algor integrated
		/// </summary>
		private int m_intAI_Flag;
		/// <summary>
		/// The unit system to which the unit belongs
		/// </summary>
		private System.String m_strUnit_System;
	}
}
