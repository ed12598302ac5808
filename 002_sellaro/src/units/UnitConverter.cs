using sellaro.exception;

namespace sellaro.units
{
	/// <summary> 
	/// This class instantiates an object of UnitData and provides various 
	/// methods which inturn call methods in UnitData to convert a particular unit ID in one unit to another.
	/// </summary>
	/// The following example shows how to instantiate the UnitData object and call methods on it to carry out unit conversions.
	/// <code>
	/// UnitConverter objUnitConv = new UnitConverter();
	/// float fltConvertedValue = objUnitConv.ConvertUnit(50.0f,1,1,1,2);
	/// </code>
	public class UnitConverter
	{
		/// <summary>
		/// Unit tables are loaded lazily on the first conversion that needs them, not in the
		/// constructor.
		/// </summary>
		private UnitData m_objUnitData;
		public virtual int DataMedia
		{
			set 
			{
				// Set DataMedia before the first conversion; once DataLoaded is true the
				// conversion methods do not load again.
				m_objUnitData.DataMedia = value;
			}
		}
		/// <summary> 
		/// Default Constructor used to instantiate an object of the UnitData Class.
		/// </summary>
		public UnitConverter()
		{
			m_objUnitData = new UnitData();
		}
		/// <summary> 
		/// Method to convert values from one unit to another.
		/// </summary>
		/// <param name="fltValue">Value that is to be converted.</param>
		/// <param name="intFromEntityID">Type of entity, e.g. TEMPERATURE, PRESSURE, LENGTH etc.</param>
		/// <param name="intFromUnitID">Type of Unit, e.g. METER, KILOMETER etc.</param> 
		/// <param name="intToEntityID">Type of entity your are trying to convert to. </param>
		/// <param name="intToUnitID">Type of Unit you are trying to convert to. </param>
		/// <returns>float : The converted value in the second unit i.e. the 'intToUnitID' unit type.</returns>
		/// <exception cref="DataException">
		///	Raises this exception if the two entity id's do not match.
		///	</exception>
		public virtual float ConvertUnit(float fltValue, int intFromEntityID,int intFromUnitID, int intToEntityID, int intToUnitID)
		{	
			if(intToEntityID != intFromEntityID)
			{
				throw new DataException("Enter Units belonging to the same Entity.");
			}

			// Entity 999 passes the value through unchanged, without any table lookup or load.
			if (intFromEntityID == 999)
				return fltValue;

			if (m_objUnitData.DataLoaded == false)
				m_objUnitData.loadDataFromMedia();

			Unit objFromUnit = m_objUnitData.items(intFromEntityID,intFromUnitID);
			Unit objToUnit = m_objUnitData.items(intToEntityID,intToUnitID);
			decimal fltDecimalValue = new decimal(fltValue);
			decimal fltDecimalFromValue = new decimal(objFromUnit.Conversion);
			decimal fltDecimalToValue = new decimal(objToUnit.Conversion);
			// value / from.Conversion * to.Conversion, done in decimal to avoid float rounding in
			// the middle, e.g. 50 with factors 1 and 1000 gives 50000. A zero factor makes Divide
			// throw DivideByZeroException. Only a pure scale is applied, so units that need an
			// offset are not handled here.
			fltValue = (float) decimal.ToDouble(decimal.Multiply(decimal.Divide(fltDecimalValue,fltDecimalFromValue),fltDecimalToValue));
			return fltValue;
		}

		/// <summary> 
		/// Method to convert values from a given unit to SI.
		/// </summary>
		/// <param name="fltValue">Value that is to be converted.</param>
		/// <param name="intFromEntityID">Type of entity, e.g. TEMPERATURE, PRESSURE, LENGTH etc.</param>
		/// <param name="intFromUnitID">Type of Unit, e.g. METER, KILOMETER etc.</param> 
		public virtual float ConvertToSI(float fltValue, int intFromEntityID, int intFromUnitID)
		{		
			if (intFromEntityID == 999)
				return fltValue;

			if (m_objUnitData.DataLoaded == false)
				m_objUnitData.loadDataFromMedia();

			Unit objFromUnit = m_objUnitData.items(intFromEntityID, intFromUnitID);
			// The target is the entity's SI unit, so the result is expressed in whatever unit
			// getSIunitID names for that entity.
			int intToUnitID = m_objUnitData.getSIunitID(intFromEntityID);
			Unit objToUnit = m_objUnitData.items(intFromEntityID,intToUnitID);
			decimal fltDecimalValue = new decimal(fltValue);
			decimal fltDecimalFromValue = new decimal(objFromUnit.Conversion);
			decimal fltDecimalToValue = new decimal(objToUnit.Conversion);
			fltValue = (float) decimal.ToDouble(decimal.Multiply(decimal.Divide(fltDecimalValue,fltDecimalFromValue),fltDecimalToValue));
			return fltValue;
		}

		
		/// <summary> 
		/// Method to convert values from SI to a given unit.
		/// </summary>
		/// <param name="fltValue">Value that is to be converted.</param>
		/// <param name="intToEntityID">Type of entity, e.g. TEMPERATURE, PRESSURE, LENGTH etc.</param>
		/// <param name="intToUnitID">Type of Unit, e.g. METER, KILOMETER etc.</param> 
		public virtual float ConvertFromSI(float fltValue, int intToEntityID, int intToUnitID)
		{
			if (intToEntityID == 999)
				return fltValue;

			if (m_objUnitData.DataLoaded == false)
				m_objUnitData.loadDataFromMedia();

			Unit objToUnit = m_objUnitData.items(intToEntityID,intToUnitID);
			int intFromUnitID = m_objUnitData.getSIunitID(intToEntityID);
			Unit objFromUnit = m_objUnitData.items(intToEntityID,intFromUnitID);
			decimal fltDecimalValue = new decimal(fltValue);
			decimal fltDecimalToValue = new decimal(objToUnit.Conversion);
			decimal fltDecimalFromValue = new decimal(objFromUnit.Conversion);
			// Same formula as ConvertUnit with SI as the source: value / SI factor * target
			// factor.
			fltValue = (float) decimal.ToDouble(decimal.Multiply(decimal.Divide(fltDecimalValue,fltDecimalFromValue),fltDecimalToValue));
			return fltValue;
		}
	}
}
