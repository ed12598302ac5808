/*
 * Defines the parameters of a solid rectangular inertia component. initializeParameters creates
 * one Parameter per attribute, each starting at 0.0 and tagged with its unit entity, and stores it
 * in m_objInertiaCompHash under its name key. Generic attributes use entity 999, while physical
 * ones take the default unit for their entity from UnitSelection, which loads the unit data on
 * first use.
 */
using System;
using static sellaro.units.UnitSelection;
using sellaro.units;
namespace sellaro.sizing
{
	
	/// <summary>
	/// A Class that represnts the Inertia of a solid Rectangle. It extends the InertiaComponent and is used by the sizing environment
	/// </summary>
	public class InertiaSolidRectangle:InertiaComponent
	{
		
		/// <summary>
		/// Hash keys for the three dimensions, which all use the length entity.
		/// </summary>
		public const System.String LENGTH = "LENGTH";
		public const System.String WIDTH = "WIDTH";
		public const System.String HEIGHT = "HEIGHT";
		
		
		public InertiaSolidRectangle():base()
		{
		}
		
		protected internal override void  initializeParameters()
		{
			// Entity 999 marks a value with no unit; getDefaultUnitID returns unit 1 for it
			// without looking anything up.
			Parameter objType = new Parameter(TYPE, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter objDescription = new Parameter(DESCRIPTION, STRING_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter objInertia = new Parameter(INERTIA, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(INERTIA_ENTITY), INERTIA_ENTITY, false);
			Parameter objMass = new Parameter(MASS, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(MASS_ENTITY), MASS_ENTITY, false);
			
			Parameter objMaterialID = new Parameter(MATERIAL_ID, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter objDensity = new Parameter(DENSITY, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(DENSITY_ENTITY), DENSITY_ENTITY, false);
			Parameter objEntry_Type = new Parameter(ENTRY_TYPE, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(999), 999, false);
			
			Parameter objEffect_On_Net = new Parameter(EFFECT_ON_NET, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(999), 999, false);
			// Length, width and height each get the default unit of LENGTH_ENTITY.
			Parameter objLength = new Parameter(LENGTH, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(LENGTH_ENTITY), LENGTH_ENTITY, false);
			Parameter objWidth = new Parameter(WIDTH, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(LENGTH_ENTITY), LENGTH_ENTITY, false);
			Parameter objHeight = new Parameter(HEIGHT, FLOAT_TYPE, "", 0.0F, UnitSelection.getDefaultUnitID(LENGTH_ENTITY), LENGTH_ENTITY, false);
			
			// The Hashtable indexer adds or replaces the entry, so a repeated call resets every
			// value to zero instead of throwing on duplicate keys.
			m_objInertiaCompHash[TYPE] = objType;
			m_objInertiaCompHash[DESCRIPTION] = objDescription;
			m_objInertiaCompHash[INERTIA] = objInertia;
			m_objInertiaCompHash[MASS] = objMass;
			
			m_objInertiaCompHash[MATERIAL_ID] = objMaterialID;
			m_objInertiaCompHash[DENSITY] = objDensity;
			m_objInertiaCompHash[ENTRY_TYPE] = objEntry_Type;
			
			m_objInertiaCompHash[EFFECT_ON_NET] = objEffect_On_Net;
			m_objInertiaCompHash[LENGTH] = objLength;
			m_objInertiaCompHash[WIDTH] = objWidth;
			m_objInertiaCompHash[HEIGHT] = objHeight;
		}
	}
}
