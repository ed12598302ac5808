/*
 * Declares the parameter set of the sphere inertia entry: initializeParameters creates nine
 * zero-valued Parameter objects, the eight shared inertia keys plus OUTER_DIA, and stores each in
 * the inherited m_objInertiaCompHash under its key constant. DESCRIPTION is INFORMATIVE and the
 * rest are INPUT.
 */
using sellaro.units;

namespace sellaro.sizing
{
	/// <summary>
	/// This is the InertiaSphere component.
	/// </summary>
	public class InertiaSphere : InertiaComponent
	{
		/// <summary>
		/// Empty; parameters exist only once initializeParameters has run.
		/// </summary>
		public InertiaSphere() 
		{
		}
		/// <summary>
		/// This is the only shape dimension, so the sphere is sized by diameter alone rather than
		/// by radii as the frustum is.
		/// </summary>
		public const string OUTER_DIA = "OUTER_DIA";

		/// <summary>
		/// This is an internal methood called by parent classes to initialize the parameters' default type.
		/// </summary>
		protected internal override void initializeParameters()
		{
			Parameter param_TYPE = new Parameter(TYPE, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_DESCRIPTION = new Parameter(DESCRIPTION, Parameter.INFORMATIVE, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_INERTIA = new Parameter(INERTIA, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(11), 11, false);
			Parameter param_MASS = new Parameter(MASS, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(8), 8, false);
			Parameter param_MATERIAL_ID = new Parameter(MATERIAL_ID, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_DENSITY = new Parameter(DENSITY, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(23), 23, false);
			Parameter param_ENTRY_TYPE = new Parameter(ENTRY_TYPE, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_EFFECT_ON_NET = new Parameter(EFFECT_ON_NET, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			// OUTER_DIA uses entity 1, the same as the frustum's radii and height.
			Parameter param_OUTER_DIA = new Parameter(OUTER_DIA, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(1), 1, false);
		
			// Each entry is stored under the same constant a caller must later pass to read it.
			m_objInertiaCompHash[TYPE] = param_TYPE;
			m_objInertiaCompHash[DESCRIPTION] = param_DESCRIPTION;
			m_objInertiaCompHash[INERTIA] = param_INERTIA;
			m_objInertiaCompHash[MASS] = param_MASS;
			m_objInertiaCompHash[MATERIAL_ID] = param_MATERIAL_ID;
			m_objInertiaCompHash[DENSITY] = param_DENSITY;
			m_objInertiaCompHash[ENTRY_TYPE] = param_ENTRY_TYPE;
			m_objInertiaCompHash[EFFECT_ON_NET] = param_EFFECT_ON_NET;
			m_objInertiaCompHash[OUTER_DIA] = param_OUTER_DIA;
		}
	}
}
