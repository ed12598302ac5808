/*
 * Holds values used for shunt resistor selection through plain getter and setter pairs. Setters
 * store their argument as given, without checks. Fields start at zero or null until set. Shunt
 * objects and the external shunt array are passed by reference, so a caller's later changes to
 * them show through here.
 */
using System.Windows.Forms;
using sellaro.sizing;
using sellaro.exception;
namespace quavavia.shunt
{
	/// <summary>
	/// This class contains all the pertinent data needed to select a shunt resistor.
	/// </summary>
	public class AmplifierData
	{
		/// <summary>
		/// Kept separately from the internal shunt, and possibly null.
		/// </summary>
		private ShuntData[] m_arrExternalShunts;
		private ShuntData m_objInternalShunt;
		private float m_fltTotalRegenEnergy;
		private float m_fltAmpEnergyLimit;
		private float m_fltExcessEnergy;
		private float m_fltContPowerRequirement;
		private float m_fltPeakPowerRequirement;
		/// <summary>
		/// Voltage values are held as whole numbers, while energy, power, capacitance and
		/// resistance are floats.
		/// </summary>
		private int m_intVShuntOn;
		private int m_intVoltageSetting;
		private int m_intVoltageRating;
		private float m_fltCapacitance;
		private float m_fltMinShuntResistanceLimit;
		private float m_fltPeakPowerLimit;
		private float m_fltContPowerLimit;
		/// <summary>
		/// Returns the stored array itself, so changes made through it alter this object's data.
		/// </summary>
		public virtual ShuntData[] getm_arrExternalShunts()
		{
			return this.m_arrExternalShunts;
		}

		public virtual float getm_fltAmpEnergyLimit()
		{
			return this.m_fltAmpEnergyLimit;
		}
		
		public virtual float getm_fltContPowerLimit()
		{
			return this.m_fltContPowerLimit;
		}

		public virtual float getm_fltContPowerRequirement()
		{
			return this.m_fltContPowerRequirement;
		}

		public virtual float getm_fltExcessEnergy()
		{
			return this.m_fltExcessEnergy;
		}

		public virtual float getm_fltCapacitance()
		{
			return this.m_fltCapacitance;
		}

		public virtual int getm_intVShuntOn()
		{
			return this.m_intVShuntOn;
		}

		public virtual int getm_intVoltageSetting()
		{
			return this.m_intVoltageSetting;
		}

		public virtual int getm_intVoltageRating()
		{
			return this.m_intVoltageRating;
		}
		public virtual float getm_fltMinShuntResistanceLimit()
		{
			return this.m_fltMinShuntResistanceLimit;
		}

		public virtual float getm_fltPeakPowerLimit()
		{
			return this.m_fltPeakPowerLimit;
		}

		public virtual float getm_fltPeakPowerRequirement()
		{
			return this.m_fltPeakPowerRequirement;
		}

		public virtual float getm_fltTotalRegenEnergy()
		{
			return this.m_fltTotalRegenEnergy;
		}

		/// <summary>
		/// Returns the stored instance, or null if none was set.
		/// </summary>
		public virtual ShuntData getm_objInternalShunt()
		{
			return this.m_objInternalShunt;
		}

		
		/// <summary>
		/// Keeps the caller's array rather than a copy; null is accepted.
		/// </summary>
		public virtual void setm_arrExternalShunts(ShuntData[] shunts)
		{
			this.m_arrExternalShunts = shunts;
		}

		public virtual void setm_fltAmpEnergyLimit(float f)
		{
			this.m_fltAmpEnergyLimit = f;
		}

		public virtual void setm_fltContPowerLimit(float f)
		{
			this.m_fltContPowerLimit = f;
		}

		public virtual void setm_fltContPowerRequirement(float f)
		{
			this.m_fltContPowerRequirement = f;
		}

		public virtual void setm_fltExcessEnergy(float f)
		{
			this.m_fltExcessEnergy = f;
		}

		public virtual void setm_fltCapacitance(float f)
		{
			this.m_fltCapacitance = f;
		}

		public virtual void setm_intVShuntOn(int i)
		{
			this.m_intVShuntOn = i;
		}

		public virtual void setm_intVoltageSetting(int i)
		{
			this.m_intVoltageSetting = i;
		}

		public virtual void setm_intVoltageRating(int i)
		{
			this.m_intVoltageRating = i;
		}
		public virtual void setm_fltMinShuntResistanceLimit(float f)
		{
			this.m_fltMinShuntResistanceLimit = f;
		}

		public virtual void setm_fltPeakPowerLimit(float f)
		{
			this.m_fltPeakPowerLimit = f;
		}

		public virtual void setm_fltPeakPowerRequirement(float f)
		{
			this.m_fltPeakPowerRequirement = f;
		}

		public virtual void setm_fltTotalRegenEnergy(float f)
		{
			this.m_fltTotalRegenEnergy = f;
		}

		/// <summary>
		/// Stores the reference as given; null is accepted.
		/// </summary>
		public virtual void setm_objInternalShunt(ShuntData shunt)
		{
			this.m_objInternalShunt = shunt;
		}

	}
}
