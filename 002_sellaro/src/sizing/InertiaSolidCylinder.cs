using System;
using static sellaro.units.UnitSelection;
using sellaro.units;
using sellaro.data;
using sellaro.exception;

namespace sellaro.sizing
{
	/// <summary>
	/// Summary description for InertiaSolidCylinder.
	/// </summary>
    public class InertiaSolidCylinder : InertiaComponent
	{		
		public const System.String OUTER_DIA = "OUTER_DIA";
		public const System.String LENGTH = "LENGTH";

        /// <summary>
        ///  Method : InertiaSolidCylinder
        ///  Description : This is the default constructor which initializes the inertia 
        ///					parameters.
        ///  Parameters 	: None
        ///  Return Value : None
        /// </summary>
        public InertiaSolidCylinder()
        {
        }

		/// <summary>
		/// This function is Intended for use by children of SELLAROInertiaNTypes.
		/// </summary>
        protected internal override void initializeParameters()
        {
            // Each parameter is keyed in the inherited table under its own name constant, so a
            // later lookup by that constant finds the entry registered here.
            Parameter p_objParamValue = null;

            //Value for "TYPE"
            p_objParamValue = new Parameter(TYPE, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_GENERAL), INTENT_GENERAL, false);
            // Assigning through the indexer replaces any entry already under this key, so calling
            // this method twice leaves one parameter per name.
            m_objInertiaCompHash[TYPE] = p_objParamValue;

            //Value for "DESCRIPTION"
            p_objParamValue = new Parameter(DESCRIPTION, sellaro.data.IDataConstants.TEXT, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_GENERAL), INTENT_GENERAL, false);
            m_objInertiaCompHash[DESCRIPTION] = p_objParamValue;

            //Value for "INERTIA"
            p_objParamValue = new Parameter(INERTIA, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_INERTIA), INTENT_INERTIA, false);
            m_objInertiaCompHash[INERTIA] = p_objParamValue;

            //Value for "MASS"
            p_objParamValue = new Parameter(MASS, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_MASS), INTENT_MASS, false);
            m_objInertiaCompHash[MASS] = p_objParamValue;

            //Value for "MATERIAL_ID"
            p_objParamValue = new Parameter(MATERIAL_ID, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_GENERAL), INTENT_GENERAL, false);
            m_objInertiaCompHash[MATERIAL_ID] = p_objParamValue;

            //Value for "DENSITY"
            p_objParamValue = new Parameter(DENSITY, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_DENSITY), INTENT_DENSITY, false);
            m_objInertiaCompHash[DENSITY] = p_objParamValue;

            //Value for "ENTRY_TYPE"
            p_objParamValue = new Parameter(ENTRY_TYPE, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_GENERAL), INTENT_GENERAL, false);
            m_objInertiaCompHash[ENTRY_TYPE] = p_objParamValue;

            //Value for "EFFECT"
            p_objParamValue = new Parameter(EFFECT_ON_NET, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_GENERAL), INTENT_GENERAL, false);
            m_objInertiaCompHash[EFFECT_ON_NET] = p_objParamValue;

            //Value for "OUTER_DIA"
            p_objParamValue = new Parameter(OUTER_DIA, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_LENGTH), INTENT_LENGTH, false);
            // The default value is zero, so any calculation that divides by this diameter needs a
            // value entered first.
            m_objInertiaCompHash[OUTER_DIA] = p_objParamValue;

            //Value for "LENGTH"
            p_objParamValue = new Parameter(LENGTH, sellaro.data.IDataConstants.STRING, "", 0, sellaro.units.UnitSelection.getDefaultUnitID(INTENT_LENGTH), INTENT_LENGTH, false);
            m_objInertiaCompHash[LENGTH] = p_objParamValue;
        }        
	}
}
