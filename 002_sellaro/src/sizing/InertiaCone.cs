using sellaro.units;

namespace sellaro.sizing
{
	/// <summary>    
	/// This class extends <code>InertiaComponent</code> for a cone.
	/// 
	/// This class has the same behaviour as any InertiaComponent in terms of design equations. However, it has 2   
	/// 'unique' attributes of its own, the base radius and the height.
	/// </summary>
	public class InertiaCone:InertiaComponent {
		
		//Class variables
        /// <summary>
        /// Base Radius Constant
        /// </summary>
		public const string BASE_RADIUS = "BASE_RADIUS";
        
        /// <summary>
        /// Height Constant
        /// </summary>
		public const string HEIGHT = "HEIGHT";
		
	
		/// <summary>
    		/// Default Constructor
    		/// 
    		/// </summary>
		public InertiaCone():base() {
		}
		
		
    	/// <summary>
    	/// This Method initializes the parameters Specific to the Inertia Cone Inertia Component object
    	///  
    	/// </summary>     
		protected internal override void initializeParameters() {
			// Every field defaults to 0. BASE_RADIUS and HEIGHT use linear units, and the shared
			// keys overwrite any existing entries in the hash.
			Parameter TypeParam = new Parameter(InertiaComponent.TYPE, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter DescriptionParam = new Parameter(InertiaComponent.DESCRIPTION, Parameter.TEXTPARAM, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter InertiaParam = new Parameter(InertiaComponent.INERTIA, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(UnitSelection.INERTIA), UnitSelection.INERTIA, false);
			Parameter MassParam = new Parameter(InertiaComponent.MASS, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(UnitSelection.MASS), UnitSelection.MASS, false);
			Parameter MaterialIdParam = new Parameter(InertiaComponent.MATERIAL_ID, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter DensityParam = new Parameter(InertiaComponent.DENSITY, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(UnitSelection.DENSITY), UnitSelection.DENSITY, false);
			Parameter EntryTypeParam = new Parameter(InertiaComponent.ENTRY_TYPE, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter EffectOnNetParam = new Parameter(InertiaComponent.EFFECT_ON_NET, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter BaseRadiusParam = new Parameter(BASE_RADIUS, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(UnitSelection.LINEAR), UnitSelection.LINEAR, false);
			Parameter HeightParam = new Parameter(HEIGHT, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(UnitSelection.LINEAR), UnitSelection.LINEAR, false);
			
			//inheriting the objInertiaCompHash variable from InertiaComponent
			m_objInertiaCompHash[InertiaComponent.TYPE] = TypeParam;
			m_objInertiaCompHash[InertiaComponent.DESCRIPTION] = DescriptionParam;
			m_objInertiaCompHash[InertiaComponent.INERTIA] = InertiaParam;
			m_objInertiaCompHash[InertiaComponent.MASS] = MassParam;
			m_objInertiaCompHash[InertiaComponent.MATERIAL_ID] = MaterialIdParam;
			m_objInertiaCompHash[InertiaComponent.DENSITY] = DensityParam;
			m_objInertiaCompHash[InertiaComponent.ENTRY_TYPE] = EntryTypeParam;
			m_objInertiaCompHash[InertiaComponent.EFFECT_ON_NET] = EffectOnNetParam;
			m_objInertiaCompHash[BASE_RADIUS] = BaseRadiusParam;
			m_objInertiaCompHash[HEIGHT] = HeightParam;
		}
	}
}
