/*
 * Plain holder for one shunt's data: type, id, part number, resistance, and continuous and peak
 * power capacity. Each value is read and written through a matching get and set method with no
 * validation.
 */
namespace quavavia.shunt
{
	
	public class ShuntData
	{
		/// <summary>
		/// Named type codes. setm_intType does not restrict its argument to them, and a new
		/// instance's type is 0 until it is set.
		/// </summary>
		public const int SHUNT_INTERNAL = 1;
		public const int SHUNT_EXTERNAL = 2;
		private int m_intType;
		private int m_intShuntId;
		/// <summary>
		/// Null until setm_strPartnumber is called.
		/// </summary>
		private System.String m_strPartnumber;
		private float m_fltResistance;
		private float m_fltContPowerCapacity;
		private float m_fltPeakPowerCapacity;
		
		public virtual float getm_fltContPowerCapacity()
		{
			return m_fltContPowerCapacity;
		}
		public virtual float getm_fltPeakPowerCapacity()
		{
			return m_fltPeakPowerCapacity;
		}
		public virtual float getm_fltResistance()
		{
			return m_fltResistance;
		}
		public virtual int getm_intShuntId()
		{
			return m_intShuntId;
		}
		public virtual int getm_intType()
		{
			return m_intType;
		}
		public virtual System.String getm_strPartnumber()
		{
			return m_strPartnumber;
		}
		public virtual void  setm_fltContPowerCapacity(float f)
		{
			m_fltContPowerCapacity = f;
		}
		public virtual void  setm_fltPeakPowerCapacity(float f)
		{
			m_fltPeakPowerCapacity = f;
		}
		public virtual void  setm_fltResistance(float f)
		{
			m_fltResistance = f;
		}
		public virtual void  setm_intShuntId(int i)
		{
			m_intShuntId = i;
		}
		public virtual void  setm_intType(int i)
		{
			m_intType = i;
		}
		public virtual void  setm_strPartnumber(System.String partNumber)
		{
			m_strPartnumber = partNumber;
		}
	}
}
