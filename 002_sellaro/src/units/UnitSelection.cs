using System;
using System.Collections;
using sellaro.sizing;
namespace sellaro.units
{
	
	/// <summary>
	/// UnitSelection holds the default unit preferences for all the entities, loaded from the unit data. The Defaults are set
	/// for all the components
	/// </summary>
	public class UnitSelection: DBPersistent
	{
		
		/// <summary>
		/// Key under which the unit-system preference is stored in the shared hash, alongside the
		/// "EntityID" + id keys.
		/// </summary>
		public const System.String UNITSYSTEM = "UNITSYSTEM";
		// Parameter type codes and unit entity ids under the names the components use
		public const int FLOAT_TYPE = sellaro.sizing.Parameter.FLOAT;
		public const int STRING_TYPE = sellaro.sizing.Parameter.STRING;
		public const int LINEAR = UnitEntity.LINEAR_DISTANCE;
		public const int DISTANCE = UnitEntity.LINEAR_DISTANCE;
		public const int LENGTH_ENTITY = UnitEntity.LINEAR_DISTANCE;
		public const int INTENT_LENGTH = UnitEntity.LINEAR_DISTANCE;
		public const int INTENT_ANGLE = UnitEntity.ANGULAR_DISTANCE;
		public const int MASS = UnitEntity.MASS;
		public const int MASS_ENTITY = UnitEntity.MASS;
		public const int INTENT_MASS = UnitEntity.MASS;
		public const int FORCE = UnitEntity.FORCE;
		public const int INTENT_FORCE = UnitEntity.FORCE;
		public const int IDENITY_FORCE = UnitEntity.FORCE;
		public const int MOMENT_ENTITY = UnitEntity.TORQUE;
		public const int INTENT_TORQUE = UnitEntity.TORQUE;
		public const int INERTIA = UnitEntity.INERTIA;
		public const int INERTIA_ENTITY = UnitEntity.INERTIA;
		public const int INERTIA_MODULUS = UnitEntity.INERTIA;
		public const int INTENT_INERTIA = UnitEntity.INERTIA;
		public const int IDENITY_REFLECTED_LOAD_INERTIA = UnitEntity.INERTIA;
		public const int DENSITY = UnitEntity.DENSITY;
		public const int DENSITY_ENTITY = UnitEntity.DENSITY;
		public const int INTENT_DENSITY = UnitEntity.DENSITY;
		public const int INTENT_PITCH = UnitEntity.PITCH;
		public const int INTENT_GENERAL = UnitEntity.NO_UNIT;
		
		/// <summary>
		/// Static and shared by every instance, so setParameter on one UnitSelection changes the
		/// defaults seen by all.
		/// </summary>
		protected internal static System.Collections.Hashtable m_objHash = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable(20));
		private static bool m_bIsLoaded = false;


		/// <summary>
		/// This property returns the default Unit System.
		/// </summary>
		public static System.String DefaultUnitSystem
		{
			get
			{
				// Lazy load on first use; the flag is not locked, so two threads arriving together
				// can both run initialize.
				if (!m_bIsLoaded)
				{
					initialize();
				}
				
				// Throws NullReferenceException if the key was never stored, which initialize
				// always does.
				Parameter objParam = (Parameter) m_objHash[UNITSYSTEM];
				System.String strReturn = (System.String) objParam.StringValue;
				return strReturn;
			}
			
		}

		/// <summary>
		/// Returns the count of parameters present in the hash of the UnitSelection object.
		/// </summary>
		public virtual int ParameterCount
		{
			get
			{
				return m_objHash.Count;
			}
			
		}
		/// <summary>
		/// Returns an iterator object to parse through the different parameters set in the UnitSelection object
		/// </summary>
		public virtual System.Collections.IEnumerator ParameterEnumerator
		{
			get
			{
				return m_objHash.Values.GetEnumerator();
			}
			
		}
		
		/// <summary>
		/// The constructor of the UnitSelection object. When the object is created, it initializes all the parameters required
		/// from the unit data.
		/// </summary>
		public UnitSelection()
		{
			if (!m_bIsLoaded)
			{
				initialize();
			}
		}

		/// <summary>
		/// A static method that gets the default unit id for a particular entity representing a scientific attribute
		/// </summary>
		/// <param name="EntityID">The Entity ID for which the default unit ID is required</param>
		/// <returns>The Default unit ID for the requested Entity</returns>
		public static int getDefaultUnitID(int EntityID)
		{
			if (!m_bIsLoaded)
			{
				initialize();
			}
			
			//Check if the Entity is related to the units. If the Entity ID is 999
			//then the Entity doesnt have any relation with the units and hence
			//the unit ID 1 is returned
			if (EntityID == 999)
			{
				return 1;
			}
			
			// An entity not listed in the unit data has no entry here, and the cast null then
			// fails on UnitID.
			Parameter objParam = (Parameter) m_objHash["EntityID" + EntityID];
			int intReturn = objParam.UnitID;
			return intReturn;
		}
		
		/// <summary>
		/// Sets the unit preference stored under the specified key.
		/// </summary>
		/// <param name="index">The key under which the unit preference is stored</param>
		/// <param name="objParam">The unit Preference that is selected by the user</param>
		public virtual void  setParameter(System.String index, Parameter objParam)
		{
			m_objHash[index] = objParam;
		}
		/// <summary>
		/// A private method that populates the parameters based on the
		/// unit data.
		/// </summary>
		private static void  initialize()
		{
			
			UnitData objData = new UnitData();
			objData.loadDataFromMedia();
			
			
			Parameter objParam;
			int size = UnitData.vcEntities.Count;
			int EntityID;
			for (int index = 0; index < size; index++)
			{
				EntityID = System.Int32.Parse(UnitData.vcEntities[index].ToString());
				//getting the SI default unit for a particular Entity
				
				int unitID = objData.getSIunitID(EntityID);
				
				//Setting the Parameter for the Entity
				objParam = new Parameter("EntityID" + UnitData.vcEntities[index].ToString(), FLOAT_TYPE, "", 1.0F, unitID, EntityID, true);
				m_objHash["EntityID" + UnitData.vcEntities[index].ToString()] = objParam;
			}
			
			// The unit system starts as "CUSTOM" whatever the entity defaults are.
			objParam = new Parameter(UNITSYSTEM, STRING_TYPE, "CUSTOM", 0.0F, 0, 0, true);
			m_objHash[UNITSYSTEM] = objParam;
			
			objParam = null;
			
			m_bIsLoaded = true;
		}
	}
}
