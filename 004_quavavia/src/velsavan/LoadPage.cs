/*
 * Renders the load page of the sizing pages as HTML and pre-fills its input controls from a
 * serialized sizing string. setPageData must run first: it parses the string into a preferences
 * object and into load objects, and falls back to empty objects of the expected type when the
 * stored component is missing or of another type. The generate methods then write static HTML
 * template files verbatim to out_Renamed, each followed by a script block that calls SetEditValue
 * and SetCurrentUnitIndex on the page's combo controls. generateBody chooses the template and the
 * matching script writer from the LOAD_TYPE preference. Main shows the full order of calls:
 * initializePage, setPageData, generateHTML, uninitializePage.
 */
using System;
using sellaro.sizing;
using sellaro.units;
using sellaro.mechanicalcomponent;
using quavavia.accessories;
using quavavia.mechanicalcomponent;
using quavavia.productset;
namespace quavavia.velsavan
{
	
	
	/// <summary>
	/// The ProgId and ComVisible attributes make this page creatable through COM under the given
	/// ProgId, besides direct construction as in Main.
	/// </summary>
	[System.Runtime.InteropServices.ProgIdAttribute("Sizing_Engine.LoadPage"), System.Runtime.InteropServices.ComVisible(true)]
	public class LoadPage:NordaZaTemplate
	{
		
		
		/// <summary>
		/// Static, so every LoadPage instance shares it and the last setPageData call decides its
		/// value: true on the rotary path, otherwise the Valid flag of the loaded mechanical
		/// component.
		/// </summary>
		public static bool isValidated = false;
		
		/// <summary>
		/// Reused for each template read; each generate method replaces it with a new reader before
		/// printing that file's FileString.
		/// </summary>
		private SMFileReader smf;
		
		/// <summary>
		/// Keyed store read by the linear-type script writers through getValue and getUnitID with
		/// names such as CAR_MASS or DRIVER_DIAMETER. On the rotary path setPageData sets it to the
		/// empty template object instead of loaded data.
		/// </summary>
		private MechanicalComponent m_objLoad;
		/// <summary>
		/// Supplies the load mass (getLoad, LoadUnit) and thrust (getThrust, ThrustUnit) that the
		/// feed, chain, conveyor and rack-pinion scripts write next to the m_objLoad values.
		/// </summary>
		private LinearLoad m_objLinearLoad;
		/// <summary>
		/// Cast by the rotary script writers to RotaryIndexer, UserDefinedRotaryLoad or
		/// MSRotaryTable, so its concrete type must match the template generateBody picks; on the
		/// linear path it always holds the empty template object.
		/// </summary>
		private RotaryLoad m_objRotaryLoad;
		
		/// <summary>
		/// Set only by setPageData, either from the sizing string or as a new default object when
		/// loading throws; generateBody reads LOAD_TYPE from it again, so calling generateBody
		/// before setPageData dereferences null.
		/// </summary>
		private MSPreferences m_objPref;
		
		private UnitEntity m_objUnitEntity;
		
		/// <summary>
		/// These strings hold preference values copied in setPageData; getComponentName returns
		/// three of them and strShowAppType, and strAppType picks the rotary or linear loading
		/// path.
		/// </summary>
		private System.String strReducer1;
		private System.String strReducer2;
		private System.String strLoad;
		private System.String strAppType;
		private System.String strShowAppType;
		private System.String strLoadType;
		
		public LoadPage()
		{
		}
		
		/// <summary>
		/// The page is written under the presentation root, in its SystemSizing folder, as
		/// Load.htm.
		/// </summary>
		public override System.String getOutputFileName()
		{
			return PresentationPath + "\\SystemSizing\\Load.htm";
		}
		
		public override void  initializePage()
		{
			TemplateAttribute = 3;
		}
		
		/// <summary>
		/// Maps fixed component slots to stored preference strings: 1 and 2 give the two reducer
		/// types, 4 the load type and 7 the SHOW_IN_APPLICATION value; every other number,
		/// including 3, 5 and 6, gives an empty string. Before setPageData the four fields are
		/// still null and are returned as such.
		/// </summary>
		public override System.String getComponentName(int CompNo)
		{
			if (CompNo == 1)
			{
				return strReducer1;
			}
			else if (CompNo == 2)
			{
				return strReducer2;
			}
			
			else if (CompNo == 4)
			{
				return strLoad;
			}
			else if (CompNo == 7)
			{
				return strShowAppType;
			}
			else return "";
		}
		
		public override void  generateTabScript()
		{
			// The tab script is static HTML/script copied verbatim from the template folder, with
			// no values inserted.
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\LoadTabScript.htm");
			out_Renamed.println(smf.FileString);
		}
		
		/// <summary>
		/// Fills the product-set rotary indexer template; generateBody calls it only when
		/// getAppLoadType() reports PRODUCTSETLOAD and LOAD_TYPE is ROTARYINDEXER, and
		/// m_objRotaryLoad must then be a RotaryIndexer or the casts throw.
		/// </summary>
		private void  generateRotaryIndexerBodyScript()
		{
			out_Renamed.println("<script>");
			
			out_Renamed.println("LoadObjCombo1.SetEditValue(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableInertia + ");");
			// A unit id of -1 is never passed on: for example InertiaUnit 3 emits
			// SetCurrentUnitIndex(3); while -1 emits SetCurrentUnitIndex(1);. The same rule
			// applies to every combo with a unit on the other pages.
			if (((RotaryIndexer) m_objRotaryLoad).getLoadParameters().InertiaUnit != - 1)
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(" + ((RotaryIndexer) m_objRotaryLoad).getLoadParameters().InertiaUnit + ");");
			else
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(1);");
			
			// Only the inertia unit comes from getLoadParameters(); coupling inertia, torque, mass
			// and radius of gyration units are read from the indexer's own properties.
			out_Renamed.println("LoadObjCombo2.SetEditValue(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableCouplingInertia + ");");
			if (((RotaryIndexer) m_objRotaryLoad).RotaryTableCouplingInertiaUnit != - 1)
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableCouplingInertiaUnit + ");");
			else
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo3.SetEditValue(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableExternalTorque + ");");
			if (((RotaryIndexer) m_objRotaryLoad).RotaryTableExternalTorqueUnit != - 1)
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableExternalTorqueUnit + ");");
			else
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo4.SetEditValue(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableMass + ");");
			if (((RotaryIndexer) m_objRotaryLoad).RotaryTableMassUnit != - 1)
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableMassUnit + ");");
			else
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo5.SetEditValue(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableRadiusOfGyration + ");");
			if (((RotaryIndexer) m_objRotaryLoad).RotaryTableRadiusOfGyrationUnit != - 1)
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableRadiusOfGyrationUnit + ");");
			else
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(1);");
			
			// Quantity is a plain count, so combo 6 gets a value and no unit index.
			out_Renamed.println("LoadObjCombo6.SetEditValue(" + ((RotaryIndexer) m_objRotaryLoad).RotaryTableQuantity + ");");
			
			out_Renamed.println("</script>");
		}
		
		/// <summary>
		/// Fills the rotary (cylinder) template. Unlike the other pages, the unit ids are emitted
		/// as stored, with no -1 fallback. The parameters must be a VelledexRotaryLoadParameter for
		/// the coupling-inertia cast to succeed.
		/// </summary>
		private void  generateCylinderBodyScript()
		{
			out_Renamed.println("<script>");
			
			// Only combos 1, 2 and 5 are touched on this template, and all three edit values are
			// written before any unit index.
			out_Renamed.println("LoadObjCombo1.SetEditValue(" + ((UserDefinedRotaryLoad) m_objRotaryLoad).getLoadParameters().getInertia() + ");");
			out_Renamed.println("LoadObjCombo2.SetEditValue(" + ((UserDefinedRotaryLoad) m_objRotaryLoad).getLoadParameters().getTorque() + ");");
			out_Renamed.println("LoadObjCombo5.SetEditValue(" + ((VelledexRotaryLoadParameter)((UserDefinedRotaryLoad) m_objRotaryLoad).getLoadParameters()).getCouplingInertia() + ");");
			
			out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(" + ((UserDefinedRotaryLoad) m_objRotaryLoad).getLoadParameters().InertiaUnit + ");");
			out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(" + ((UserDefinedRotaryLoad) m_objRotaryLoad).getLoadParameters().TorqueUnit + ");");
			out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(" + ((VelledexRotaryLoadParameter)((UserDefinedRotaryLoad) m_objRotaryLoad).getLoadParameters()).CouplingInertiaUnit + ");");
			
			out_Renamed.println("</script>");
		}
		
		/// <summary>
		/// Same combo layout and unit rules as the rotary indexer script, but cast to
		/// MSRotaryTable; generateBody uses it for LOAD_TYPE ROTARYTABLE regardless of the
		/// product-set mode.
		/// </summary>
		private void  generateRotaryTableBodyScript()
		{
			out_Renamed.println("<script>");
			
			out_Renamed.println("LoadObjCombo1.SetEditValue(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableInertia + ");");
			if (((MSRotaryTable) m_objRotaryLoad).getLoadParameters().InertiaUnit != - 1)
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(" + ((MSRotaryTable) m_objRotaryLoad).getLoadParameters().InertiaUnit + ");");
			else
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo2.SetEditValue(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableCouplingInertia + ");");
			if (((MSRotaryTable) m_objRotaryLoad).RotaryTableCouplingInertiaUnit != - 1)
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableCouplingInertiaUnit + ");");
			else
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo3.SetEditValue(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableExternalTorque + ");");
			if (((MSRotaryTable) m_objRotaryLoad).RotaryTableExternalTorqueUnit != - 1)
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableExternalTorqueUnit + ");");
			else
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo4.SetEditValue(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableMass + ");");
			if (((MSRotaryTable) m_objRotaryLoad).RotaryTableMassUnit != - 1)
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableMassUnit + ");");
			else
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo5.SetEditValue(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableRadiusOfGyration + ");");
			if (((MSRotaryTable) m_objRotaryLoad).RotaryTableRadiusOfGyrationUnit != - 1)
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableRadiusOfGyrationUnit + ");");
			else
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo6.SetEditValue(" + ((MSRotaryTable) m_objRotaryLoad).RotaryTableQuantity + ");");
			
			out_Renamed.println("</script>");
		}
		
		/// <summary>
		/// Combos 1 to 7 are filled from m_objLoad by key, and combo 8 from the linear load's
		/// thrust, so both objects must be non-null when LOAD_TYPE is FEEDROLL.
		/// </summary>
		private void  generateFeedBodyScript()
		{
			out_Renamed.println("<script>");
			
			out_Renamed.println("LoadObjCombo1.SetEditValue(" + m_objLoad.getValue("DRIVER_DIAMETER") + ");");
			if (m_objLoad.getUnitID("DRIVER_DIAMETER") != - 1)
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRIVER_DIAMETER") + ");");
			else
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo2.SetEditValue(" + m_objLoad.getValue("DRIVER_INERTIA") + ");");
			if (m_objLoad.getUnitID("DRIVER_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRIVER_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo3.SetEditValue(" + m_objLoad.getValue("DRIVEN_DIAMETER") + ");");
			if (m_objLoad.getUnitID("DRIVEN_DIAMETER") != - 1)
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRIVEN_DIAMETER") + ");");
			else
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo4.SetEditValue(" + m_objLoad.getValue("DRIVEN_INERTIA") + ");");
			if (m_objLoad.getUnitID("DRIVEN_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRIVEN_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo5.SetEditValue(" + m_objLoad.getValue("COUPLING_INERTIA") + ");");
			if (m_objLoad.getUnitID("COUPLING_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(" + m_objLoad.getUnitID("COUPLING_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo6.SetEditValue(" + m_objLoad.getValue("MATERIAL_MASS") + ");");
			if (m_objLoad.getUnitID("MATERIAL_MASS") != - 1)
				out_Renamed.println("LoadObjCombo6.SetCurrentUnitIndex(" + m_objLoad.getUnitID("MATERIAL_MASS") + ");");
			else
				out_Renamed.println("LoadObjCombo6.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo7.SetEditValue(" + m_objLoad.getValue("ROLLER_TENSION") + ");");
			if (m_objLoad.getUnitID("ROLLER_TENSION") != - 1)
				out_Renamed.println("LoadObjCombo7.SetCurrentUnitIndex(" + m_objLoad.getUnitID("ROLLER_TENSION") + ");");
			else
				out_Renamed.println("LoadObjCombo7.SetCurrentUnitIndex(1);");
			
			// Thrust lives on the LinearLoad parameters rather than on the feed-roll component,
			// hence the switch of source object for the last combo.
			out_Renamed.println("LoadObjCombo8.SetEditValue(" + m_objLinearLoad.LoadParameters.getThrust() + ");");
			if (m_objLinearLoad.LoadParameters.ThrustUnit != - 1)
				out_Renamed.println("LoadObjCombo8.SetCurrentUnitIndex(" + m_objLinearLoad.LoadParameters.ThrustUnit + ");");
			else
				out_Renamed.println("LoadObjCombo8.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("</script>");
		}
		
		/// <summary>
		/// The lead-screw template uses named controls instead of numbered combos; every value
		/// comes from m_objLoad keys, with no use of the linear load.
		/// </summary>
		private void  generateLeadBodyScript()
		{
			out_Renamed.println("<script>");
			
			out_Renamed.println("LoadLoadMass.SetEditValue(" + m_objLoad.getValue("CAR_MASS") + ");");
			if (m_objLoad.getUnitID("CAR_MASS") != - 1)
				out_Renamed.println("LoadLoadMass.SetCurrentUnitIndex(" + m_objLoad.getUnitID("CAR_MASS") + ");");
			else
				out_Renamed.println("LoadLoadMass.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadTableMass.SetEditValue(" + m_objLoad.getValue("TABLE_MASS") + ");");
			if (m_objLoad.getUnitID("TABLE_MASS") != - 1)
				out_Renamed.println("LoadTableMass.SetCurrentUnitIndex(" + m_objLoad.getUnitID("TABLE_MASS") + ");");
			else
				out_Renamed.println("LoadTableMass.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadThrustForce.SetEditValue(" + m_objLoad.getValue("LS_THRUST") + ");");
			if (m_objLoad.getUnitID("LS_THRUST") != - 1)
				out_Renamed.println("LoadThrustForce.SetCurrentUnitIndex(" + m_objLoad.getUnitID("LS_THRUST") + ");");
			else
				out_Renamed.println("LoadThrustForce.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadPreloadTorque.SetEditValue(" + m_objLoad.getValue("PL_TORQUE") + ");");
			if (m_objLoad.getUnitID("PL_TORQUE") != - 1)
				out_Renamed.println("LoadPreloadTorque.SetCurrentUnitIndex(" + m_objLoad.getUnitID("PL_TORQUE") + ");");
			else
				out_Renamed.println("LoadPreloadTorque.SetCurrentUnitIndex(1);");
			
			// Friction coefficient and, further down, efficiency are emitted as bare numbers with
			// no unit index.
			out_Renamed.println("LoadCoeffOfFriction.SetEditValue(" + m_objLoad.getValue("COF_FRICTION") + ");");
			
			out_Renamed.println("LoadLead.SetEditValue(" + m_objLoad.getValue("PITCH") + ");");
			if (m_objLoad.getUnitID("PITCH") != - 1)
				out_Renamed.println("LoadLead.SetCurrentUnitIndex(" + m_objLoad.getUnitID("PITCH") + ");");
			else
				out_Renamed.println("LoadLead.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadInertia.SetEditValue(" + m_objLoad.getValue("INERTIA") + ");");
			if (m_objLoad.getUnitID("INERTIA") != - 1)
				out_Renamed.println("LoadInertia.SetCurrentUnitIndex(" + m_objLoad.getUnitID("INERTIA") + ");");
			else
				out_Renamed.println("LoadInertia.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadCouplingInertia.SetEditValue(" + m_objLoad.getValue("COUPLING_INERTIA") + ");");
			if (m_objLoad.getUnitID("COUPLING_INERTIA") != - 1)
				out_Renamed.println("LoadCouplingInertia.SetCurrentUnitIndex(" + m_objLoad.getUnitID("COUPLING_INERTIA") + ");");
			else
				out_Renamed.println("LoadCouplingInertia.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadEfficiency.SetEditValue(" + m_objLoad.getValue("EFFICIENCY") + ");");
			
			out_Renamed.println("LoadCounterBalanceMass.SetEditValue(" + m_objLoad.getValue("COUNTERBALANCE_MASS") + ");");
			if (m_objLoad.getUnitID("COUNTERBALANCE_MASS") != - 1)
				out_Renamed.println("LoadCounterBalanceMass.SetCurrentUnitIndex(" + m_objLoad.getUnitID("COUNTERBALANCE_MASS") + ");");
			else
				out_Renamed.println("LoadCounterBalanceMass.SetCurrentUnitIndex(1);");
			
			// Values from 270 to 360 inclusive are shifted down by 360 before display: 300 becomes
			// -60, 270 becomes -90 and 360 becomes 0, while 269 and 90 pass through unchanged. The
			// chain, conveyor and rack-pinion scripts apply the same rule.
			float orientation = 0.0F;
			orientation = m_objLoad.getValue("ORIENTATION");
			
			if (orientation >= 270 && orientation <= 360)
			{
				orientation -= 360;
			}
			out_Renamed.println("LoadOrientation.SetEditValue(" + orientation + ");");
			if (m_objLoad.getUnitID("ORIENTATION") != - 1)
				out_Renamed.println("LoadOrientation.SetCurrentUnitIndex(" + m_objLoad.getUnitID("ORIENTATION") + ");");
			else
				out_Renamed.println("LoadOrientation.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("</script>");
		}
		
		/// <summary>
		/// Combos 1 to 8 carry the driver, driven and idler sprocket values, coupling inertia and
		/// chain mass from m_objLoad; combo 9 is the load mass taken from the linear load.
		/// </summary>
		private void  generateChainBodyScript()
		{
			out_Renamed.println("<script>");
			
			out_Renamed.println("LoadObjCombo1.SetEditValue(" + m_objLoad.getValue("DRSP_DIAMETER") + ");");
			if (m_objLoad.getUnitID("DRSP_DIAMETER") != - 1)
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRSP_DIAMETER") + ");");
			else
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo2.SetEditValue(" + m_objLoad.getValue("DRSP_INERTIA") + ");");
			if (m_objLoad.getUnitID("DRSP_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRSP_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo3.SetEditValue(" + m_objLoad.getValue("DNSP_DIAMETER") + ");");
			if (m_objLoad.getUnitID("DNSP_DIAMETER") != - 1)
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DNSP_DIAMETER") + ");");
			else
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo4.SetEditValue(" + m_objLoad.getValue("DNSP_INERTIA") + ");");
			if (m_objLoad.getUnitID("DNSP_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DNSP_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo5.SetEditValue(" + m_objLoad.getValue("IDLERSP_DIAMETER") + ");");
			if (m_objLoad.getUnitID("IDLERSP_DIAMETER") != - 1)
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(" + m_objLoad.getUnitID("IDLERSP_DIAMETER") + ");");
			else
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo6.SetEditValue(" + m_objLoad.getValue("IDLERSP_INERTIA") + ");");
			if (m_objLoad.getUnitID("IDLERSP_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo6.SetCurrentUnitIndex(" + m_objLoad.getUnitID("IDLERSP_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo6.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo7.SetEditValue(" + m_objLoad.getValue("COUPLING_INERTIA") + ");");
			if (m_objLoad.getUnitID("COUPLING_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo7.SetCurrentUnitIndex(" + m_objLoad.getUnitID("COUPLING_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo7.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo8.SetEditValue(" + m_objLoad.getValue("CHAIN_MASS") + ");");
			if (m_objLoad.getUnitID("CHAIN_MASS") != - 1)
				out_Renamed.println("LoadObjCombo8.SetCurrentUnitIndex(" + m_objLoad.getUnitID("CHAIN_MASS") + ");");
			else
				out_Renamed.println("LoadObjCombo8.SetCurrentUnitIndex(1);");
			
			// Load mass comes from the LinearLoad parameters, not from an m_objLoad key, so this
			// line needs m_objLinearLoad set.
			out_Renamed.println("LoadObjCombo9.SetEditValue(" + m_objLinearLoad.LoadParameters.getLoad() + ");");
			if (m_objLinearLoad.LoadParameters.LoadUnit != - 1)
				out_Renamed.println("LoadObjCombo9.SetCurrentUnitIndex(" + m_objLinearLoad.LoadParameters.LoadUnit + ");");
			else
				out_Renamed.println("LoadObjCombo9.SetCurrentUnitIndex(1);");
			
			// Combos 10 and 11 are unitless; the friction value is read under the key
			// COEFF_OF_FRICTION.
			out_Renamed.println("LoadObjCombo10.SetEditValue(" + m_objLoad.getValue("COEFF_OF_FRICTION") + ");");
			
			out_Renamed.println("LoadObjCombo11.SetEditValue(" + m_objLoad.getValue("EFFICIENCY") + ");");
			
			// Combo 12 is not written on this page; counterbalance mass goes to combo 13 and
			// orientation to combo 14.
			out_Renamed.println("LoadObjCombo13.SetEditValue(" + m_objLoad.getValue("COUNTERBALANCE_MASS") + ");");
			if (m_objLoad.getUnitID("COUNTERBALANCE_MASS") != - 1)
				out_Renamed.println("LoadObjCombo13.SetCurrentUnitIndex(" + m_objLoad.getUnitID("COUNTERBALANCE_MASS") + ");");
			else
				out_Renamed.println("LoadObjCombo13.SetCurrentUnitIndex(1);");
			
			float orientation = 0.0F;
			orientation = m_objLoad.getValue("ORIENTATION");
			
			if (orientation >= 270 && orientation <= 360)
			{
				orientation -= 360;
			}
			out_Renamed.println("LoadObjCombo14.SetEditValue(" + orientation + ");");
			if (m_objLoad.getUnitID("ORIENTATION") != - 1)
				out_Renamed.println("LoadObjCombo14.SetCurrentUnitIndex(" + m_objLoad.getUnitID("ORIENTATION") + ");");
			else
				out_Renamed.println("LoadObjCombo14.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("</script>");
		}
		
		/// <summary>
		/// Follows the chain layout, with idler diameter and inertia in combos 5 and 6, belt mass
		/// in combo 8 and load mass from the linear load in combo 9.
		/// </summary>
		private void  generateConvBodyScript()
		{
			out_Renamed.println("<script>");
			
			out_Renamed.println("LoadObjCombo1.SetEditValue(" + m_objLoad.getValue("DRIVER_DIAMETER") + ");");
			if (m_objLoad.getUnitID("DRIVER_DIAMETER") != - 1)
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRIVER_DIAMETER") + ");");
			else
				out_Renamed.println("LoadObjCombo1.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo2.SetEditValue(" + m_objLoad.getValue("DRIVER_INERTIA") + ");");
			if (m_objLoad.getUnitID("DRIVER_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRIVER_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo2.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo3.SetEditValue(" + m_objLoad.getValue("DRIVEN_DIAMETER") + ");");
			if (m_objLoad.getUnitID("DRIVEN_DIAMETER") != - 1)
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRIVEN_DIAMETER") + ");");
			else
				out_Renamed.println("LoadObjCombo3.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo4.SetEditValue(" + m_objLoad.getValue("DRIVEN_INERTIA") + ");");
			if (m_objLoad.getUnitID("DRIVEN_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DRIVEN_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo4.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo5.SetEditValue(" + m_objLoad.getValue("IDLER_DIAMETER") + ");");
			if (m_objLoad.getUnitID("IDLER_DIAMETER") != - 1)
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(" + m_objLoad.getUnitID("IDLER_DIAMETER") + ");");
			else
				out_Renamed.println("LoadObjCombo5.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo6.SetEditValue(" + m_objLoad.getValue("IDLER_INERTIA") + ");");
			if (m_objLoad.getUnitID("IDLER_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo6.SetCurrentUnitIndex(" + m_objLoad.getUnitID("IDLER_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo6.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo7.SetEditValue(" + m_objLoad.getValue("COUPLING_INERTIA") + ");");
			if (m_objLoad.getUnitID("COUPLING_INERTIA") != - 1)
				out_Renamed.println("LoadObjCombo7.SetCurrentUnitIndex(" + m_objLoad.getUnitID("COUPLING_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjCombo7.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo8.SetEditValue(" + m_objLoad.getValue("BELT_MASS") + ");");
			if (m_objLoad.getUnitID("BELT_MASS") != - 1)
				out_Renamed.println("LoadObjCombo8.SetCurrentUnitIndex(" + m_objLoad.getUnitID("BELT_MASS") + ");");
			else
				out_Renamed.println("LoadObjCombo8.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjCombo9.SetEditValue(" + m_objLinearLoad.LoadParameters.getLoad() + ");");
			if (m_objLinearLoad.LoadParameters.LoadUnit != - 1)
				out_Renamed.println("LoadObjCombo9.SetCurrentUnitIndex(" + m_objLinearLoad.LoadParameters.LoadUnit + ");");
			else
				out_Renamed.println("LoadObjCombo9.SetCurrentUnitIndex(1);");
			
			// Friction is read under the key COF_FRICTION, and like efficiency it is written
			// without a unit index.
			out_Renamed.println("LoadObjCombo10.SetEditValue(" + m_objLoad.getValue("COF_FRICTION") + ");");
			
			out_Renamed.println("LoadObjCombo11.SetEditValue(" + m_objLoad.getValue("EFFICIENCY") + ");");
			
			// As on the chain page, combo 12 is skipped and counterbalance mass and orientation
			// use combos 13 and 14.
			out_Renamed.println("LoadObjCombo13.SetEditValue(" + m_objLoad.getValue("COUNTERBALANCE_MASS") + ");");
			if (m_objLoad.getUnitID("COUNTERBALANCE_MASS") != - 1)
				out_Renamed.println("LoadObjCombo13.SetCurrentUnitIndex(" + m_objLoad.getUnitID("COUNTERBALANCE_MASS") + ");");
			else
				out_Renamed.println("LoadObjCombo13.SetCurrentUnitIndex(1);");
			
			float orientation = 0.0F;
			orientation = m_objLoad.getValue("ORIENTATION");
			
			if (orientation >= 270 && orientation <= 360)
			{
				orientation -= 360;
			}
			out_Renamed.println("LoadObjCombo14.SetEditValue(" + orientation + ");");
			if (m_objLoad.getUnitID("ORIENTATION") != - 1)
				out_Renamed.println("LoadObjCombo14.SetCurrentUnitIndex(" + m_objLoad.getUnitID("ORIENTATION") + ");");
			else
				out_Renamed.println("LoadObjCombo14.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("</script>");
		}
		
		/// <summary>
		/// Unlike the other script writers this one is public and virtual, so a subclass can
		/// replace the rack-pinion script; it mixes m_objLoad keys with the linear load's mass and
		/// thrust.
		/// </summary>
		public virtual void  generateRackPinionScript()
		{
			out_Renamed.println("<script>");
			
			out_Renamed.println("LoadObjComboPinionDia.SetEditValue(" + m_objLoad.getValue("DIAMETER_PINION") + ");");
			if (m_objLoad.getUnitID("DIAMETER_PINION") != - 1)
				out_Renamed.println("LoadObjComboPinionDia.SetCurrentUnitIndex(" + m_objLoad.getUnitID("DIAMETER_PINION") + ");");
			else
				out_Renamed.println("LoadObjComboPinionDia.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjComboPinionInertia.SetEditValue(" + m_objLoad.getValue("INERTIA_PINION") + ");");
			if (m_objLoad.getUnitID("INERTIA_PINION") != - 1)
				out_Renamed.println("LoadObjComboPinionInertia.SetCurrentUnitIndex(" + m_objLoad.getUnitID("INERTIA_PINION") + ");");
			else
				out_Renamed.println("LoadObjComboPinionInertia.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjComboCouplingInertia.SetEditValue(" + m_objLoad.getValue("COUPLING_INERTIA") + ");");
			if (m_objLoad.getUnitID("COUPLING_INERTIA") != - 1)
				out_Renamed.println("LoadObjComboCouplingInertia.SetCurrentUnitIndex(" + m_objLoad.getUnitID("COUPLING_INERTIA") + ");");
			else
				out_Renamed.println("LoadObjComboCouplingInertia.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjComboRackMass.SetEditValue(" + m_objLoad.getValue("RACK_MASS") + ");");
			if (m_objLoad.getUnitID("RACK_MASS") != - 1)
				out_Renamed.println("LoadObjComboRackMass.SetCurrentUnitIndex(" + m_objLoad.getUnitID("RACK_MASS") + ");");
			else
				out_Renamed.println("LoadObjComboRackMass.SetCurrentUnitIndex(1);");
			
			// Load mass and thrust come from the LinearLoad parameters; each falls back to unit
			// index 1 when its unit id is -1.
			out_Renamed.println("LoadObjComboLoadMass.SetEditValue(" + m_objLinearLoad.LoadParameters.getLoad() + ");");
			if (m_objLinearLoad.LoadParameters.LoadUnit != - 1)
				out_Renamed.println("LoadObjComboLoadMass.SetCurrentUnitIndex(" + m_objLinearLoad.LoadParameters.LoadUnit + ");");
			else
				out_Renamed.println("LoadObjComboLoadMass.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("LoadObjComboThrust.SetEditValue(" + m_objLinearLoad.LoadParameters.getThrust() + ");");
			if (m_objLinearLoad.LoadParameters.ThrustUnit != - 1)
				out_Renamed.println("LoadObjComboThrust.SetCurrentUnitIndex(" + m_objLinearLoad.LoadParameters.ThrustUnit + ");");
			else
				out_Renamed.println("LoadObjComboThrust.SetCurrentUnitIndex(1);");
			
			// Friction and efficiency carry no unit, so only their edit values are written.
			out_Renamed.println("LoadObjComboCoeffFriction.SetEditValue(" + m_objLoad.getValue("COF_FRICTION") + ");");
			
			out_Renamed.println("LoadObjComboEff.SetEditValue(" + m_objLoad.getValue("EFFICIENCY") + ");");
			
			out_Renamed.println("LoadCounterBalanceMass.SetEditValue(" + m_objLoad.getValue("COUNTERBALANCE_MASS") + ");");
			if (m_objLoad.getUnitID("COUNTERBALANCE_MASS") != - 1)
				out_Renamed.println("LoadCounterBalanceMass.SetCurrentUnitIndex(" + m_objLoad.getUnitID("COUNTERBALANCE_MASS") + ");");
			else
				out_Renamed.println("LoadCounterBalanceMass.SetCurrentUnitIndex(1);");
			
			// Orientation gets the same 270 to 360 shift as on the lead-screw page before it
			// reaches LoadOrientation.
			float orientation = 0.0F;
			orientation = m_objLoad.getValue("ORIENTATION");
			
			if (orientation >= 270 && orientation <= 360)
			{
				orientation -= 360;
			}
			out_Renamed.println("LoadOrientation.SetEditValue(" + orientation + ");");
			if (m_objLoad.getUnitID("ORIENTATION") != - 1)
				out_Renamed.println("LoadOrientation.SetCurrentUnitIndex(" + m_objLoad.getUnitID("ORIENTATION") + ");");
			else
				out_Renamed.println("LoadOrientation.SetCurrentUnitIndex(1);");
			
			out_Renamed.println("</script>");
		}
		
		/// <summary>
		/// Prints the body template for the current load type and then its fill-in script; the
		/// template HTML must come first so the script finds the controls it addresses.
		/// </summary>
		public override void  generateBody()
		{
			System.String appType = "";
			System.String ProdSetPath = "";
			
			// LOAD_TYPE is read again from the preferences rather than from strLoad; both hold the
			// same value after setPageData.
			appType = m_objPref.getParameter("LOAD_TYPE").StringValue;
			
			// The rotary indexer is handled only in product-set mode and only here; the if chain
			// below has no ROTARYINDEXER branch, so in any other mode that load type gets no body.
			if (getAppLoadType() == PRODUCTSETLOAD)
			{
				if (appType.Equals("ROTARYINDEXER"))
				{
					ProdSetPath = PresentationPath + "\\SystemSizing\\Template_ProdSet\\";
					smf = new SMFileReader(ProdSetPath + "LoadPage_RotaryIndexer.htm");
					out_Renamed.println(smf.FileString);
					generateRotaryIndexerBodyScript();
				}
			}
			
			// Exactly one branch runs for the seven load types listed; any other value,
			// USERDEFINED included, adds no template or script.
			if (appType.Equals("CYLINDER"))
			{
				
				smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\LoadPage_Rotary.htm");
				out_Renamed.println(smf.FileString);
				
				generateCylinderBodyScript();
			}
			else if (appType.Equals("LEADSCREW"))
			{
				
				smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\LoadPage_Lead.htm");
				out_Renamed.println(smf.FileString);
				generateLeadBodyScript();
			}
			else if (appType.Equals("RACKPINION"))
			{
				
				smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\LoadPage_Rack.htm");
				out_Renamed.println(smf.FileString);
				generateRackPinionScript();
			}
			else if (appType.Equals("CONVEYOR"))
			{
				
				smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\LoadPage_Conveyor.htm");
				out_Renamed.println(smf.FileString);
				generateConvBodyScript();
			}
			else if (appType.Equals("FEEDROLL"))
			{
				
				smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\LoadPage_Feed.htm");
				out_Renamed.println(smf.FileString);
				generateFeedBodyScript();
			}
			else if (appType.Equals("CHAINSPROCKET"))
			{
				
				smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\LoadPage_Chain.htm");
				out_Renamed.println(smf.FileString);
				generateChainBodyScript();
			}
			else if (appType.Equals("ROTARYTABLE"))
			{
				
				smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\LoadPage_RotaryTable.htm");
				out_Renamed.println(smf.FileString);
				generateRotaryTableBodyScript();
			}
		}
		
		public override void  generateTabBar()
		{
			// The tab bar is copied verbatim from its template file with nothing filled in.
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\LoadTabBar.htm");
			out_Renamed.println(smf.FileString);
		}
		
		public override void  generateBodyTag()
		{
			// Writes a fixed body tag whose onLoad preloads four tab images and calls setState();
			// those functions must be defined by the templates printed with the page.
			out_Renamed.println("<body bgcolor=#FFFFFF text=#000000 topmargin=0 leftmargin=0 onLoad = MM_preloadImages('images/siz_resultscia.gif','images/siz_systemcia.gif','images/siz_reductioncia.gif','images/siz_motioncia.gif'); setState() marginwidth=0 marginheight=0>");
		}
		
		/// <summary>
		/// Parses the sizing string and sets the preference and load fields that every generate
		/// method reads. The stored component is kept only when its runtime type exactly matches
		/// the type LOAD_TYPE calls for; otherwise, or when loading throws, a new empty object of
		/// that type is used.
		/// </summary>
		public override void  setPageData(System.String LoadPageSizingString)
		{
			MechanicalComponent LLoad = null;
			LinearLoad LinearTempLoad = null;
			RotaryLoad RotaryTempLoad = null;
			bool isError = false;
			
			m_objUnitEntity = new UnitEntity();
			
			// One factory parses the whole string; the preferences, the mechanical component and
			// the load component are all read from it by index.
			SizingStringFactory objSizStrFactory = new SizingStringFactory(LoadPageSizingString, "");
			try
			{
				// Any failure to load preferences falls back to a new MSPreferences object, so the
				// getParameter calls below always have an object to read from.
				m_objPref = (MSPreferences) objSizStrFactory.loadPreferences(1);
			}
			catch (System.Exception)
			{
				m_objPref = new MSPreferences();
			}
			
			// The reducer and load types are also assigned to the inherited strTempReducer1,
			// strTempReducer2 and strTempLoad.
			strTempReducer1 = strReducer1 = m_objPref.getParameter("REDUCER1_TYPE").StringValue;
			strTempReducer2 = strReducer2 = m_objPref.getParameter("REDUCER2_TYPE").StringValue;
			strTempLoad = strLoad = m_objPref.getParameter("LOAD_TYPE").StringValue;
			strAppType = m_objPref.getParameter("APPLICATION_TYPE").StringValue;
			strShowAppType = m_objPref.getParameter("SHOW_IN_APPLICATION").StringValue;
			strLoadType = m_objPref.getParameter("APPLICATION_TYPE").StringValue;
			
			System.String AppName = m_objPref.getParameter("APPLICATION_NAME").StringValue;
			
			// These empty objects are the fallbacks used when loading fails. The checks are
			// separate ifs, not else-ifs, so for USERDEFINED both LLoad and RotaryTempLoad are
			// set, while for CYLINDER, ROTARYTABLE or ROTARYINDEXER LLoad stays null.
			if (strLoad.Equals("LEADSCREW"))
				LLoad = new MSLeadScrew();
			if (strLoad.Equals("RACKPINION"))
				LLoad = new MSRackPinion();
			if (strLoad.Equals("CONVEYOR"))
				LLoad = new MSConveyor();
			if (strLoad.Equals("FEEDROLL"))
				LLoad = new MSFeedRoll();
			if (strLoad.Equals("CHAINSPROCKET"))
				LLoad = new MSChainSprocket();
			if (!(strLoad.Equals("CYLINDER") && (strAppType.Equals("ROTARY")) && strAppType.Equals("ROTARYTABLE")))
				LinearTempLoad = new LinearLoad();
			if (strLoad.Equals("CYLINDER"))
				RotaryTempLoad = new UserDefinedRotaryLoad();
			if (strLoad.Equals("ROTARYTABLE"))
				RotaryTempLoad = new MSRotaryTable();
			if (strLoad.Equals("USERDEFINED"))
			{
				LLoad = new UserDefinedLinearLoad();
				RotaryTempLoad = new UserDefinedRotaryLoad();
			}
			if (strLoad.Equals("ROTARYINDEXER"))
			{
				RotaryTempLoad = new RotaryIndexer();
			}
			
			try
			{
				// APPLICATION_TYPE ROTARY loads a rotary load component; any other value loads the
				// mechanical component with the arguments 1 and 4.
				if (strAppType.Equals("ROTARY"))
				{
					m_objRotaryLoad = (RotaryLoad) objSizStrFactory.loadLoadComponent(1);
					// The check compares full type names, so a subclass or a type from another
					// namespace counts as a mismatch, just like a wrong type. Any exception here,
					// including one from the comparison, is caught below and treated the same way.
					if (!m_objRotaryLoad.GetType().FullName.Equals(RotaryTempLoad.GetType().FullName))
					{
						isError = true;
					}
				}
				else
				{
					m_objLoad = objSizStrFactory.loadMechanicalComponent(1, 4);
					if (!m_objLoad.GetType().FullName.Equals(LLoad.GetType().FullName))
					{
						isError = true;
					}
				}
			}
			catch (System.Exception)
			{
				isError = true;
			}
			// On error both fields are replaced by the fallback objects, discarding whatever was
			// loaded.
			if (isError)
			{
				m_objRotaryLoad = RotaryTempLoad;
				m_objLoad = LLoad;
			}
			
			// The linear load is read from the string only when the component load succeeded; on
			// error, or if this read throws, the fresh LinearLoad fallback is used.
			try
			{
				if (isError)
				{
					m_objLinearLoad = LinearTempLoad;
				}
				else
				{
					m_objLinearLoad = (LinearLoad) objSizStrFactory.loadLoadComponent(1);
				}
			}
			catch (System.Exception)
			{
				m_objLinearLoad = LinearTempLoad;
			}
			
			// Only the object for the active path keeps loaded data: on the rotary path m_objLoad
			// is reset to the fallback, on the linear path m_objRotaryLoad is.
			if (strAppType.Equals("ROTARY"))
			{
				m_objLoad = LLoad;
			}
			else
			{
				m_objRotaryLoad = RotaryTempLoad;
			}
			
			
			LLoad = null;
			LinearTempLoad = null;
			RotaryTempLoad = null;
			
			// The rotary path always counts as valid; the linear path copies the mechanical
			// component's own Valid flag into the shared static.
			if (strAppType.Equals("ROTARY"))
			{
				isValidated = true;
			}
			else
			{
				isValidated = m_objLoad.Valid;
			}
		}
		
		public override void  uninitializePage()
		{
		}
		
		
		
		
		// Main method added for using standalone
		[STAThread]
		public static void  Main(System.String[] args)
		{
			// Standalone entry point that renders the page from a built-in sample string without a
			// host application.
			LoadPage objLoadPage = new LoadPage();
			
			// The sample sets LOAD_TYPE to LEADSCREW and APPLICATION_TYPE to LINEAR, so
			// setPageData takes the mechanical-component path and generateBody prints the
			// lead-screw template and script.
			System.String load =
				"CmpSizeSelectorParameters=DATA0='sellaro.sizing.MSPreferences<>APPLICATION_NAME=1~SampleProject.siz~0~0~0~true<>VOLTAGE=1~230~0~0~0~true<>MOTOR_TYPE=1~SERVO~0~0~0~true<>REDUCER1_TYPE=1~NONE~0~0~0~true<>REDUCER2_TYPE=1~NONE~0~0~0~true<>REDUCER3_TYPE=1~NONE~0~0~0~true<>LOAD_TYPE=1~LEADSCREW~0~0~0~true<>PROFILE_TYPE=1~INDEXING~0~0~0~true<>APPLICATION_TYPE=1~LINEAR~0~0~0~true<>SHOW_IN_APPLICATION=1~HIDE~0~0~0~true<>SELECTION_TYPE=1~DATABASE~0~0~0~true<>MOTOR_FILTER=1~ALL~0~0~0~true<>DRIVE_FILTER=1~ALL~0~0~0~true<>SAFEMARG_PEAK_TORQUE=1~~0~0~0~true<>SAFEMARG_CONT_TORQUE=1~~0~0~0~true<>SAFEMARG_SPEED=1~~0~0~0~true<>SAFEMARG_RATIO=1~~0~0~0~true<>'#$@#!!#";
			// The second section appends the mechanical component entries, a LinearLoad and a
			// lead-screw component with CAR_MASS, PITCH, ORIENTATION and related keys that the
			// lead-screw script reads.
			load =
				load +
				 "CmpSizeMechanicalComponentParameters=COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~10~2~8~false'#$@COMP4='sellaro.mechanicalcomponent.VelledexLeadScrew<>CAR_MASS=2~~1~1~8~true<>PITCH=2~~2~1~26~true<>INERTIA=2~~3~1~11~true<>PL_TORQUE=2~~4~1~9~true<>LS_THRUST=2~~5~1~9~true<>COF_FRICTION=2~~6~1~999~true<>EFFICIENCY=2~~7~1~999~true<>COUPLING_INERTIA=2~~8~1~11~true<>ORIENTATION=2~~5~3~2~true'#$@#!!#";
			
			// This is the order the page needs: initialize, parse data, render HTML, then
			// uninitialize.
			objLoadPage.initializePage();
			objLoadPage.setPageData(load);
			objLoadPage.generateHTML();
			objLoadPage.uninitializePage();
		}
	}
}
