/*
 * Builds the HTML input page for choosing and setting up to two speed reducers, writing markup and
 * inline JavaScript to out_Renamed. setPageData parses the sizing string into preferences and two
 * MechanicalComponent objects. Where a loaded component's class disagrees with the preference
 * settings, it is replaced. setPageData also derives the component count and list that the page
 * script needs. The generate methods then read that shared state: generateBody calls
 * paintReducerBlock once per reducer, which picks a template and a fill script from the reducer
 * type and entry type. setPageData has to run before any generate method, and Main shows the order
 * setPageData, initializePage, generateHTML, uninitializePage.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Runtime.CompilerServices;
using sellaro.webcd;
using sellaro.sizing;
using sellaro.units;
using quavavia.accessories;
namespace quavavia.velsavan
{
	/// <summary>
	/// Registered for COM under this ProgId so a COM host can create the page; the static
	/// validation flags at the end of the class are shared by every instance in the process.
	/// </summary>
	[ProgId("Sizing_Engine.ReductionPage") , ComVisible(true)]
	public class ReductionPage : NordaZaTemplate 
	{
		#region Public Constants
		
		/// <summary>
		/// Reducer slot numbers passed to paintReducerBlock; they also become the numeric suffix on
		/// generated control and field names such as REDUCER1_TYPE and DriverPulleyInertia1.
		/// </summary>
		public const int REDUCER_ONE = 1;
		public const int REDUCER_TWO = 2;
		/// <summary>
		/// Reducer type codes compared against the REDUCERn_TYPE preference; each value matches an
		/// option value in the select list written by paintReducerType, and GEARBOX's value is
		/// USERGEARBOX rather than its constant name.
		/// </summary>
		public const string NONE = "NONE";
		public const string BELTPULLEY = "BELTPULLEY";
		public const string SPURGEAR = "SPURGEAR";
		public const string CHAINSPROCKET = "CHAINSPROCKET";
		public const string GEARBOX = "USERGEARBOX";
		
		#endregion // Public Constants 
		/// <summary>
		/// Reader reused for each HTML template copied into the output; each generate step replaces
		/// it with a new one.
		/// </summary>
		private SMFileReader smf;
		/// <summary>
		/// Reducer types, load type, display type and application name read from preferences in
		/// setPageData, with fixed defaults when a read throws; getComponentName returns most of
		/// them.
		/// </summary>
		private string strReducer1;
		private string strReducer2;
		private string strLoad;
		private string strShowAppType;
		private string strAppName;
		/// <summary>
		/// Number of reducers not set to NONE and their comma-separated type-plus-slot list, both
		/// set in setPageData and written into the InitializeComponentArrays call in
		/// generateTabScript.
		/// </summary>
		int iNumofComponents = 0;
		string strTotalCompString;
		UnitEntity m_objUnitEntity;
		
		/// <summary>
		/// Preferences parsed from the sizing string; the generate methods read reducer types and
		/// entry types from it, so setPageData must set it first.
		/// </summary>
		MSPreferences m_objPref;
		/// <summary>
		/// Component for each reducer slot, either loaded from the sizing string or a fresh default
		/// of the class the preferences call for; it can be null, for example when the type is NONE
		/// in MODEL mode.
		/// </summary>
		MechanicalComponent m_objREDUCER1;
		MechanicalComponent m_objREDUCER2;
		
		public ReductionPage()
		{
		}
		
		
		/// <summary>
		/// The output path is built under PresentationPath in SystemSizing, using Windows path
		/// separators.
		/// </summary>
		public override string getOutputFileName()
		{
			return PresentationPath + "\\SystemSizing\\Reduction.htm";
		}
		
		/// <summary>
		/// Marks this page as an input page; no page data is set here, so setPageData still has to
		/// be called.
		/// </summary>
		public override void initializePage()
		{
			TemplateAttribute = (int)PageAttributes.INPUT_PAGE;
		}
		
		
		/// <summary>
		/// Writes the script includes and page-level script. It reads both entry types from
		/// m_objPref and uses iNumofComponents and strTotalCompString, so it depends on setPageData
		/// having run. With reducer 1 BELTPULLEY and reducer 2 NONE, the line written is
		/// InitializeComponentArrays(1,'BELTPULLEY1');.
		/// </summary>
		public override void generateTabScript()
		{
			out_Renamed.println("<SCRIPT language='JavaScript' src='js/CreateEditComboObject.js'></SCRIPT>");
			out_Renamed.println("<SCRIPT language='JavaScript' src='js/webcdintf.js'></SCRIPT>");
			out_Renamed.println("<SCRIPT language='JavaScript' src='js/EditComboFunctions.js'></SCRIPT>");
			out_Renamed.println("<SCRIPT language='JavaScript' src='InertiaCalc/Launch_Inertia_Calc.js'></SCRIPT>");
			out_Renamed.println("<SCRIPT language='JavaScript'>");
			
			// Entry types are emitted as quoted strings so the page script has each reducer's
			// entry mode, which this class compares against MODEL and SIMPLE.
			out_Renamed.println("strRed1_EntryType = '" + m_objPref.getParameter("REDUCER1_ENTRYTYPE").StringValue + "'");
			
			out_Renamed.println("strRed2_EntryType = '" + m_objPref.getParameter("REDUCER2_ENTRYTYPE").StringValue + "'");
			
			
			// A separate UnitEntity loads the unit list for id 11, so that the default unit's name
			// and id for that same id can be handed to the page script as v_InertiaUnitName and
			// v_InertiaUnitID.
			UnitEntity objInerUnits = new UnitEntity();
			
			objInerUnits.loadData(11);
			
			out_Renamed.println("var v_InertiaUnitName = '"+ objInerUnits.getUnitItem(UnitSelection.getDefaultUnitID(11), 11).UnitName + "';");
			
			out_Renamed.println("var v_InertiaUnitID = '"+ objInerUnits.getUnitItem(UnitSelection.getDefaultUnitID(11), 11).UnitID + "';");
			
			objInerUnits = null;
			// Passes the reducer count and list computed in setPageData to the page script before
			// the WebCD interface handle is created.
			out_Renamed.println("InitializeComponentArrays(" + iNumofComponents + ",'" + strTotalCompString + "');\n");
			out_Renamed.println("CreateWebCDIntfHandle();\n");
			
			// Changing a reducer's select list calls this, which navigates to a WebCDBroker: URL
			// carrying the reducer name, such as REDUCER1, and the chosen type value.
			out_Renamed.println("   function RepaintReducer(strRedName, strRedVal) {");
			out_Renamed.println("       document.location.href='WebCDBroker:LoadReducer(' + strRedName + ',' + strRedVal + ')';");
			out_Renamed.println("   }");
			
			// Returns the value of the hidden txtInertiaOutput field from the second form in the
			// document.
			out_Renamed.println("   function GetFinalString() {");
			out_Renamed.println("       var ReturnVal = document.forms[1].elements['txtInertiaOutput'].value;");
			out_Renamed.println("       return ReturnVal;");
			out_Renamed.println("   }");
			out_Renamed.println("</SCRIPT>");
			
			// The rest of the tab script comes from a fixed template file, appended after the
			// generated script.
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\ReductionTabScript.htm");
			out_Renamed.println(smf.FileString);
			
		}
		
		/// <summary>
		/// Copies the tab bar template into the output unchanged.
		/// </summary>
		public override void generateTabBar()
		{
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\ReductionTabBar.htm");
			out_Renamed.println(smf.FileString);
			
		}
		/// <summary>
		/// Opens the body and the frmReduction form, which is only closed near the end of
		/// generateBody, so the two must be emitted in that order. The hidden txtInertiaOutput
		/// field written here is the one GetFinalString reads.
		/// </summary>
		public override void generateBodyTag() 
		{
			out_Renamed.println("<body bgcolor='#FFFFFF' text='#000000' topmargin='0' leftmargin='0' marginwidth='0' marginheight='0'>");
			out_Renamed.println("<form name='frmReduction'>");
			out_Renamed.println("<input type=hidden name='txtInertiaOutput' onClick=javascript:GetFinalString()>");
			
		}
		
		
		/// <summary>
		/// Lays out the page frame. For a product-set load the reducer area is one fixed template;
		/// otherwise it holds two side-by-side spans, reducer1 and reducer2, each filled by
		/// paintReducerBlock. The rows RowTTT and RowPPP are written empty.
		/// </summary>
		public override void generateBody()
		{
			string strProductSet = "";
			out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0' bgcolor='F6F6F6'>");
			out_Renamed.println("                <tr>");
			out_Renamed.println("                  <td bgcolor='#000000' width='1' valign='top'></td>");
			out_Renamed.println("                  <td align='center'> ");
			out_Renamed.println("                    <table width='95%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("                      <tr>");
			out_Renamed.println("                        <td valign='top' height='20'><table width='95%' border='0' align='center' cellpadding='0' cellspacing='0'>");
			out_Renamed.println("                            <tr> ");
			out_Renamed.println("                              <td>&nbsp;</td>");
			out_Renamed.println("                            </tr>");
			out_Renamed.println("                            <tr> ");
			out_Renamed.println("                              <td valign='top'> <table width='100%' border='0' cellspacing='0' cellpadding='0' align='center'>");
			out_Renamed.println("                                  <tr align='center'> ");
			out_Renamed.println("                                 <!-- Config Selections Start Here -->");
			out_Renamed.println("                                    <td colspan='5'> <table width='485' border='0' cellspacing='0' cellpadding='0' id = 'TableTTT'>");
			out_Renamed.println("                                        <tr id = 'RowTTT'> ");
			out_Renamed.println("                                        </tr>");
			out_Renamed.println("                                        <tr id = 'RowPPP'> ");
			out_Renamed.println("                                        </tr>");
			out_Renamed.println("                                      </table></td>");
			out_Renamed.println("                                 <!-- Config Selections Till Here -->");
			out_Renamed.println("");
			out_Renamed.println("                                  </tr>");
			out_Renamed.println("                                  <tr> ");
			out_Renamed.println("                                    <td colspan='5' nowrap>&nbsp; </td>");
			out_Renamed.println("                                  </tr>");
			
			out_Renamed.println("                                  <tr> ");
			out_Renamed.println("                                    <td colspan='5' nowrap>");
			
			// A product-set load never calls paintReducerBlock, so no reducer header or fill
			// scripts are emitted in that case.
			if (getAppLoadType() == PRODUCTSETLOAD)
			{
				strProductSet = PresentationPath + "\\SystemSizing\\Template_ProdSet\\";
				smf = new SMFileReader(strProductSet + "ReductionPage.htm");
				out_Renamed.println(smf.FileString);
			}
			else
			{
				out_Renamed.println("                                       <table width='100%' border='0' cellspacing='0' cellpadding='0'>");
				out_Renamed.println("                                        <tr> ");
				out_Renamed.println("                                          ");
				// The span ids give the page script a handle on each reducer block, and
				// paintReducerBlock writes that block's whole markup inside the span.
				out_Renamed.println("                            <td width='45%' valign='top'> <span id='reducer1' > ");
				paintReducerBlock(REDUCER_ONE);
				out_Renamed.println("                              </span> </td>");
				out_Renamed.println("                                          <td width='5%' height='290'>&nbsp;</td>");
				out_Renamed.println("                                          ");
				out_Renamed.println("                            <td width='45%' valign='top'> <span id='reducer2' > ");
				paintReducerBlock(REDUCER_TWO);
				out_Renamed.println("                              </span> </td>");
				out_Renamed.println("                                        </tr>");
				out_Renamed.println("                                      </table>");
			}
			out_Renamed.println("                                      </td>");
			out_Renamed.println("                                  </tr>");
			
			out_Renamed.println("                                </table></td>");
			
			out_Renamed.println("                            </tr>");
			out_Renamed.println("                          </table></td>");
			out_Renamed.println("                      </tr>");
			
			out_Renamed.println("                      <tr>");
			// The continue link moves on to Load.htm.
			out_Renamed.println("                        <td align='right' valign='top' height='20'><a href='Load.htm'  class='noUnderline'><font face='Arial, Helvetica, sans-serif' size='2'>continue</font></a><b><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#0000D0'>");
			out_Renamed.println("                          </font></b><font face='Arial, Helvetica, sans-serif' size='1' color='#0000D0'><b><font face='Verdana, Arial, Helvetica, sans-serif'>&gt;&gt;</font></b></font><font face='Arial, Helvetica, sans-serif' size='2'>&nbsp;");
			out_Renamed.println("                          </font></td>");
			out_Renamed.println("                      </tr>");
			out_Renamed.println("                    </table>");
			out_Renamed.println("                  </td>");
			out_Renamed.println("              </form>");
			out_Renamed.println("                  <td bgcolor='#000000' width='1' valign='top'></td>");
			out_Renamed.println("                </tr>");
			out_Renamed.println("              </table>");
			
		}
		
		/// <summary>
		/// Writes one reducer's block: a header with the type select, the type's template, the
		/// bottom border, then a script that fills the controls. The template chooser tests NONE
		/// first, giving RedNone.htm. Belt, spur gear and chain are chosen only in MODEL mode, and
		/// the gearbox is chosen for USERGEARBOX in MODEL mode or for any type in SIMPLE mode. For
		/// example, SPURGEAR in SIMPLE mode gets RedGearBox.htm and the gearbox script.
		/// </summary>
		private void paintReducerBlock(int reducerIndex)
		{
			MechanicalComponent objReducer = null;
			string strCompConstant = null;
			string strComponentType = null;
			string strReducerHTML = null;
			string strReducerInputType = null;
			string sAppType;
			// Maps the slot to its reducer object and to the preference keys holding its type and
			// entry type; strReducerInputType first holds the key name and, a few lines below, its
			// value.
			if(reducerIndex == REDUCER_ONE)
			{
				objReducer = m_objREDUCER1;
				strCompConstant = "REDUCER1_TYPE";
				strReducerInputType = "REDUCER1_ENTRYTYPE";
			}
			else
			if(reducerIndex == REDUCER_TWO)
			{
				objReducer = m_objREDUCER2;
				strCompConstant = "REDUCER2_TYPE";
				strReducerInputType = "REDUCER2_ENTRYTYPE";
			}
			
			strComponentType = m_objPref.getParameter(strCompConstant).StringValue;
			strReducerInputType = m_objPref.getParameter(strReducerInputType).StringValue;
			if(strComponentType.Equals(NONE)) 
			{
				strReducerHTML = "RedNone.htm";
			}
			else if(strComponentType.Equals(BELTPULLEY) && strReducerInputType.Equals("MODEL"))
			{
				strReducerHTML = "RedBeltDrive.htm";
			}
			else if(strComponentType.Equals(SPURGEAR) && strReducerInputType.Equals("MODEL"))
			{
				strReducerHTML = "RedSpurGear.htm";
			}
			else if(strComponentType.Equals(CHAINSPROCKET) && strReducerInputType.Equals("MODEL"))
			{
				strReducerHTML = "RedChainSprocket.htm";
			}
			else if((strComponentType.Equals(GEARBOX) && strReducerInputType.Equals("MODEL")) || strReducerInputType.Equals("SIMPLE"))
			{
				strReducerHTML = "RedGearBox.htm";
			}
			
			// v_componentIndex is normally the slot minus one. When reducer 2 is drawn and reducer
			// 1 is NONE, it is reset to 0, matching setPageData, which then lists only reducer 2,
			// for example SPURGEAR2, as the single component.
			out_Renamed.println("<script language='javascript'>v_reducerIndex=" + reducerIndex +";v_componentIndex=(v_reducerIndex-1);</script>");
			if(reducerIndex == 2)
			{
				sAppType = m_objPref.getParameter("REDUCER1_TYPE").StringValue;
				if(sAppType.Equals(NONE)==true)
				{
					out_Renamed.println("<script language='javascript'>v_componentIndex=0</script>");
				}
			}
			// Order matters: header, template body, bottom border, then the fill script, which
			// runs only after all the markup above it has been written.
			paintReducerType(reducerIndex, strComponentType);
			
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\" + strReducerHTML);
			out_Renamed.println(smf.FileString);
			
			paintReducerSectionBottom();
			
			if(strComponentType.Equals(BELTPULLEY) && strReducerInputType.Equals("MODEL"))
			{
				generateBeltPulleyScript(objReducer, reducerIndex);
			}
			else if(strComponentType.Equals(SPURGEAR) && strReducerInputType.Equals("MODEL"))
			{
				generateSpurGearScript(objReducer, reducerIndex);
			}
			else if(strComponentType.Equals(CHAINSPROCKET) && strReducerInputType.Equals("MODEL"))
			{
				// Chain reducers get a hidden field for the ratio type;
				// generateChainSprocketScript sets its value, so the field is written before that
				// script.
				out_Renamed.println("<INPUT type='hidden' name='REDUCER" + reducerIndex + "_TYPERATIO_TYPE' value=''>");
				generateChainSprocketScript(objReducer, reducerIndex);
			}
			else if((strComponentType.Equals(GEARBOX) && strReducerInputType.Equals("MODEL")) || strReducerInputType.Equals("SIMPLE"))
			{
				generateGearBoxScript(objReducer, reducerIndex);
			}
		}
		
		/// <summary>
		/// Writes the block header: a select listing the five type codes with the current one
		/// marked selected, and a toggle cell. The toggle offers the mode it switches to: in MODEL
		/// it offers SIMPLE, otherwise MODEL. NONE and USERGEARBOX get an empty cell instead.
		/// </summary>
		private void paintReducerType(int reducerIndex, string componentType)
		{
			out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("      <tr> ");
			out_Renamed.println("   <td height='1'></td>");
			out_Renamed.println("   <td height='1' colspan='3' bgcolor='D1D1D1'> ");
			out_Renamed.println("   </td>");
			out_Renamed.println("   <td height='1'></td>");
			out_Renamed.println("      </tr>");
			out_Renamed.println("      <tr> ");
			out_Renamed.println("   <td width='1' rowspan='2' valign='top' bgcolor='D1D1D1'><img src='images/curve_topleft.gif' width='4' height='37'></td>");
			out_Renamed.println("   <td width='10' height='28'>&nbsp;</td>");
			out_Renamed.println("   <td height='28'> <font face='Arial, Helvetica, sans-serif' size='2'><b>Reducer " + reducerIndex +" : ");
			// On change, RepaintReducer is called with REDUCER1 or REDUCER2 and the new option
			// value.
			out_Renamed.println("     <select name='REDUCER"+ reducerIndex + "_TYPE' class='combo' id='select3' onChange=javascript:RepaintReducer('REDUCER"+ reducerIndex + "',this.value);>");
			out_Renamed.println("       <option value='NONE' "+ ((componentType.Equals(NONE))?"selected":"") + ">None</option>");
			out_Renamed.println("       <option value='BELTPULLEY' "+ ((componentType.Equals(BELTPULLEY))?"selected":"") + ">Belt &amp; Pulley</option>");
			out_Renamed.println("       <option value='SPURGEAR'  "+ ((componentType.Equals(SPURGEAR))?"selected":"") + ">Spur Gear</option>");
			out_Renamed.println("       <option value='CHAINSPROCKET'  "+ ((componentType.Equals(CHAINSPROCKET))?"selected":"") + ">Chain &amp; Sprocket</option>");
			out_Renamed.println("       <option value='USERGEARBOX'  "+ ((componentType.Equals(GEARBOX))?"selected":"") + ">Gearbox</option>");
			out_Renamed.println("     </select>");
			out_Renamed.println("     </b></font></td>");
			
			// Entry-type key for this slot; only slots 1 and 2 have one.
			String strReducer = null;
			if(reducerIndex == 1)
				strReducer = "REDUCER1_ENTRYTYPE";
			else if (reducerIndex == 2)
				strReducer = "REDUCER2_ENTRYTYPE";
			
			if(componentType.Equals(NONE) || componentType.Equals(GEARBOX))
				out_Renamed.println("   <td height='28' align='center'><!-- <a href='javascript:;'> Image not to be shown...<img src='images/simple.gif' border='0' width='61' height='19' style='CURSOR: hand'></a> -->&nbsp;</td>");
			else if (m_objPref.getParameter(strReducer).StringValue.Equals("MODEL"))
			{
				out_Renamed.println("   <td height='28' align='center'><a href='javascript:toggleSimpleModel("+ reducerIndex +",\"SIMPLE\");'><img src='images/simple.gif' border='0' width='61' height='19' style='CURSOR: hand'></a></td>");
			}
			else
			{
				out_Renamed.println("   <td height='28' align='center'><a href='javascript:toggleSimpleModel("+ reducerIndex +",\"MODEL\");'><img src='images/model.gif' border='0' width='61' height='19' style='CURSOR: hand'></a></td>");
			}
			
			out_Renamed.println("   <td rowspan='2' width='1'><img src='images/curve_topright.gif' width='4' height='37'></td>");
			
			out_Renamed.println("      </tr>");
			out_Renamed.println("      <tr> ");
			out_Renamed.println("   <td height='1' colspan='3' bgcolor='D1D1D1'></td>");
			out_Renamed.println("      </tr>");
			out_Renamed.println("</table>");
		}
		
		/// <summary>
		/// Closes the block with bottom corner images and a grey rule.
		/// </summary>
		private void paintReducerSectionBottom()
		{
			out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("      <tr> ");
			out_Renamed.println("   <td width='2' align='right'><img src='images/curve_botleft.gif' width='4' height='4'></td>");
			out_Renamed.println("   <td> </td>");
			out_Renamed.println("   <td><img src='images/curve_botright.gif' width='4' height='4'></td>");
			out_Renamed.println("      </tr>");
			out_Renamed.println("      <tr> ");
			out_Renamed.println("   <td ></td>");
			out_Renamed.println("   <td width='100%' valign='top' bgcolor='D1D1D1'></td>");
			out_Renamed.println("   <td ></td>");
			out_Renamed.println("      </tr>");
			out_Renamed.println("</table>");
		}
		
		/// <summary>
		/// Emits script that loads each belt-drive control with the component's stored value and
		/// its unit id, under control names ending in the slot number, so DriverPulleyInertia2
		/// belongs to reducer 2. Efficiency gets a value but no unit, plus a validator limited to
		/// 0.1 through 100. The inertia-ratio update runs last, after all the inputs are set.
		/// </summary>
		private void generateBeltPulleyScript(MechanicalComponent objReducer, int reducerIndex)
		{
			out_Renamed.println("<Script language='javascript'>");
			out_Renamed.println("DriverPulleyInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DR_INERTIA") + ")");
			out_Renamed.println("DriverPulleyInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DR_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("DrivenPulleyInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DN_INERTIA") + ")");
			out_Renamed.println("DrivenPulleyInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DN_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("DriverPulleyDiameter" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DR_DIAMETER") + ")");
			out_Renamed.println("DriverPulleyDiameter" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DR_DIAMETER") + ")");
			out_Renamed.println("");
			out_Renamed.println("DrivenPulleyDiameter" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DN_DIAMETER") + ")");
			out_Renamed.println("DrivenPulleyDiameter" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DN_DIAMETER") + ")");
			out_Renamed.println("");
			out_Renamed.println("ReducerBeltMass" + reducerIndex + ".SetEditValue(" + objReducer.getValue("BELT_MASS") + ")");
			out_Renamed.println("ReducerBeltMass" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("BELT_MASS") + ")");
			out_Renamed.println("");
			out_Renamed.println("BeltDriveCouplingInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("COUPLING_INERTIA") + ")");
			out_Renamed.println("BeltDriveCouplingInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("COUPLING_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("BeltDriveEfficiency" + reducerIndex + ".SetEditValue(" + objReducer.getValue("EFFICIENCY") + ")");
			out_Renamed.println("BeltDriveEfficiency" + reducerIndex + ".SetValidatorInfo(4, 0.1, 100, 'Please enter Efficiency parameter in the range of 0.1 to 100.');");
			out_Renamed.println("updateBeltDriveInertiaRatio(" + reducerIndex + ");");
			out_Renamed.println("</Script>");
		}
		
		/// <summary>
		/// Follows the belt pattern for spur gears; teeth counts get a value only, with no unit.
		/// </summary>
		private void generateSpurGearScript(MechanicalComponent objReducer, int reducerIndex)
		{
			out_Renamed.println("<Script language='javascript'>");
			out_Renamed.println("DriverGearInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DR_GEAR_INERTIA") + ")");
			out_Renamed.println("DriverGearInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DR_GEAR_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("DriverGearTeethCount" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DR_GEAR_NO_OF_TEETH") + ")");
			out_Renamed.println("");
			out_Renamed.println("DrivenGearInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DN_GEAR_INERTIA") + ")");
			out_Renamed.println("DrivenGearInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DN_GEAR_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("DrivenGearTeethCount" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DN_GEAR_NO_OF_TEETH") + ")");
			out_Renamed.println("");
			out_Renamed.println("SpurGearCouplingInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("COUPLING_INERTIA") + ")");
			out_Renamed.println("SpurGearCouplingInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("COUPLING_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("SpurGearEfficiency" + reducerIndex + ".SetEditValue(" + objReducer.getValue("EFFICIENCY") + ")");
			out_Renamed.println("SpurGearEfficiency" + reducerIndex + ".SetValidatorInfo(4, 0.1, 100, 'Please enter Efficiency parameter in the range of 0.1 to 100.');");
			out_Renamed.println("updateSpurGearInertiaRatio(" + reducerIndex + ");");
			out_Renamed.println("</Script>");
		}
		
		/// <summary>
		/// Follows the same pattern for chain and sprocket, plus the ratio choice. The stored
		/// RATIO_TYPE goes into the hidden field. DIAMETER checks the first radio button and calls
		/// ChangeToPCD, and any other value checks the second and calls ChangeToTeeth. The ratio
		/// update runs after that choice is applied.
		/// </summary>
		private void generateChainSprocketScript(MechanicalComponent objReducer, int reducerIndex)
		{
			out_Renamed.println("<Script language='javascript'>");
			out_Renamed.println("DriverSprocketInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DRSP_INERTIA") + ")");
			out_Renamed.println("DriverSprocketInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DRSP_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("DriverSprocketDiameter" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DRSP_DIAMETER") + ")");
			out_Renamed.println("DriverSprocketDiameter" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DRSP_DIAMETER") + ")");
			out_Renamed.println("");
			out_Renamed.println("DriverSprocketTeethCount" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DRIVER_TEETH_NO") + ")");
			out_Renamed.println("");
			out_Renamed.println("DrivenSprocketInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DNSP_INERTIA") + ")");
			out_Renamed.println("DrivenSprocketInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DNSP_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("DrivenSprocketDiameter" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DNSP_DIAMETER") + ")");
			out_Renamed.println("DrivenSprocketDiameter" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("DNSP_DIAMETER") + ")");
			out_Renamed.println("");
			out_Renamed.println("DrivenSprocketTeethCount" + reducerIndex + ".SetEditValue(" + objReducer.getValue("DRIVEN_TEETH_NO") + ")");
			out_Renamed.println("");
			out_Renamed.println("ReducerChainMass" + reducerIndex + ".SetEditValue(" + objReducer.getValue("CHAIN_MASS") + ")");
			out_Renamed.println("ReducerChainMass" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("CHAIN_MASS") + ")");
			out_Renamed.println("");
			out_Renamed.println("ChainSprocketCouplingInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("COUPLING_INERTIA") + ")");
			out_Renamed.println("ChainSprocketCouplingInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("COUPLING_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("ChainSprocketEfficiency" + reducerIndex + ".SetEditValue(" + objReducer.getValue("EFFICIENCY") + ")");
			out_Renamed.println("ChainSprocketEfficiency" + reducerIndex + ".SetValidatorInfo(4, 0.1, 100, 'Please enter Efficiency parameter in the range of 0.1 to 100.');");
			out_Renamed.println("");
			out_Renamed.println("document.frmReduction.REDUCER" + reducerIndex + "_TYPERATIO_TYPE.value='" + objReducer.getValue("RATIO_TYPE") + "';");
			if(objReducer.getStringValue("RATIO_TYPE").Equals("DIAMETER"))
			{
				out_Renamed.println("document.frmReduction.REDUCER" + reducerIndex + "_TYPERATIO[0].checked=true;");
				out_Renamed.println("ChangeToPCD('" + reducerIndex + "')");
			}
			else
			{
				out_Renamed.println("document.frmReduction.REDUCER" + reducerIndex + "_TYPERATIO[1].checked=true;");
				out_Renamed.println("ChangeToTeeth('" + reducerIndex + "')");
			}
			out_Renamed.println("");
			out_Renamed.println("updateChainSprocketInertiaRatio(" + reducerIndex + ");");
			out_Renamed.println("</Script>");
		}
		
		/// <summary>
		/// Gearbox fill script: inertia with unit, ratio as a value only, coupling inertia with
		/// unit, and efficiency with the same 0.1 to 100 validator. Unlike the other three scripts,
		/// it emits no ratio update call.
		/// </summary>
		private void generateGearBoxScript(MechanicalComponent objReducer, int reducerIndex)
		{
			out_Renamed.println("<Script language='javascript'>");
			out_Renamed.println("ReducerInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("GEARBOX_INERTIA") + ")");
			out_Renamed.println("ReducerInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("GEARBOX_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("ReducerRatio" + reducerIndex + ".SetEditValue(" + objReducer.getValue("REDUCTION_RATIO") + ")");
			out_Renamed.println("");
			out_Renamed.println("GearBoxCouplingInertia" + reducerIndex + ".SetEditValue(" + objReducer.getValue("COUPLING_INERTIA") + ")");
			out_Renamed.println("GearBoxCouplingInertia" + reducerIndex + ".SetCurrentUnitIndex(" + objReducer.getUnitID("COUPLING_INERTIA") + ")");
			out_Renamed.println("");
			out_Renamed.println("GearBoxEfficiency" + reducerIndex + ".SetEditValue(" + objReducer.getValue("EFFICIENCY") + ")");
			out_Renamed.println("GearBoxEfficiency" + reducerIndex + ".SetValidatorInfo(4, 0.1, 100, 'Please enter Efficiency parameter in the range of 0.1 to 100.');");
			
			
			out_Renamed.println("</Script>");
		}
		
		/// <summary>
		/// Parses the sizing string and sets all page state. Preferences are read first, then the
		/// reducer types, load type and display settings. A default component of the class the
		/// preferences imply is built for each slot, then the stored component is loaded. If
		/// loading throws or yields a different class, the default replaces it. Finally the static
		/// validation flags and the component count and list are set.
		/// </summary>
		public override void setPageData(String ReductionPageSizingString)
		{
			MechanicalComponent objREDUCER1_TEMP = null;
			MechanicalComponent objREDUCER2_TEMP = null;
			Boolean bReducer1Mismatch = false;
			Boolean bReducer2Mismatch = false;
			
			m_objUnitEntity = new UnitEntity();
			SizingStringFactory objSSFactory = new SizingStringFactory(ReductionPageSizingString, "");
			try
			{
				// An exception while loading preferences falls back to a new MSPreferences, so the
				// parameter reads below work on that instead.
				m_objPref = (MSPreferences) objSSFactory.loadPreferences(1);
			}
			catch (Exception)
			{
				m_objPref = new MSPreferences();
				
			}
			
			try
			{
				// Each reducer type and the load type are also copied into the matching strTemp
				// field; if any read throws, the catch below sets the defaults NONE, LEADSCREW,
				// LINEAR and Untitled Application.
				strReducer1 = strTempReducer1 = m_objPref.getParameter("REDUCER1_TYPE").StringValue;
				strReducer2 = strTempReducer2 = m_objPref.getParameter("REDUCER2_TYPE").StringValue;
				strLoad = strTempLoad = m_objPref.getParameter("LOAD_TYPE").StringValue;
				strShowAppType = m_objPref.getParameter("SHOW_IN_APPLICATION").StringValue;
				strAppName = m_objPref.getParameter("APPLICATION_NAME").StringValue;
				strReducer1_ET = m_objPref.getParameter("REDUCER1_ENTRYTYPE").StringValue;
				strReducer2_ET = m_objPref.getParameter("REDUCER2_ENTRYTYPE").StringValue;
			}
			catch (Exception)
			{
				strReducer1 = strTempReducer1 = NONE;
				strReducer2 = strTempReducer2 = NONE;
				strLoad = strTempLoad = "LEADSCREW";
				strShowAppType = "LINEAR";
				strAppName = "Untitled Application";
			}
			
			// Builds the component class the preferences call for: belt, chain or spur gear only
			// in MODEL mode; the user gearbox for USERGEARBOX in MODEL mode or for any type in
			// SIMPLE mode; otherwise the default stays null.
			if(strReducer1.Equals(BELTPULLEY) && strReducer1_ET.Equals("MODEL"))
				objREDUCER1_TEMP = new quavavia.mechanicalcomponent.MSBeltPulley();
			else
			if(strReducer1.Equals(CHAINSPROCKET) && strReducer1_ET.Equals("MODEL"))
				objREDUCER1_TEMP = new quavavia.mechanicalcomponent.MSChainSprocket_Red();
			else
			if(strReducer1.Equals(SPURGEAR) && strReducer1_ET.Equals("MODEL"))
				objREDUCER1_TEMP = new quavavia.mechanicalcomponent.MSSpurGear();
			else
			if((strReducer1.Equals(GEARBOX) && strReducer1_ET.Equals("MODEL")) || strReducer1_ET.Equals("SIMPLE"))
				objREDUCER1_TEMP = new quavavia.mechanicalcomponent.MSUserDefinedGearBox();
			
			if(strReducer2.Equals(BELTPULLEY) && strReducer2_ET.Equals("MODEL"))
				objREDUCER2_TEMP = new quavavia.mechanicalcomponent.MSBeltPulley();
			else
			if(strReducer2.Equals(CHAINSPROCKET) && strReducer2_ET.Equals("MODEL"))
				objREDUCER2_TEMP = new quavavia.mechanicalcomponent.MSChainSprocket_Red();
			else
			if(strReducer2.Equals(SPURGEAR) && strReducer2_ET.Equals("MODEL"))
				objREDUCER2_TEMP = new quavavia.mechanicalcomponent.MSSpurGear();
			else
			if((strReducer2.Equals(GEARBOX) && strReducer2_ET.Equals("MODEL")) || strReducer2_ET.Equals("SIMPLE"))
				objREDUCER2_TEMP = new quavavia.mechanicalcomponent.MSUserDefinedGearBox();
			
			try
			{
				// Load Mechanical Component Parameters
				m_objREDUCER1 = objSSFactory.loadMechanicalComponent(1, 1);
				isValidated1 =  m_objREDUCER1.Valid;
				
				// Classes are compared by full name. When the default is null, GetType throws
				// here, the catch marks a mismatch, and the slot ends up null below.
				if(!(m_objREDUCER1.GetType().FullName.Equals(objREDUCER1_TEMP.GetType().FullName)))
					bReducer1Mismatch = true;
			}
			catch(Exception)
			{
				bReducer1Mismatch = true;
			}
			
			// Set after the load so a NONE slot counts as valid, though a mismatch below can still
			// reset the flag from the replacement's Valid value when a replacement exists.
			if(strReducer1.Equals(NONE))
				isValidated1 = true;

			try
			{
				m_objREDUCER2 = objSSFactory.loadMechanicalComponent(1, 2);
				isValidated2 =  m_objREDUCER2.Valid;
				if(!(m_objREDUCER2.GetType().FullName.Equals(objREDUCER2_TEMP.GetType().FullName)))
					bReducer2Mismatch = true;
			}
			catch(Exception)
			{
				bReducer2Mismatch = true;
			}
			
			if(strReducer2.Equals(NONE))
				isValidated2 = true;
			
			
			// On mismatch the default object replaces the loaded one and its own Valid flag is
			// taken; a null default leaves the flag as set above.
			if(bReducer1Mismatch == true)
			{
				m_objREDUCER1 = objREDUCER1_TEMP;
				if(m_objREDUCER1 != null)
				{
					isValidated1 = m_objREDUCER1.Valid;
				}
			}
			
			if(bReducer2Mismatch == true)
			{
				m_objREDUCER2 = objREDUCER2_TEMP;
				if(m_objREDUCER2 != null)
				{
					isValidated2 = m_objREDUCER2.Valid;
				}
			}
			
			// The overall flag needs all three; isValidated3 starts as true and nothing in this
			// class changes it, so here the result rests on the two reducers.
			if(isValidated1 == true && isValidated2 == true && isValidated3 == true)
				isValidated = true;
			else
				isValidated = false ;
			
			// Component count and list for the page script. Both NONE gives 0 and an empty string.
			// One NONE gives 1 and the other type with its slot, for example SPURGEAR2. Neither
			// NONE gives 2 and, for example, BELTPULLEY1,SPURGEAR2.
			if(strReducer1.Equals(NONE) && strReducer2.Equals(NONE))
			{
				iNumofComponents = 0;
				strTotalCompString = "";
			}
			else if(strReducer1.Equals(NONE))
			{
				iNumofComponents = 1;
				strTotalCompString = strReducer2 + "2";
			}
			else if(strReducer2.Equals(NONE))
			{
				iNumofComponents = 1;
				strTotalCompString = strReducer1 + "1";
			}
			else
			{
				iNumofComponents = 2;
				strTotalCompString = strReducer1 + "1," + strReducer2 + "2";
			}
			
			
			objREDUCER1_TEMP = null;
			objREDUCER2_TEMP = null;
			
			
		}
		
		/// <summary>
		/// Maps 1 and 2 to the reducer types, 4 to the load type and 7 to the display type; any
		/// other number, such as 3, gives an empty string.
		/// </summary>
		public override String getComponentName(int CompNo)
		{
			if(CompNo == 1)
				return strReducer1;
			else if(CompNo == 2)
				return strReducer2;
			else if(CompNo == 4)
				return strLoad;
			else if(CompNo == 7)
				return strShowAppType;
			else
				return "";
		}
		
		/// <summary>
		/// This page takes no action on a page parameter.
		/// </summary>
		public override void setPageParam(String Param)
		{
		}
		
		/// <summary>
		/// Drops the preferences and both reducers, so the generate methods that read them need
		/// setPageData again afterwards; the static flags and string fields keep their values.
		/// </summary>
		public override void uninitializePage()
		{
			m_objPref = null;
			m_objREDUCER1 = null;
			m_objREDUCER2 = null;
		}
		#region Test_Load_Reduction
		/// <summary>
		/// Test entry point: feeds a sizing string with both reducers set to NONE, so the page is
		/// built with no reducer components, and runs the full page cycle in order.
		/// </summary>
		[STAThread]
		public static void Main(String[] args)
		{
			ReductionPage oRed = new ReductionPage();
			oRed.setPageData("CmpSizeSelectorParameters=DATA0='sellaro.sizing.MSPreferences<>APPLICATION_NAME=1~Sample.siz~0~0~0~true<>VOLTAGE=1~230~0~0~0~true<>MOTOR_TYPE=1~SERVO~0~0~0~true<>REDUCER1_TYPE=1~NONE~0~0~0~true<>REDUCER2_TYPE=1~NONE~0~0~0~true<>REDUCER3_TYPE=1~NONE~0~0~0~true<>LOAD_TYPE=1~LEADSCREW~0~0~0~true<>PROFILE_TYPE=1~INDEXING~0~0~0~true<>APPLICATION_TYPE=1~LINEAR~0~0~0~true<>SHOW_IN_APPLICATION=1~HIDE~0~0~0~true<>SELECTION_TYPE=1~DATABASE~0~0~0~true<>MOTOR_FILTER=1~ALL~0~0~0~true<>DRIVE_FILTER=1~ALL~0~0~0~true<>SAFEMARG_PEAK_TORQUE=1~80~0~0~0~true<>SAFEMARG_CONT_TORQUE=1~80~0~0~0~true<>SAFEMARG_SPEED=1~80~0~0~0~true<>SAFEMARG_RATIO=1~100~0~0~0~true<>'#$@#!!#");
			oRed.initializePage();
			oRed.generateHTML();
			oRed.uninitializePage();
		}
		#endregion
		
		/// <summary>
		/// Static, so the most recent setPageData on any instance sets them for all instances;
		/// isValidated combines the other three.
		/// </summary>
		public static bool isValidated1 = false;
		public static bool isValidated2 = false;
		public static bool isValidated3 = true;
		public static bool isValidated = false;
	}//Reduction page class ends here
}//Namespace ends here
