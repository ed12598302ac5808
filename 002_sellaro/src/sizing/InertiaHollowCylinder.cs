/*
 * Describes a hollow-cylinder inertia component whose parameter table holds the eight entries
 * named by InertiaComponent's constants plus outer diameter, inner diameter and length, eleven
 * entries in all.
 */
namespace sellaro.sizing
{
	/// <summary> An inertia component shaped as a hollow cylinder.
	/// </summary>
	public class InertiaHollowCylinder:InertiaComponent
	{
		
		/// <summary>
		/// These keys extend the base constants and must match the keys used in
		/// initializeParameters, because getValue and setValue look entries up by them.
		/// </summary>
		public const string OUTER_DIA = "OUTER_DIA";
		public const string INNER_DIA = "INNER_DIA";
		public const string LENGTH = "LENGTH";
		
		/// <summary>
		/// This constructor is empty because the base constructor creates the table, calls
		/// initializeParameters and stores the entry count, which is 11 here.
		/// </summary>
		public InertiaHollowCylinder()
		{
		}
		
		
		/// <summary> This function is used to initialize the Parameter Vector </summary>
		protected internal override void  initializeParameters()
		{
			// Each entry passes one number to UnitSelection.getDefaultUnitID and the same number
			// again as the next argument, so keep the two equal when changing either.
			Parameter objType = new Parameter(TYPE, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter objDescription = new Parameter(DESCRIPTION, 1, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter objInertia = new Parameter(INERTIA, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(11), 11, false);
			Parameter objMass = new Parameter(MASS, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(8), 8, false);
			Parameter objMaterialID = new Parameter(MATERIAL_ID, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter objDensity = new Parameter(DENSITY, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(23), 23, false);
			Parameter objEntryType = new Parameter(ENTRY_TYPE, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter objEffectOnNet = new Parameter(EFFECT_ON_NET, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			
			Parameter objOuterDia = new Parameter(OUTER_DIA, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(1), 1, false);
			Parameter objLength = new Parameter(LENGTH, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(1), 1, false);
			Parameter objInnerDia = new Parameter(INNER_DIA, 2, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(1), 1, false);
			
			// If a key is left out here, getValue throws CollectionException, but setValue and
			// setStringValue dereference the missing entry and throw NullReferenceException
			// instead.
			m_objInertiaCompHash[TYPE] = objType;
			m_objInertiaCompHash[DESCRIPTION] = objDescription;
			m_objInertiaCompHash[INERTIA] = objInertia;
			m_objInertiaCompHash[MASS] = objMass;
			m_objInertiaCompHash[MATERIAL_ID] = objMaterialID;
			m_objInertiaCompHash[DENSITY] = objDensity;
			m_objInertiaCompHash[ENTRY_TYPE] = objEntryType;
			m_objInertiaCompHash[EFFECT_ON_NET] = objEffectOnNet;
			m_objInertiaCompHash[OUTER_DIA] = objOuterDia;
			m_objInertiaCompHash[LENGTH] = objLength;
			m_objInertiaCompHash[INNER_DIA] = objInnerDia;
		}
	}
}
