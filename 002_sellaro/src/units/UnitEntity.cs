/*
 * Holds the units of one measured entity, such as torque or inertia, in a list filled from a
 * UnitData source. loadData makes the source load its data on first use, then replaces the list
 * with the units returned for an entity id, optionally narrowed by a system-type string. Lookups
 * then read that list by position or by unit id. The constants name the entity ids that parameters
 * carry.
 */
using System;
using sellaro.units;
namespace sellaro.units
{
	
	public class UnitEntity
	{
		
		public const System.String SI_SYSTEM = "100";
		public const System.String METRIC_SYSTEM = "010";
		public const System.String IMPERIAL_SYSTEM = "001";
		public const int LINEAR_DISTANCE = 1;
		public const int ANGULAR_DISTANCE = 2;
		public const int VELOCITY = 3;
		public const int ANGULAR_VELOCITY = 4;
		public const int ACCELERATION = 5;
		public const int ANGULAR_ACCELERATION = 6;
		public const int TIME = 7;
		public const int MASS = 8;
		public const int FORCE = 9;
		public const int TORQUE = 10;
		public const int INERTIA = 11;
		public const int POWER = 12;
		public const int TEMPERATURE = 13;
		public const int TORQUE_CONSTANT = 14;
		public const int DAMPING_CONSTANT = 15;
		public const int THERMAL_RESISTANCE = 16;
		public const int RESISTANCE = 17;
		public const int INDUCTANCE = 18;
		public const int CURRENT = 19;
		public const int TEMPERATURE_COEFFICIENT = 20;
		public const int CAPACITANCE = 21;
		public const int VOLTAGE = 22;
		public const int DENSITY = 23;
		public const int ROLLOFF = 24;
		public const int MAGNET_TEMP_COEFFICIENT = 25;
		public const int PITCH = 26;
		public const int INCLINATION = 27;
		public const int FORCE_CONSTANT = 28;
		public const int ROTARY_RATIO = 29;
		public const int LINEAR_RATIO = 30;
		public const int NO_UNIT = 999;
		// Other names of the entity ids above
		public const int DISPLACEMENT_ID = LINEAR_DISTANCE;
		public const int ANGLE_ID = ANGULAR_DISTANCE;
		public const int VELOCITY_ID = VELOCITY;
		public const int ACCELERATION_ID = ACCELERATION;
		public const int ANG_ACCELERATION_ID = ANGULAR_ACCELERATION;
		public const int TIME_ID = TIME;
		public const int MASS_ID = MASS;
		public const int FORCE_ID = FORCE;
		public const int TORQUE_ID = TORQUE;
		public const int INERTIA_ID = INERTIA;
		public const int NON_ENTITY_ID = NO_UNIT;
		/// <summary>
		/// Source of unit records; created in the constructor, so DataMedia and loadData can use it
		/// at once.
		/// </summary>
		private UnitData m_objUnitData;
		virtual public int Count
		{
			get
			{
				return vcEntityUnits.Count;
			}
			
		}
		virtual public int DataMedia
		{
			set
			{
				m_objUnitData.DataMedia = value;
			}
			
		}
		/// <summary>
		/// Starts empty, so Count is 0 and every lookup fails until loadData runs; each loadData
		/// call replaces this list rather than adding to it.
		/// </summary>
		private System.Collections.ArrayList vcEntityUnits = System.Collections.ArrayList.Synchronized(new System.Collections.ArrayList(5));
		
		public UnitEntity()
		{
			m_objUnitData = new UnitData();
		}
		
		/// <summary>
		/// Positions are 1-based: getItem(1) returns the first loaded unit, and getItem(0) asks the
		/// list for index -1.
		/// </summary>
		virtual public Unit getItem(int intIndex)
		{
			return (Unit) vcEntityUnits[intIndex - 1];
		}
		
		/// <summary>
		/// Matches on unit id only and returns the first hit; the entity id appears only in the
		/// error message, so the right entity must already be loaded.
		/// </summary>
		virtual public Unit getUnitItem(int intUnitID, int intEntityID)
		{
			int i;
			Unit objUnit;
			for (i = 0; i < vcEntityUnits.Count; i++)
			{
				objUnit = (Unit) vcEntityUnits[i];
				if (objUnit.UnitID == intUnitID)
				{
					return objUnit;
				}
			}
			throw new sellaro.exception.CollectionException("Entity ID-" + intEntityID + " and Unit ID-" + intUnitID + " combination does not exist in the database.");
		}
		
		/// <summary>
		/// Throws DataException when the entity has no units; the list has already been replaced
		/// with the empty result before the throw.
		/// </summary>
		virtual public void  loadData(int intEntityID)
		{
			if ( ! m_objUnitData.DataLoaded)
			{
				m_objUnitData.loadDataFromMedia();
			}
			vcEntityUnits = m_objUnitData.allItems(intEntityID);
			if (vcEntityUnits.Count == 0)
			{
				throw new sellaro.exception.DataException("Invalid EntityID " + intEntityID + " Passed. No Units exists for this Entity");
			}
		}
		
		/// <summary>
		/// Unlike the one-argument form, an empty result for this entity and system type is kept
		/// without an error.
		/// </summary>
		virtual public void  loadData(int intEntityID, System.String strSystemType)
		{
			if ( ! m_objUnitData.DataLoaded)
			{
				m_objUnitData.loadDataFromMedia();
			}
			vcEntityUnits = m_objUnitData.allItems(intEntityID, strSystemType);
		}
	}
}
