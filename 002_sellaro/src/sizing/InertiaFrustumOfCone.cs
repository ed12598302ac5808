/*
 * Declares the parameter set of the frustum-of-cone inertia entry: initializeParameters builds
 * eleven zero-valued Parameter objects and stores each in the inherited m_objInertiaCompHash under
 * its key constant. Eight keys, TYPE through EFFECT_ON_NET, are declared outside this class and
 * shared with other inertia shapes, while BASE_RADIUS, TOP_RADIUS and HEIGHT are the ones this
 * shape adds. DESCRIPTION is INFORMATIVE and the rest are INPUT.
 */
using sellaro.units;

namespace sellaro.sizing
{
	/// <summary>
	/// This is the InertiaFrustumOfCone component.
	/// </summary>
	public class InertiaFrustumOfCone : InertiaComponent
	{
		/// <summary>
		/// Nothing is set up here; the parameter table is filled only by initializeParameters.
		/// </summary>
		public InertiaFrustumOfCone()
		{
		}
		/// <summary>
		/// These values double as table keys, so changing one breaks any lookup that still uses the
		/// old string.
		/// </summary>
		public const string BASE_RADIUS = "BASE_RADIUS";
		public const string TOP_RADIUS = "TOP_RADIUS";
		public const string HEIGHT = "HEIGHT";

		/// <summary>
		/// This is an internal methood called by parent classes to initialize the parameters' default type.
		/// </summary>
		protected internal override void initializeParameters()
		{
			// Each entity number goes both to getDefaultUnitID and in as the parameter's own
			// entity, keeping the default unit matched to the entity.
			Parameter param_TYPE = new Parameter(TYPE, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_DESCRIPTION = new Parameter(DESCRIPTION, Parameter.INFORMATIVE, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_INERTIA = new Parameter(INERTIA, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(11), 11, false);
			Parameter param_MASS = new Parameter(MASS, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(8), 8, false);
			Parameter param_MATERIAL_ID = new Parameter(MATERIAL_ID, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_DENSITY = new Parameter(DENSITY, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(23), 23, false);
			Parameter param_ENTRY_TYPE = new Parameter(ENTRY_TYPE, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_EFFECT_ON_NET = new Parameter(EFFECT_ON_NET, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			// All three dimensions pass entity 1, so they share one default unit choice.
			Parameter param_BASE_RADIUS = new Parameter(BASE_RADIUS, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(1), 1, false);
			Parameter param_TOP_RADIUS = new Parameter(TOP_RADIUS, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(1), 1, false);
			Parameter param_HEIGHT = new Parameter(HEIGHT, Parameter.INPUT, "", 0, UnitSelection.getDefaultUnitID(1), 1, false);
		
			m_objInertiaCompHash[TYPE] = param_TYPE;
			m_objInertiaCompHash[DESCRIPTION] = param_DESCRIPTION;
			m_objInertiaCompHash[INERTIA] = param_INERTIA;
			m_objInertiaCompHash[MASS] = param_MASS;
			m_objInertiaCompHash[MATERIAL_ID] = param_MATERIAL_ID;
			m_objInertiaCompHash[DENSITY] = param_DENSITY;
			m_objInertiaCompHash[ENTRY_TYPE] = param_ENTRY_TYPE;
			m_objInertiaCompHash[EFFECT_ON_NET] = param_EFFECT_ON_NET;
			m_objInertiaCompHash[BASE_RADIUS] = param_BASE_RADIUS;
			m_objInertiaCompHash[TOP_RADIUS] = param_TOP_RADIUS;
			m_objInertiaCompHash[HEIGHT] = param_HEIGHT;
		}
	}
}
