/*
 * Builds the system-sizing results page. setPageData parses a preference string into a motion
 * profile, a load, an optional actuator and up to two reducers, and pushes their reflections
 * through the sizing selector to compute candidate motor/drive solutions. It then records which
 * solution or list to show and caches the unit names. The generate* overrides then write HTML and
 * JavaScript to out_Renamed. This is either a list of all or valid solutions, or the detail view
 * of one solution with torque, speed, layer, shunt and torque-speed graph data. Most state is
 * static and set by setPageData, so it must run before rendering, and its values persist across
 * instances until the next call.
 */
using System;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;

using sellaro.exception;
using sellaro.sizing;
using sellaro.graph;

// Following classes are imported to generate Shunt Info
using quavavia.shunt;

namespace quavavia.velsavan
{
    /// <summary>
    /// ComVisible together with the ProgId makes the class creatable by COM clients under the name
    /// "Sizing_Engine.ResultsPage".
    /// </summary>
    [ComVisible(true), ProgId("Sizing_Engine.ResultsPage")]
    public class ResultsPage : NordaZaTemplate
	{
		/// <summary>
		/// Profile handed to generateXML, which walks its segments 1..Count. setPageData points it
		/// at the same object as m_objAMP.
		/// </summary>
		protected static sellaro.motionprofile.MotionProfile m_objProfile=null;
		/// <summary>
		/// Starts as a LinearLoad. It is replaced only in the LINEAR branch of setPageData, and
		/// generateXML casts it back to LinearLoad.
		/// </summary>
		protected Load m_objLoad = new LinearLoad();
		/// <summary>
		/// Filled only when the application type is not LINEAR. paintLayers and generateXML then
		/// read its output reflections instead of the actuator's.
		/// </summary>
		protected static RotaryLoad m_objRotaryLoad=null;
		/// <summary>
		/// Per-instance selector that computes, sorts and indexes the solutions. Its resources are
		/// opened by initializeResources inside setPageData and closed by uninitializePage in that
		/// method's finally block.
		/// </summary>
		protected SystemSizingSelector m_objSelector = new SystemSizingSelector();
		private static LinearLoadParameter m_objLinLoadParam = new LinearLoadParameter();
		
		// Shunt Sizing Class instantiated
		protected ShuntCalculator m_objShuntCalc = new ShuntCalculator();
		
		/// <summary>
		/// The two list sentinels are negative, so they can never collide with a real solution
		/// position (0 and up). m_intSolutionIndex holds either a sentinel, meaning a list view, or
		/// a position, meaning the detail view.
		/// </summary>
		public static int SHOW_LIST_ALL = -999;
		public static int SHOW_LIST_VALID = -111;
		
		/// <summary>
		/// Records which numbering the current index uses. SHOW_LIST_VALID means positions among
		/// the selected solutions only; SHOW_LIST_ALL means positions in the full solution list.
		/// </summary>
		public static int SOLUTION_STATE = SHOW_LIST_VALID;
		
		public static SystemSizingSelector m_objTempSelector = new SystemSizingSelector();
		protected static SystemSizingSolution m_objTempSolution = new SystemSizingSolution();
		
		protected static string m_strMessage="";
		/// <summary>
		/// Holds the exception caught by setPageData. It is cleared at the start of every call.
		/// </summary>
		protected static Exception m_errHold=null;
		protected static int m_intStatus=0; // status of the load/sel/motor page
		public const int STATUS_OK=0;          // status ok
		private const int STATUS_NOSOLUTION=1; // status nosolution
		private const int STATUS_ERROR=2;      // status error
		private const int STATUS_USERDEFINED=3;// status User Defined Motors
		
		/// <summary>
		/// Name of the setPageData stage that failed: "profile", "load", "reducer" or "NODATA".
		/// generateNoDataMessage writes it into the page as v_InvalidDataHint.
		/// </summary>
		private static string m_strInvalidDataLocation = "";
		
		/// <summary>
		/// One reader reused for every HTML template fragment this class copies into the output.
		/// </summary>
		private SMFileReader smf;
		
		/// <summary>
		/// Unit display names filled by setPageData from the default unit of each unit entity. The
		/// detail and list scripts embed them as JavaScript strings.
		/// </summary>
		protected static string m_strAccName ="";
		protected static string m_strVelName ="";
		protected static string m_strTimeName ="";
		protected static string m_strLengthName ="";
		protected static string m_strThrustName ="";
		protected static string m_strLoadName ="";
		protected static string m_strTorqueName ="";
		protected static string m_strInertiaName="";
		protected static string m_strAngVelName="";
		
		/// <summary>
		/// Shared unit entity. It is reloaded with loadData for each entity ID before the matching
		/// unit name is read from it.
		/// </summary>
		private static sellaro.units.UnitEntity m_objEntity = new sellaro.units.UnitEntity();
				
		/// <summary>
		/// When true, setPageData writes an XML trace of the inputs through generateXML and hands
		/// the same writer to the selector.
		/// </summary>
		private static bool m_bStatus = false ;
		
		/// <summary>
		/// Current view. It is either SHOW_LIST_VALID/SHOW_LIST_ALL for a list, or a solution
		/// position for the detail view. It starts in the valid list.
		/// </summary>
		private static int m_intSolutionIndex = SHOW_LIST_VALID;
		/// <summary>
		/// Position of the solution last viewed or matched. -1 means none, and every reader treats
		/// -1 as position 0.
		/// </summary>
		private static int m_intLastSelectedSolnIdx = -1;
		public static string m_setPageDataTimeData ="";
		
		/// <summary>
		/// Preference string from the last setPageData call. It is passed both to the string
		/// factory and to the selector.
		/// </summary>
		private static String m_strPreferences="";
		private static String m_oldstrPref="";
		
		/// <summary>
		/// Type names read from preferences near the end of setPageData and handed out by
		/// getComponentName.
		/// </summary>
		private string strReducer1;
		private string strReducer2;
		private string strLoad;
		private string strAppName;
		private string strShowAppType;
		
		
		/// <summary>
		/// Solution currently rendered. It is assigned by generateTabScript, makeSolutionListScript
		/// and getCurrentSolution, and cleared by generateBody on error so the getCurrent*
		/// accessors return empty strings.
		/// </summary>
		private SystemSizingSolution m_objSystemSizingSol;
		/// <summary>
		/// Motion profile loaded by setPageData. It is reset to null at the start of every call,
		/// and paintLayers and generateBody read its summary values and domain type.
		/// </summary>
		protected static quavavia.motionProfile.AdvancedMotionProfile m_objAMP;
		protected static quavavia.accessories.MSPreferences m_objPreferences;
		/// <summary>
		/// Reflection chain components. Component 4 is the linear actuator and 2 and 1 are the
		/// optional reducers, null when absent. Reflections flow load → 4 → 2 → 1, and the last one
		/// present feeds the selector.
		/// </summary>
		protected static MechanicalComponent m_objMechComp1=null;
		protected static MechanicalComponent m_objMechComp2=null;
		protected static MechanicalComponent m_objMechComp4=null;
        /// <summary>
        /// "LINEAR" selects the linear load, the actuator and the linear unit entities. Any other
        /// value is handled as a rotary application.
        /// </summary>
        private static string m_strApplicationType;


        /// <summary>
        /// All state is set later by setPageData, so a fresh instance renders nothing meaningful
        /// before that call.
        /// </summary>
        public ResultsPage()
		{
		}
		
		/// <summary>
		/// Results are written under PresentationPath in the SystemSizing folder.
		/// </summary>
		public override String getOutputFileName()
		{
			return PresentationPath+"\\SystemSizing\\Results.htm";
		}
		
		
		/// <summary>
		/// Sets the same TemplateAttribute value that generateTabScript starts with and uses for
		/// the single-solution view.
		/// </summary>
		public override void initializePage()
		{
			TemplateAttribute = 5;
		}
		
		/// <summary>
		/// Maps component slots to type names: 1 and 2 give the reducer types, 4 gives the load
		/// type and 7 gives strShowAppType. Any other number, for example 3, returns an empty
		/// string.
		/// </summary>
		public override String getComponentName(int CompNo)
		{
			if(CompNo == 1)
			{
				return strReducer1;
			}
			else if(CompNo == 2)
			{
				return strReducer2;
			}
			else if(CompNo == 4)
			{
				return strLoad;
			}
			else if(CompNo == 7)
			{
				return strShowAppType;
			}
			
			return "";
		}
		
		/// <summary>
		/// Writes the head script: the shared tab-script template, then either the solution-list
		/// script or the full variable set for one solution. The TemplateAttribute is 13 for the
		/// list and 5 for the detail view.
		/// </summary>
		public override void generateTabScript()
		{
			TemplateAttribute = 5;
			
			
			String curPath="";
			String strSolSummary="";
			
			// Product-set and sizing loads use different template folders and list scripts. For
			// any other load type both strings stay empty, so the reader is given the bare file
			// name.
			if(getAppLoadType()==PRODUCTSETLOAD)
			{
				curPath = PresentationPath+"\\SystemSizing\\Template_ProdSet\\";
				strSolSummary = "ProdSetSolutionList.js";
			}
			else if(getAppLoadType()==SIZINGLOAD)
			{
				curPath = PresentationPath+"\\SystemSizing\\Template\\";
				strSolSummary ="SolutionList.js";
			}
			
			smf = new SMFileReader( curPath +"ResultsTabScript.htm");
			out_Renamed.println( smf.FileString );
			
			out_Renamed.println("<script language='JavaScript' SRC='js/globalFunctions.js'></script>");
			// On error only the common script is written. generateBody then shows the no-solution
			// template.
			if(m_intStatus == STATUS_ERROR)
			{
				return;
			}
			
			// Either sentinel means list view. The list script defines globals that
			// makeSolutionListScript then overwrites.
			if(m_intSolutionIndex == SHOW_LIST_ALL || m_intSolutionIndex == SHOW_LIST_VALID)
			{
				
				out_Renamed.println("<script language='JavaScript' SRC='js/" +strSolSummary +"'></script>");
				TemplateAttribute = 13;
				makeSolutionListScript();
				
			}
			else
			{
				TemplateAttribute = 5;
				
				out_Renamed.println("<script language='javascript'>");
				out_Renamed.println("var TorqueUnit = '" + m_strTorqueName + "';");
				out_Renamed.println("var InertiaUnit = '" + m_strInertiaName + "';");
				out_Renamed.println("var AngularVelUnit =  '" + m_strAngVelName + "';\n");
				
				// -1 is shown as the first solution.
				m_intSolutionIndex = ((m_intSolutionIndex==-1)?0:m_intSolutionIndex);
				// In the valid list the index counts only selected solutions and is mapped to a
				// full-list position before lookup. An index past the end wraps to 0: with 3
				// selected solutions, index 5 shows selected solution 0.
				if(SOLUTION_STATE == SHOW_LIST_VALID && m_objSelector.SelectedSolutionCount>0)
				{
					
					out_Renamed.println("var totalSoln = '" + m_objSelector.SelectedSolutionCount +"';");
					
					if(m_intSolutionIndex>=m_objSelector.SelectedSolutionCount)
						m_intSolutionIndex=0;
					
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_objSelector.getSelectedSolutionIndexMapping(m_intSolutionIndex));
					SOLUTION_STATE = SHOW_LIST_VALID;
					
				}
				else
				{
					// Used when the state is SHOW_LIST_ALL or when no solution was selected. The
					// index is a full-list position, and the state is forced to SHOW_LIST_ALL so
					// later calls keep the same numbering.
					out_Renamed.println("var totalSoln = '" + m_objSelector.TotalSolutionCount +"';");
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_intSolutionIndex);
					SOLUTION_STATE = SHOW_LIST_ALL;
				}
				// State and index let the page script page through solutions and come back to this
				// one.
				out_Renamed.println("var v_solnState = "+ SOLUTION_STATE+";");
				out_Renamed.println("var presentSoln = '" + m_intSolutionIndex  +"';");
				
				// The inertia ratio has no unit, so it is formatted without conversion.
				String strInertiaRatio = GetFormattedString(m_objSystemSizingSol.InertiaRatio, 0);
				
				out_Renamed.println("var InertiaRatio = '"+ strInertiaRatio + "';");
				// A SelectedStatus of 1 reads Accepted; any other value, including 2, reads
				// Rejected.
				String strStatus = ((m_objSystemSizingSol.SelectedStatus == 1)?"Accepted":"Rejected");
				out_Renamed.println("var v_SolnStatus = '"+ strStatus+"';");
				
				
				out_Renamed.println("var v_Voltage = '"+ m_objSystemSizingSol.getParameter("SYS_VOLTAGE").StringValue +"';");
				out_Renamed.println("var Motor = '"+ m_objSystemSizingSol.getParameter("MOTORMODEL").StringValue  +"';");
				out_Renamed.println("var Drive = '"+ m_objSystemSizingSol.getParameter("DRIVEMODEL").StringValue  +"';");
				// Any exception while reading the indexer part number is swallowed, and the
				// RotaryIndexerPN variable is then simply not written.
				try
				{
					out_Renamed.println("var RotaryIndexerPN = '"+ m_objSystemSizingSol.getParameter("ROTARY_INDEXER_PN").StringValue  +"';");
				}
				catch(Exception)
				{
				}
				// Entity 10 is the one whose name fills m_strTorqueName, 4 the angular velocity
				// and 11 the inertia. Every SI value is therefore shown in the same units as the
				// labels written above.
				out_Renamed.println("var PeakTorqueReq = '"+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.PeakPoint.YValue , 10), 0 )+"';");
				out_Renamed.println("var PeakTorqueAvail = '"+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.AvailablePeakPoint.YValue , 10), 0 )+"';");
				out_Renamed.println("var CtsTorqueReq =  '"+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.ContinuousPoint.YValue , 10), 0 )+"';");
				out_Renamed.println("var CtsTorqueAvail =  '"+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.AvailableContinuousPoint.YValue , 10), 0 )+"';");
				out_Renamed.println("var MaxSpeedReq =  '"+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.MaxSpeed, 4), 0 )+"';");
				out_Renamed.println("var MaxSpeedAvail = '"+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.getSIValue("RATED_SPEED"), 4), 0 )+"';");
				// System inertia comes from the selector, not from the solution, so it is the same
				// for every solution.
				out_Renamed.println("var RefSystemInertia = '" +  GetFormattedString(convertToUserSelected(m_objSelector.SystemInertia , 11), 0) + "';");
				out_Renamed.println("var CtsSpeedReq =  '"+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.ContinuousPoint.XValue , 4), 0 )+"';");
				out_Renamed.println("var DeratingWithBrakes =  '" +  GetFormattedString(convertToUserSelected(m_objSystemSizingSol.DeratingFactor , 10), 0) + "';");
				
				// When the selector reports a brake, the motor inertia including the brake is used
				// both for display and for the shunt calculation.
				String strMotorInertiaParam=null;
				if(m_objSelector.hasBrake())
					strMotorInertiaParam = "MOTOR_INERTIA_BRAKE";
				else
					strMotorInertiaParam = "MOTOR_INERTIA";
				
				out_Renamed.println("var MotorInertia = '"+ GetFormattedString(convertToUserSelected(  m_objSystemSizingSol.getSIValue(strMotorInertiaParam) , 11), 0 )+"';");
				// Must run after m_objSystemSizingSol is assigned, because the shunt data is read
				// from this solution.
				generateShuntDataScript(strMotorInertiaParam);
				
				// Each flag is a substring search in ParameterFailed, so any entry containing the
				// text sets it to true.
				out_Renamed.println("var v_PeakTorqueFailed = " +( m_objSystemSizingSol.ParameterFailed.IndexOf("PEAKTORQUE") != -1 ? "true" :"false") + ";");
				out_Renamed.println("var v_CtsTorqueFailed = " +( m_objSystemSizingSol.ParameterFailed.IndexOf("RMSTORQUE") != -1 ? "true" :"false") + ";" );
				out_Renamed.println("var v_MaxSpeedFailed = " +( m_objSystemSizingSol.ParameterFailed.IndexOf("SPEED") != -1 ? "true" :"false") + ";" );
				out_Renamed.println("var v_InertiaRatioFailed = " +( m_objSystemSizingSol.ParameterFailed.IndexOf("INERTIA") != -1 ? "true" :"false") + ";" );
				
				// Profile and layer variables are appended to the same script block before it is
				// closed.
				paintLayers();
				out_Renamed.println("</script>");
			}
		}
		
		
		/// <summary>
		/// Passes the motor inertia to the shunt calculator, which already holds the motor-side
		/// reflections and preferences from setPageData. It computes the requirement for this
		/// solution's amplifier and writes the amplifier's fields and every external shunt as
		/// JavaScript.
		/// </summary>
		public virtual void generateShuntDataScript(String strMotorInertiaParam)
		{
			
			// The float voltage is truncated to int, so 230.9 becomes 230.
			int intDriveVoltage = (int) m_objSystemSizingSol.getParameter("SYS_VOLTAGE").FloatValue;
			AmplifierData objAmplifierData = m_objSystemSizingSol.AmplifierData;
			m_objShuntCalc.setm_fltMotorInertia(m_objSystemSizingSol.getSIValue(strMotorInertiaParam));
			
			// Must come before the getters below, which read the values this call stores in the
			// amplifier data.
			m_objShuntCalc.computeShuntRequirement( objAmplifierData , intDriveVoltage);
			out_Renamed.println("var vShuntText = '"+ m_objShuntCalc.getShuntAvailabliltyMessage(objAmplifierData) +"'" );
			out_Renamed.println("/// For shunt Popup");
			out_Renamed.println("var DriveRatedVoltage = '"+ objAmplifierData.getm_intVoltageSetting()+"'" );
			out_Renamed.println("var DriveVoltageSetting = '"+ objAmplifierData.getm_intVoltageSetting()+"'" );
			
			out_Renamed.println("var MotorRatedVoltage = '"+ (int)m_objSystemSizingSol.getParameter("MOTOR_VOLTAGERATING").FloatValue+"'" );
			out_Renamed.println("");
			// Bus voltage is the drive voltage times 1.414: 230 gives 325.22, formatted as
			// "325.2".
			out_Renamed.println("var BusVoltage = '" + GetFormattedString((float)( intDriveVoltage*1.414 ), 0 )+"';");
			
			out_Renamed.println("var ShuntTurnOnVoltage = '"+objAmplifierData.getm_intVShuntOn()+"';");
			out_Renamed.println("var TotalRegenEnergy = '"+ GetFormattedString(objAmplifierData.getm_fltTotalRegenEnergy(), 0)+"';");
			out_Renamed.println("var AbsorptionEnergyLimit = '"+ GetFormattedString(objAmplifierData.getm_fltAmpEnergyLimit(), 0)+"';");
			out_Renamed.println("var ExcessJoulesDumped = '"+ GetFormattedString(objAmplifierData.getm_fltExcessEnergy(), 0)+"';");
			// Power values are divided by 1000 before formatting: 1500 becomes 1.5.
			out_Renamed.println("var ContShuntPowerRequirement = '"+ GetFormattedString(objAmplifierData.getm_fltContPowerRequirement()/1000F, 0)+"';");
			out_Renamed.println("var PeakShuntPowerRequirement = '"+ GetFormattedString(objAmplifierData.getm_fltPeakPowerRequirement()/1000F, 0)+"';");
			out_Renamed.println("var IntShuntContPowerCapacity = '"+ GetFormattedString(objAmplifierData.getm_objInternalShunt().getm_fltContPowerCapacity()/1000F, 0)+"';");
			out_Renamed.println("var IntShuntPeakPowerCapacity = '"+ GetFormattedString(objAmplifierData.getm_objInternalShunt().getm_fltPeakPowerCapacity()/1000F, 0)+"';");
			out_Renamed.println("var ExtShuntContPowerLimit = '"+ GetFormattedString(objAmplifierData.getm_fltContPowerLimit()/1000F, 0)+"';");
			out_Renamed.println("var ExtShuntPeakPowerLimit = '"+ GetFormattedString(objAmplifierData.getm_fltPeakPowerLimit()/1000F, 0)+"';");
			out_Renamed.println("var ShuntMinimumResistance = '"+ GetFormattedString(objAmplifierData.getm_fltMinShuntResistanceLimit(), 0)+"';");
			out_Renamed.println("");
			// The external shunt array is always declared. It stays empty when the amplifier
			// returns no shunt list.
			out_Renamed.println("var objExternalShunt = new Array();");
			
			ShuntData[] myExtShunt = objAmplifierData.getm_arrExternalShunts();
			int thp;
			if (myExtShunt!=null)
			{
				// One row per shunt, indexed from 0, holding its part number, resistance and
				// continuous and peak capacity (capacities divided by 1000).
				for (thp=0;thp<myExtShunt.Length;thp++)
				{
					out_Renamed.println("// Shunt "+thp);
					out_Renamed.println("objExternalShunt["+thp+"] = new Array();");
					out_Renamed.println("objExternalShunt["+thp+"][SHUNT_PARTNUMBER] = '"+myExtShunt[thp].getm_strPartnumber()+"'; ");
					out_Renamed.println("objExternalShunt["+thp+"][SHUNT_RESISTANCE] = '"+GetFormattedString(myExtShunt[thp].getm_fltResistance(), 0)+"'; ");
					out_Renamed.println("objExternalShunt["+thp+"][SHUNT_CONT_POWER_CAPACITY] = '"+GetFormattedString(myExtShunt[thp].getm_fltContPowerCapacity()/1000F, 0)+"'; ");
					out_Renamed.println("objExternalShunt["+thp+"][SHUNT_PEAK_POWER_CAPACITY] = '"+GetFormattedString(myExtShunt[thp].getm_fltPeakPowerCapacity()/1000F, 0)+"'; ");
					out_Renamed.println("///");
				}
			}
		}
		
		/// <summary>
		/// Writes profile summary values (Layer5) and, for the segment with the highest torque,
		/// reflection values at each stage. Layer4 is the actuator or rotary load output, Layer3
		/// reducer 2 and Layer2 reducer 1. When a reducer is absent the strings are not recomputed,
		/// so its layer repeats the stage below it.
		/// </summary>
		public virtual void paintLayers()
		{
			out_Renamed.println("var VelUnit = '" + m_strVelName + "';");
			out_Renamed.println("var TimeUnit = '" + m_strTimeName + "';");
			out_Renamed.println("var AccelUnit =  '" + m_strAccName + "';\n");
			
			out_Renamed.println("var DistUnit =  '" + m_strLengthName + "';\n");
			
			
			String strMaxVel = "0";
			String strTotTime = "0";
			String strMaxAccel = "0";
			String strMaxDecel = "0";
			String strTotDisp = "0";
			
			String strAccTorque = "0";
			String strTotInertia = "0";
			String strThrustTorque = "0";
			String strLoadLossTorque = "0";
			String strTotalTorque = "0";

			String strContTotTorque = "0";
			
			float fltMaxVel = 0;
			float fltTotTime = 0;
			float fltMaxAccel = 0;
			float fltMaxDecel = 0;
			float fltTotDisp = 0;
			
			// Every layer reads the same segment, the one the selector reports as having maximum
			// torque.
			int intNosegmentWithMaxTorque = m_objSelector.SegmentNoWithMaxTorque;

			fltMaxVel = m_objAMP.MaxVelocity;
			fltTotTime = m_objAMP.TotalTime;
			fltMaxAccel = m_objAMP.MaxAccel;
			fltMaxDecel = m_objAMP.MaxDecel;
			fltTotDisp = m_objAMP.TotDisp;
			
			
			// Linear applications use entities 3, 5 and 1 for velocity, acceleration and distance;
			// rotary ones use 4, 6 and 2. These are the same entities setPageData uses for
			// m_strVelName, m_strAccName and m_strLengthName, and time uses 7 in both cases.
			if(m_strApplicationType.Equals("LINEAR"))
			{
				strMaxVel = GetFormattedString(convertToUserSelected(fltMaxVel, 3), 0);
				strTotTime = GetFormattedString(convertToUserSelected(fltTotTime, 7), 0);
				strMaxAccel = GetFormattedString(convertToUserSelected(fltMaxAccel, 5), 0);
				strMaxDecel = GetFormattedString(convertToUserSelected(fltMaxDecel, 5), 0);
				strTotDisp = GetFormattedString(convertToUserSelected(fltTotDisp, 1), 0);
			}
			else
			{
				strMaxVel = GetFormattedString(convertToUserSelected(fltMaxVel, 4), 0);
				strTotTime = GetFormattedString(convertToUserSelected(fltTotTime, 7), 0);
				strMaxAccel = GetFormattedString(convertToUserSelected(fltMaxAccel, 6), 0);
				strMaxDecel = GetFormattedString(convertToUserSelected(fltMaxDecel, 6), 0);
				strTotDisp = GetFormattedString(convertToUserSelected(fltTotDisp, 2), 0);
			}
			
			// Values are written unquoted, so the page receives them as JavaScript numbers.
			out_Renamed.println("var Layer5MaxVelVal  = " + strMaxVel + ";");
			out_Renamed.println("var Layer5TotTimeVal  = " + strTotTime + ";");
			out_Renamed.println("var Layer5MaxAccelVal = " + strMaxAccel + ";");
			out_Renamed.println("var Layer5MaxDecelVal  = " + strMaxDecel + ";");
			out_Renamed.println("var Layer5TotDispVal  = " + strTotDisp + ";");
			
			// Layer4 reads the actuator output for linear applications and the rotary load output
			// otherwise.
			Reflections objReflections = null;
			if(m_strApplicationType.Equals("LINEAR"))
				objReflections = m_objMechComp4.OutputReflections;
			else
				objReflections = (RotaryReflections) m_objRotaryLoad.OutputReflections;
			
			// Reflection indices 12, 7, 8, 16, 17 and 18 are the ones the XML log labels
			// accelerating torque, total inertia, thrust torque, load-loss torque, peak total
			// torque and RMS total torque for component reflections.
			strAccTorque = GetFormattedString(convertToUserSelected(objReflections.items(intNosegmentWithMaxTorque).getSIValue(12), 10), 0); 
			strTotInertia = GetFormattedString(convertToUserSelected(objReflections.items(intNosegmentWithMaxTorque).getSIValue(7), 11), 0); 
			strThrustTorque = GetFormattedString(convertToUserSelected(objReflections.items(intNosegmentWithMaxTorque).getSIValue(8), 10), 0); 
			strLoadLossTorque = GetFormattedString(convertToUserSelected(objReflections.items(intNosegmentWithMaxTorque).getSIValue(16), 10), 0); 
			strTotalTorque = GetFormattedString(convertToUserSelected(objReflections.items(intNosegmentWithMaxTorque).getSIValue(17), 10), 0); 
			strContTotTorque = GetFormattedString(convertToUserSelected(objReflections.items(intNosegmentWithMaxTorque).getSIValue(18), 10), 0); 

			out_Renamed.println("var Layer4AccTorqueVal  = " + strAccTorque + ";");
			out_Renamed.println("var Layer4TotInertiaVal  = " + strTotInertia + ";");
			out_Renamed.println("var Layer4ThrustTorqueVal = " + strThrustTorque  + ";");
			out_Renamed.println("var Layer4LoadLossTorqueVal  = " + strLoadLossTorque + ";");
			out_Renamed.println("var Layer4TotTorqueVal  = " + strTotalTorque + ";");

			// Reducer 2 sits between the actuator or load and reducer 1, so its values fill the
			// middle layer.
			if(m_objMechComp2!=null)
			{
				strAccTorque = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp2.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(12), 10), 0); 
				strTotInertia = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp2.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(7), 11), 0); 
				strThrustTorque = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp2.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(8), 10), 0); 
				strLoadLossTorque = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp2.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(16), 10), 0); 
				strTotalTorque = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp2.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(17), 10), 0); 
				strContTotTorque = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp2.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(18), 10), 0); 
			}
			
			out_Renamed.println("var Layer3AccTorqueVal  = " + strAccTorque + ";");
			out_Renamed.println("var Layer3TotInertiaVal  = " + strTotInertia + ";");
			out_Renamed.println("var Layer3ThrustTorqueVal =" + strThrustTorque  + ";");
			out_Renamed.println("var Layer3LoadLossTorqueVal  = " + strLoadLossTorque + ";");
			out_Renamed.println("var Layer3TotTorqueVal  = " + strTotalTorque + ";");


			// Reducer 1 is the last stage before the motor when present.
			if(m_objMechComp1 != null)
			{
				strAccTorque = GetFormattedString(convertToUserSelected( ((Reflections)m_objMechComp1.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(12), 10), 0); 
				strTotInertia = GetFormattedString(convertToUserSelected(((Reflections)m_objMechComp1.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(7), 11), 0); 
				strThrustTorque = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp1.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(8), 10), 0); 
				strLoadLossTorque = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp1.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(16), 10), 0); 
				strTotalTorque = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp1.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(17), 10), 0); 
				strContTotTorque = GetFormattedString(convertToUserSelected(((Reflections) m_objMechComp1.OutputReflections).items(intNosegmentWithMaxTorque).getSIValue(18), 10), 0); 
			}
			
			out_Renamed.println("var Layer2AccTorqueVal  = " + strAccTorque + ";");
			out_Renamed.println("var Layer2TotInertiaVal  = " + strTotInertia + ";");
			out_Renamed.println("var Layer2ThrustTorqueVal = " + strThrustTorque  + ";");
			out_Renamed.println("var Layer2LoadLossTorqueVal  = " + strLoadLossTorque + ";");
			out_Renamed.println("var Layer2TotTorqueVal  = " + strTotalTorque + ";");

			out_Renamed.println("// No Motor data taken from reflection at motor output shaft //");
			// The continuous no-motor requirement comes from the selector. The peak uses the last
			// total torque computed above: reducer 1 if present, else reducer 2, else Layer4.
			strContTotTorque =  GetFormattedString(convertToUserSelected(m_objSelector.PreMotorContTorque , 10), 0);
			
			out_Renamed.println("var NoMotor_PeakTorqueReq  = Math.abs("+ strTotalTorque + ");");
			out_Renamed.println("var NoMotor_CtsTorqueReq  = Math.abs("+ strContTotTorque + ");");
			
		}
		/// <summary>
		/// Writes the list-view script: sort state, the header torque values of one solution, the
		/// layer values, and one row per listed solution in arrSolutions. Rows are numbered
		/// consecutively from 0 in the order the selector returns them.
		/// </summary>
		public virtual void makeSolutionListScript()
		{
			// Falls back to the first solution so the header values below always have a source.
			if(m_objSystemSizingSol == null)
			{
				m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(0);
			}
			out_Renamed.println("<script language='javascript'>");
			
			// These names are assigned without var because SolutionList.js declares them.
			out_Renamed.println("// Variables initialized in SolutionList.js");
			
			out_Renamed.println("TorqueUnit = '" + m_strTorqueName + "';");
			out_Renamed.println("AngularVelUnit =  '" + m_strAngVelName + "';");

			out_Renamed.println("v_SortByField = "+ m_objSelector.CurrentSortField +";");
			out_Renamed.println("v_SortOrder =  "+ m_objSelector.CurrentSortOrder +";\n");

			out_Renamed.println("var InertiaUnit = '" + m_strInertiaName + "';");
			out_Renamed.println("var PeakTorqueReq = "+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.PeakPoint.YValue , 10), 0 )+";");
			out_Renamed.println("var PeakTorqueAvail = "+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.AvailablePeakPoint.YValue , 10), 0 )+";");
			out_Renamed.println("var CtsTorqueReq =  "+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.ContinuousPoint.YValue , 10), 0 )+";");
			out_Renamed.println("var CtsTorqueAvail =  "+ GetFormattedString( convertToUserSelected(m_objSystemSizingSol.AvailableContinuousPoint.YValue , 10), 0 )+";");

			paintLayers();


			out_Renamed.println("var v_listType =  " + m_intSolutionIndex + ";");
			// -1 is written as 0, so the page always has an index to open on.
			out_Renamed.println("var v_LastSelectedIdx =  " + ((m_intLastSelectedSolnIdx  == -1 ) ? "0" : m_intLastSelectedSolnIdx+"") + ";");
			
			// Only after the header has been written is the current solution re-resolved through
			// getCurrentSolution, using the normalised last-selected index.
			m_intLastSelectedSolnIdx = ((m_intLastSelectedSolnIdx == -1)?0:m_intLastSelectedSolnIdx);
			m_objSystemSizingSol = getCurrentSolution();
			
			out_Renamed.println("var arrSolutions =  new Array();");
			int intTotalSoln = m_objSelector.TotalSolutionCount;
			SystemSizingSolution objSol =null;
			
			int intIndex=0;
			int intSolPtr = 0;
			// In the valid list, solutions with status 2 are skipped, and intIndex counts only
			// written rows. With statuses 1, 2, 1 the rows are 0 and 1, taken from solutions 0 and
			// 2.
			for(intSolPtr=0;intSolPtr<intTotalSoln;intSolPtr++)
			{
				objSol = (SystemSizingSolution)m_objSelector.getSolution(intSolPtr);
				
				if(m_intSolutionIndex == SHOW_LIST_VALID && objSol.SelectedStatus==2)
					continue;
				
				
				// Product-set row: index, indexer part number, voltage, available peak, [required
				// peak, flag], available continuous, [required continuous, flag], [rated speed,
				// flag], status. Each flag is 1 when the check did not fail and 0 when it did.
				if(getAppLoadType()==PRODUCTSETLOAD)
				{
					out_Renamed.println("arrSolutions["+intIndex+"] = new Array("+
					                      
					                      intIndex+", '"+
					                      
					                      objSol.getParameter("ROTARY_INDEXER_PN").StringValue +"', '"+
					                      objSol.getParameter("SYS_VOLTAGE").StringValue +"', "+
					                      
					                      
					                      GetFormattedString(convertToUserSelected(objSol.AvailablePeakPoint.YValue , 10), 0)+", "+
					                      "new Array("+
					                      GetFormattedString(convertToUserSelected(objSol.PeakPoint.YValue , 10), 0)+", "+
					                      ((objSol.ParameterFailed.IndexOf("PEAKTORQUE") != -1 )?0:1)+"), "+
					                      
					                      GetFormattedString(convertToUserSelected(objSol.AvailableContinuousPoint.YValue , 10), 0)+", "+
					                      "new Array("+
					                      GetFormattedString(convertToUserSelected(objSol.ContinuousPoint.YValue , 10), 0)+", "+
					                      
					                      
					                      ((objSol.ParameterFailed.IndexOf("RMSTORQUE") != -1 )?0:1)+"), "+
					                      
					                      "new Array("+
					                      GetFormattedString(convertToUserSelected(objSol.getSIValue("RATED_SPEED") , 4), 0)+", "+
					                      
					                      
					                      ((objSol.ParameterFailed.IndexOf("SPEED") != -1 )?0:1)+"), "+
					                      
					                      objSol.SelectedStatus+");");
					intIndex++;
				}	
				else
				{
					// Sizing row: index, motor, drive and voltage, the same torque and speed
					// groups, then [inertia ratio as a string, flag] and the status.
					out_Renamed.println("arrSolutions["+intIndex+"] = new Array("+
					                      
					                      intIndex+", '"+
					                      
					                      objSol.getParameter("MOTORMODEL").StringValue +"', '"+
					                      objSol.getParameter("DRIVEMODEL").StringValue+"', '"+
					                      objSol.getParameter("SYS_VOLTAGE").StringValue +"', "+


					                      GetFormattedString(convertToUserSelected(objSol.AvailablePeakPoint.YValue , 10), 0)+", "+
					                      "new Array("+
					                      GetFormattedString(convertToUserSelected(objSol.PeakPoint.YValue , 10), 0)+", "+
					                      ((objSol.ParameterFailed.IndexOf("PEAKTORQUE") != -1 )?0:1)+"), "+

					                      GetFormattedString(convertToUserSelected(objSol.AvailableContinuousPoint.YValue , 10), 0)+", "+
					                      "new Array("+
					                      GetFormattedString(convertToUserSelected(objSol.ContinuousPoint.YValue , 10), 0)+", "+
					                      
					                      
					                      ((objSol.ParameterFailed.IndexOf("RMSTORQUE") != -1 )?0:1)+"), "+

					                      "new Array("+
					                      GetFormattedString(convertToUserSelected(objSol.getSIValue("RATED_SPEED") , 4), 0)+", "+
					                      
					                      
					                      ((objSol.ParameterFailed.IndexOf("SPEED") != -1 )?0:1)+"), "+
					                      
					                      
					                      "new Array('"+GetFormattedString(objSol.InertiaRatio, 0)+"', "+
					                      (objSol.ParameterFailed.IndexOf("INERTIA") != -1 ? 0 : 1)+"), "+
					                      objSol.SelectedStatus+");");
					intIndex++;
				}	
				
			}
			out_Renamed.println("</script>");
		}
		/// <summary>
		/// Error shows the no-solution template and forgets the current and last-selected solution.
		/// Either list sentinel copies the list template. Otherwise a template is chosen by profile
		/// domain and the graph script is added.
		/// </summary>
		public override void generateBody()
		{
			if(m_intStatus == STATUS_ERROR)
			{
				m_intLastSelectedSolnIdx = -1;
				m_objSystemSizingSol = null;
				generateNoDataMessage();
				return;
			}
			else if(m_intSolutionIndex == SHOW_LIST_ALL || m_intSolutionIndex == SHOW_LIST_VALID)
			{
				smf = new SMFileReader( getFolderPath() + "SolutionList.htm");
				out_Renamed.println( smf.FileString );
				return;
			}
			
			
			String strprofileType="";
			
			strprofileType = m_objAMP.ProfileDomainType;
			// Only the "CAMPROFILE" domain uses ResultsPage.htm; every other domain uses the
			// velocity-profile template.
			if( strprofileType.Equals("CAMPROFILE")==true)
				smf = new SMFileReader( getFolderPath()+"ResultsPage.htm");
			else
				smf = new SMFileReader( getFolderPath()+"ResultsPage_ForVelProfile.htm");
			
			
			out_Renamed.println( smf.FileString );
			
			generateGraphScript();
		}
		
		/// <summary>
		/// Renders the torque-speed image for the current solution, then defines DrawGraph_result.
		/// The body tag's onLoad calls it in the detail view to insert the image.
		/// </summary>
		protected virtual void generateGraphScript()
		{
			out_Renamed.println("<Script language='javascript'>");
			
			generateTSImage(m_objSystemSizingSol );
			String strImageGenerateScript="";
			strImageGenerateScript += "function DrawGraph_result()\n";
			strImageGenerateScript += "{\n";
			// The C# literal yields images\\generatedTS_print.gif in the script. The JavaScript
			// string then holds a single backslash, so the img tag points at
			// images\generatedTS_print.gif.
			strImageGenerateScript += "document.getElementById('TS_CURVE').innerHTML = '<img src=\"images\\\\generatedTS_print.gif\" />'; \n";
			strImageGenerateScript += "}\n";
			
			out_Renamed.println(strImageGenerateScript);
			
			out_Renamed.println("</script>");
		}
		
		/// <summary>
		/// The tab bar always comes from the "template" folder, whatever the load type.
		/// </summary>
		public override void  generateTabBar()
		{
			smf = new SMFileReader(PresentationPath+"\\SystemSizing\\template\\ResultsTabBar.htm");
			out_Renamed.println( smf.FileString );
		}
		
		/// <summary>
		/// Only a page with OK status gets an onLoad handler. The list view opens the page holding
		/// the last-selected row: index 23 with 10 rows per page gives floor(2.3)+1 = page 3. The
		/// detail view draws the graph.
		/// </summary>
		public override void generateBodyTag()
		{
			if(m_intStatus == STATUS_OK)
			{
				if(m_intSolutionIndex == SHOW_LIST_ALL || m_intSolutionIndex == SHOW_LIST_VALID)
				{
					out_Renamed.println("<body bgcolor='#FFFFFF' text='#000000' topmargin='0' leftmargin='0' onLoad='createSolnList( Math.floor(v_LastSelectedIdx/v_solutionsInSinglePage)+1 )';MM_preloadImages('images/siz_systemcia.gif','images/siz_loadcia.gif','images/siz_motioncia.gif','images/siz_reductioncia.gif') marginwidth=0 marginheight=0>");
				}
				else
				{
					out_Renamed.println("<body bgcolor=#FFFFFF text=#000000 topmargin=0 leftmargin=0 onLoad=DrawGraph_result();MM_preloadImages('images/siz_systemcia.gif','images/siz_loadcia.gif','images/siz_motioncia.gif','images/siz_reductioncia.gif') marginwidth=0 marginheight=0>");
				}
			}
			else
				out_Renamed.println("<body bgcolor=#FFFFFF text=#000000 topmargin=0 leftmargin=0 MM_preloadImages('images/siz_systemcia.gif','images/siz_loadcia.gif','images/siz_motioncia.gif','images/siz_reductioncia.gif') marginwidth=0 marginheight=0>");
		}
		/// <summary>
		/// The hint must be written before the template, so the template's script can read
		/// v_InvalidDataHint.
		/// </summary>
		public virtual void generateNoDataMessage()
		{
			out_Renamed.println("<Script language='Javascript'>");
			out_Renamed.println("v_InvalidDataHint = '" + m_strInvalidDataLocation + "';");
			out_Renamed.println("</Script>");
			
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\ResultsPage_NoSolution.htm");
			out_Renamed.println( smf.FileString );
		}


		// set the page data 
		public override void setPageData(String strPref)
		{
			// Rebuilds all results from a preference string. It loads the profile, then the load
			// and actuator, then reducer 2 and reducer 1, chaining reflections. Then it computes
			// solutions, picks the view and index and loads unit names. Any exception sets
			// STATUS_ERROR and keeps the exception, and uninitializePage always runs in finally.
			m_errHold=null;
			m_oldstrPref = strPref;
			SizingStringFactory objSizingStringFactory = null;
			LinearReflections linRefl = null;
			RotaryReflections referenceRotReflection = null;
			
			// Status starts OK; the outer catch is the only place it is changed to ERROR.
			m_intStatus = STATUS_OK;
			
			m_strPreferences = strPref;
			sellaro.webcd.CmpFileOutputWriter foWriter=null;
			m_objAMP = null;
			
			
			try
			{
				// The debug log is opened before anything is loaded, so generateXML can later
				// write all inputs into it.
				if(m_bStatus)
				{
					foWriter =new sellaro.webcd.CmpFileOutputWriter("C:\\log\\log.xml");
					foWriter.openFile();
				}
				// The factory parses the preference string once; every load below passes location
				// 1 to it.
				objSizingStringFactory = new SizingStringFactory(m_strPreferences ,"");
				m_objPreferences = new accessories.MSPreferences();
				m_objPreferences = (accessories.MSPreferences)objSizingStringFactory.loadPreferences(1);
				
				strAppName = m_objPreferences.getParameter("APPLICATION_NAME").StringValue;
				
				String strCommonDir = m_objPreferences.getParameter("PROFILE_TYPE").StringValue;
				
				
				// Load Profile
				try 
				{
					// Each stage rethrows after recording its name, so the outer catch still sets
					// ERROR while the no-data page can tell which stage failed.
					m_objAMP =  (motionProfile.AdvancedMotionProfile)objSizingStringFactory.loadGroupProfile(1 /* location */);
					m_objProfile = m_objAMP;
				}
				catch(Exception e)
				{
					m_strInvalidDataLocation="profile";
					throw e;
				}

				//Load Load
				m_strApplicationType = m_objPreferences.getParameter("APPLICATION_TYPE").StringValue;
				try 
				{
					// Linear chain: the load computes its reflections from the profile, the
					// actuator takes them as input, and the actuator's rotary output becomes the
					// reference for the next stage. An invalid actuator raises
					// ArgumentOutOfRangeException, which is reported as "load".
					if(m_strApplicationType.Equals("LINEAR"))
					{
						m_objLoad = (LinearLoad) objSizingStringFactory.loadLoadComponent(1 /* location */);
						m_objLoad.MotionProfile = (sellaro.motionprofile.MotionProfile)m_objAMP;
						m_objLoad.computeReflections();
						linRefl = (LinearReflections)m_objLoad.OutputReflections;
						
						m_objMechComp4 = objSizingStringFactory.loadMechanicalComponent(1,4);
						m_objMechComp4.InputReflections = linRefl;
						
						if(!m_objMechComp4.Valid)
							throw new ArgumentOutOfRangeException();
						
						m_objMechComp4.computeReflections();
					
						RotaryReflections referenceReflection = m_objMechComp4.OutputReflections;
						referenceRotReflection = referenceReflection;
					}
					else
					{
						// A rotary load's own output is the reference, so no actuator is loaded.
						m_objRotaryLoad = (RotaryLoad) objSizingStringFactory.loadLoadComponent(1 /* location */);
						m_objRotaryLoad.MotionProfile = (sellaro.motionprofile.MotionProfile)m_objAMP;
						m_objRotaryLoad.computeReflections();
						referenceRotReflection = (RotaryReflections)m_objRotaryLoad.OutputReflections;
					}
				}
				catch(Exception e)
				{
					m_strInvalidDataLocation="load";
					throw e;
				}
				
				
				//Load Reducer2
				try
				{
					// getcomp only decides whether a reducer is present. The object it returns is
					// replaced by the one the factory loads for slot 2, and a null result leaves
					// the field null so later code skips this reducer.
					if((m_objMechComp2 = getcomp(m_objPreferences.getParameter("REDUCER2_TYPE").StringValue,m_objPreferences.getParameter("REDUCER2_ENTRYTYPE").StringValue) )!=null)
					{
						m_objMechComp2 = objSizingStringFactory.loadMechanicalComponent(1,2);

						m_objMechComp2.InputReflections = referenceRotReflection;

						if(!m_objMechComp2.Valid)
							throw new ArgumentOutOfRangeException();

						// Each reducer takes the current reference as input, and its output
						// becomes the new reference. Reducer 2 therefore has to run before reducer
						// 1.
						m_objMechComp2.computeReflections();
						RotaryReflections referenceReflection = m_objMechComp2.OutputReflections;
						referenceRotReflection = referenceReflection;
					}

					if((m_objMechComp1 = getcomp(m_objPreferences.getParameter("REDUCER1_TYPE").StringValue,m_objPreferences.getParameter("REDUCER1_ENTRYTYPE").StringValue) )!=null)
					{
						m_objMechComp1 = objSizingStringFactory.loadMechanicalComponent(1,1);

						m_objMechComp1.InputReflections = referenceRotReflection; 
						if(!m_objMechComp1.Valid)
							throw new ArgumentOutOfRangeException();
						
						m_objMechComp1.computeReflections();
						RotaryReflections referenceReflection = m_objMechComp1.OutputReflections;
						referenceRotReflection = referenceReflection;
					}

				}
				catch(Exception e)
				{
					m_strInvalidDataLocation="reducer";
					throw e;
				}
				
				// The final reference, at the motor side of the chain, goes to the shunt
				// calculator, to PowerSizing and to the selector. All of them see the same
				// reflections.
				m_objShuntCalc.setm_objRotReflection( referenceRotReflection );
				m_objShuntCalc.setm_objAppPreferences(m_objPreferences);
				
				PowerSizing.setm_objRotReflection( referenceRotReflection );
				PowerSizing.setm_objAppPreferences(m_objPreferences);
				
				
				// Reflections are set before initializeResources and the preference string after
				// it. closeResources in uninitializePage ends this session.
				m_objSelector.Reflections = referenceRotReflection;
				m_objSelector.initializeResources();
				m_objSelector.ApplicationPreferences = m_strPreferences;
				if(m_bStatus)
				{
					generateXML(foWriter);
					m_objSelector.XMLOutputter = foWriter;
				}
				
				m_objSelector.DebugStatus = m_bStatus;
				bool bnofilterdata = false;
				try
				{
					// Any exception from the computation is reported as "NODATA".
					if(m_objSelector.ComputeSolutions()==0)
					{
						bnofilterdata=true;
					}
				}
				catch(Exception e)
				{
					m_strInvalidDataLocation="NODATA";
					throw e;
				}
				
				// Always start with Selected Solution
				m_intLastSelectedSolnIdx = -1;
				// The stored view mode is a float cast to int: -111.0 gives SHOW_LIST_VALID. The
				// preferred motor/drive/voltage lookup may then move the index.
				m_intSolutionIndex = (int)m_objPreferences.getParameter("RESULTS_VIEWMODE").FloatValue;			
				lookupSolutionIndexForSelectedMotorAmpVoltCombination();
				// Passing the current index makes setPageParameters either record it as last
				// selected (detail view) or set SOLUTION_STATE to the list type. No remapping
				// happens, because both values compare equal.
				setPageParameters(m_intSolutionIndex);
				
				if(m_bStatus)
				{
					// Closes the <ALL> element that generateXML opened. Anything the selector
					// wrote through XMLOutputter sits inside it.
					foWriter.println("</ALL>");
					foWriter.closeFile();
					foWriter=null;
				}
				//Unit Setting String
				
				m_objEntity.loadData(11);
				m_strInertiaName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(11), 11).UnitName;
					
				m_objEntity.loadData(10);
				m_strTorqueName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(10),10).UnitName;
				
				m_objEntity.loadData(7);
				m_strTimeName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(7), 7).UnitName;
				
				m_objEntity.loadData(4);
				m_strAngVelName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(4), 4).UnitName;
				
				m_objEntity.loadData(9);
				m_strThrustName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(9), 9).UnitName;
				
				m_objEntity.loadData(8);
				m_strLoadName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(8), 8).UnitName;
				
				// Acceleration, length and velocity names depend on the application type. This
				// matches the entity choices in paintLayers.
				if(m_strApplicationType.Equals("LINEAR"))
				{
					m_objEntity.loadData(5);
					m_strAccName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(5),5).UnitName;
					
					m_objEntity.loadData(1);
					m_strLengthName =  m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(1), 1).UnitName;
					
					m_objEntity.loadData(3);
					m_strVelName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(3 ),3).UnitName;
				}
				else
				{
					m_objEntity.loadData(6);
					m_strAccName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(6),6).UnitName;
					
					m_objEntity.loadData(2);
					m_strLengthName =  m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(2), 2).UnitName;
					
					m_objEntity.loadData(4);
					m_strVelName = m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(4 ),4).UnitName;
				}
				
				try
				{
					// A failure here is printed into the page output and does not change the
					// status.
					strReducer1 = strTempReducer1=m_objPreferences.getParameter("REDUCER1_TYPE").StringValue;
					strReducer2 = strTempReducer2=m_objPreferences.getParameter("REDUCER2_TYPE").StringValue;
					strLoad = strTempLoad=m_objPreferences.getParameter("LOAD_TYPE").StringValue;
				}
				catch(Exception e1)
				{
					out_Renamed.println("ResultsPage.setpageData() Error Reading pref object:" + e1.Message);
				}
				
			}   
			catch(Exception e)
			{
				// Every failure in the steps above ends here, including rethrown stage errors. The
				// exception is kept in m_errHold.
				m_errHold=e;
				m_intStatus=STATUS_ERROR;
				
			}
			finally
			{
				// Runs on success and on error, so selector resources are never left open after
				// this call.
				uninitializePage();
			}
		}
		/// <summary>
		/// Maps a reducer type and entry type to a component. "NONE" is checked first and gives
		/// null, even with a "SIMPLE" entry type. "USERGEARBOX" or a "SIMPLE" entry gives a user
		/// gearbox. Any unrecognised type also gives null, so that reducer is treated as absent.
		/// </summary>
		private MechanicalComponent getcomp(String strComp,String strReducerEntryType)
		{
			MechanicalComponent m_objMechComp=null;
			
			if(strComp.Equals("NONE"))
				m_objMechComp=null;
			else if(strComp.Equals("USERGEARBOX") || strReducerEntryType.Equals("SIMPLE"))
				m_objMechComp = new quavavia.mechanicalcomponent.MSUserDefinedGearBox();
			else if(strComp.Equals("SPURGEAR"))
				m_objMechComp = new quavavia.mechanicalcomponent.MSSpurGear();
			else if(strComp.Equals("CHAINSPROCKET"))
				m_objMechComp = new quavavia.mechanicalcomponent.MSChainSprocket_Red();
			else if(strComp.Equals("BELTPULLEY"))
				m_objMechComp = new quavavia.mechanicalcomponent.MSBeltPulley();
			
			return m_objMechComp;
		}
		
		/// <summary>
		/// Called from setPageData's finally; closes what initializeResources opened.
		/// </summary>
		public override void uninitializePage()
		{
			// Close Selector
			m_objSelector.closeResources();
		}
		
		/// <summary>
		/// Writes the debug trace: profile segments, load input and output reflections, actuator,
		/// reducers and preferences. It opens &lt;ALL&gt; and leaves it open, and setPageData
		/// closes it after the selector has written its part.
		/// </summary>
		private void generateXML(sellaro.webcd.CmpFileOutputWriter m_objfoWriter)
		{
			
			m_objfoWriter.println("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
			m_objfoWriter.println("<?xml-stylesheet href=\"log.xsl\" type=\"text/xsl\"?>");
			m_objfoWriter.println("<ALL>");

			
			m_objfoWriter.println("<MOTIONPROFILE value=\""+ m_objProfile.Count +"\">");
			// Profile segments are numbered from 1, whereas reflection items below are read from
			// index 0 (i-1).
			for(int i=1;i<=m_objProfile.Count;i++)
			{
				m_objfoWriter.println("<MOTIONSEGMENT>");
				
				m_objfoWriter.println("<PARM name=\"INITIAL_VELOCITY\">");
				m_objfoWriter.println("<VALUE>" +  m_objProfile.getSegment(i).getSIValue("INITIAL_VELOCITY") +"</VALUE>");
				m_objfoWriter.println("</PARM>");
				
				m_objfoWriter.println("<PARM name=\"FINAL_VELOCITY\">");
				m_objfoWriter.println("<VALUE>" +  m_objProfile.getSegment(i).getSIValue("FINAL_VELOCITY") +"</VALUE>");
				m_objfoWriter.println("</PARM>");
				
				m_objfoWriter.println("<PARM name=\"ACCELERATION\">");
				m_objfoWriter.println("<VALUE>" +  m_objProfile.getSegment(i).getSIValue("ACCELERATION") +"</VALUE>");
				m_objfoWriter.println("</PARM>");
				
				
				m_objfoWriter.println("<PARM name=\"DISPLACEMENT\">");
				m_objfoWriter.println("<VALUE>" +  m_objProfile.getSegment(i).getSIValue("DISPLACEMENT") +"</VALUE>");
				m_objfoWriter.println("</PARM>");
				
				
				m_objfoWriter.println("<PARM name=\"TIME\">");
				m_objfoWriter.println("<VALUE>" +  m_objProfile.getSegment(i).getSIValue("TIME") +"</VALUE>");
				m_objfoWriter.println("</PARM>");
				
				
				
				m_objfoWriter.println("</MOTIONSEGMENT>");
			}
			m_objfoWriter.println("</MOTIONPROFILE>");
			
			
			// The linear and rotary branches read different load objects, matching the chain
			// setPageData built.
			if(m_strApplicationType.Equals("LINEAR"))
			{
				m_objfoWriter.println("<LOADINPUT>");	
				
				m_objfoWriter.println("<LINEARLOAD>");
				m_objfoWriter.println("<PARM name=\"LOAD\">");
				m_objfoWriter.println("<VALUE>" +  ((LinearLoad)m_objLoad).LoadParameters.SILoad +"</VALUE>");
				m_objfoWriter.println("</PARM>");
				
				m_objfoWriter.println("<PARM name=\"THRUST\">");
				m_objfoWriter.println("<VALUE>" +  ((LinearLoad)m_objLoad).LoadParameters.SIThrust +"</VALUE>");
				m_objfoWriter.println("</PARM>");
				m_objfoWriter.println("</LINEARLOAD>");
				m_objfoWriter.println("</LOADINPUT>");	

				
				//Linear Reflection
				m_objfoWriter.println("<LOADOUTPUT type=\"LINEAR\">");
				
				for(int i=1;i<=m_objLoad.OutputReflections.Count;i++)
				{
					
					m_objfoWriter.println("<LINEARREFLECTION>");
					
					m_objfoWriter.println("<PARM name=\"INITIAL_VELOCITY\">");
					m_objfoWriter.println("<VALUE>"+((LinearReflections)m_objLoad.OutputReflections).items(i-1).getSIValue(1)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"FINAL_VELOCITY\">");
					m_objfoWriter.println("<VALUE>"+((LinearReflections)m_objLoad.OutputReflections).items(i-1).getSIValue(2)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATION\">");
					m_objfoWriter.println("<VALUE>"+((LinearReflections)m_objLoad.OutputReflections).items(i-1).getSIValue(3)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"TIME\">");
					m_objfoWriter.println("<VALUE>"+((LinearReflections)m_objLoad.OutputReflections).items(i-1).getSIValue(4)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"DISPLACEMENT\">");
					m_objfoWriter.println("<VALUE>"+((LinearReflections)m_objLoad.OutputReflections).items(i-1).getSIValue(5)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"AVERAGE_VELOCITY\">");
					m_objfoWriter.println("<VALUE>"+((LinearReflections)m_objLoad.OutputReflections).items(i-1).getSIValue(6)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"TOTALMASS\">");
					m_objfoWriter.println("<VALUE>"+((LinearReflections)m_objLoad.OutputReflections).items(i-1).getSIValue(7)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"TOTALTHRUST\">");
					m_objfoWriter.println("<VALUE>"+((LinearReflections)m_objLoad.OutputReflections).items(i-1).getSIValue(8)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("</LINEARREFLECTION>");
				}
				m_objfoWriter.println("</LOADOUTPUT>");
				
				//Actuator here 
				
				m_objfoWriter.println("<ACTUATOR>");
				
				String strcomponent = "";
				// The component is named by its runtime type. Any other type leaves the name
				// attribute empty.
				if(m_objMechComp4.GetType().FullName.Equals("sellaro.mechanicalcomponent.VelledexLeadScrew"))
					strcomponent="LEADSCREW";
				else if(m_objMechComp4.GetType().FullName.Equals("sellaro.mechanicalcomponent.RackPinion"))
					strcomponent="RACKPINION";
				else if(m_objMechComp4.GetType().FullName.Equals("sellaro.mechanicalcomponent.Conveyor"))
					strcomponent="CONVEYOR";
				else if(m_objMechComp4.GetType().FullName.Equals("sellaro.mechanicalcomponent.FeedRoll"))
					strcomponent="FEEDROLL";
				
				
				m_objfoWriter.println("<COMPONENT name=\""+strcomponent+"\">");

				// Actuator rows use reflection indices 1–8 and 10–18 under the labels shown; index
				// 9 is not written.
				for(int i=1;i<=m_objMechComp4.OutputReflections.Count;i++)
				{
					
					m_objfoWriter.println("<ROTARYREFLECTION>");
					
					m_objfoWriter.println("<PARM name=\"INITIAL_VELOCITY\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(1)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"FINAL_VELOCITY\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(2)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATION\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(3)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"TIME\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(4)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"DISPLACEMENT\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(5)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"AVERAGE_VELOCITY\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(6)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"TOTALINERTIA\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(7)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"THRUSTTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(8)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"GRAVITATIONALTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(10)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"FRICTIONALTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(11)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATIONTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(12)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"PEAKACCELERATIONTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(13)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"RMSACCELERATIONTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(14)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATIONLOSSTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(15)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"LOADLOSSTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(16)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"PEAKTOTALTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(17)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"RMSTOTALTORQUE\">");
					m_objfoWriter.println("<VALUE>"+m_objMechComp4.OutputReflections.items(i-1).getSIValue(18)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("</ROTARYREFLECTION>");
				}
				
				m_objfoWriter.println("</COMPONENT>");
				m_objfoWriter.println("</ACTUATOR>");
			}
			else
			{
				// Rotary load rows use indices 1–17 in sequence, so the labels map to different
				// indices than for the actuator and reducers.
				m_objfoWriter.println("<LOADINPUT>");	
				
				m_objfoWriter.println("<ROTARYLOAD>");
				m_objfoWriter.println("<PARM name=\"INERTIA\">");
				m_objfoWriter.println("<VALUE>"+m_objRotaryLoad.getLoadParameters().SIInertia+"</VALUE>");
				m_objfoWriter.println("</PARM>");
				
				m_objfoWriter.println("<PARM name=\"TORQUE\">");
				m_objfoWriter.println("<VALUE>"+m_objRotaryLoad.getLoadParameters().SITorque+"</VALUE>");
				m_objfoWriter.println("</PARM>");
				
				m_objfoWriter.println("</ROTARYLOAD>");
				m_objfoWriter.println("</LOADINPUT>");	



				m_objfoWriter.println("<LOADOUTPUT type=\"ROTARY\">");
				
				for(int i=1;i<=m_objRotaryLoad.OutputReflections.Count;i++)
				{
					m_objfoWriter.println("<ROTARYREFLECTION>");
					
					m_objfoWriter.println("<PARM name=\"INITIAL_VELOCITY\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(1)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"FINAL_VELOCITY\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(2)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATION\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(3)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"TIME\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(4)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"DISPLACEMENT\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(5)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"AVERAGE_VELOCITY\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(6)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"TOTALINERTIA\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(7)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"THRUSTTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(8)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"GRAVITATIONALTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(9)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"FRICTIONALTORQUE\">");

					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(10)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATIONTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(11)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"PEAKACCELERATIONTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(12)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"RMSACCELERATIONTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(13)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATIONLOSSTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(14)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"LOADLOSSTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(15)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"PEAKTOTALTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(16)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"RMSTOTALTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+((RotaryReflections)m_objRotaryLoad.OutputReflections).items(i-1).getSIValue(17)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("</ROTARYREFLECTION>");
				}
				
				m_objfoWriter.println("</LOADOUTPUT>");
			}
			
			// Rot Reflection
			m_objfoWriter.println("<REDUCERS>");
			
			// strReducer is shared by both reducer blocks. If reducer 1 matches none of its names
			// it keeps the name set for reducer 2, or empty.
			String strReducer="";
			if(m_objMechComp2!=null)
			{
				m_objfoWriter.println("<REDUCER>");
				if(m_objMechComp2.GetType().FullName.Equals("sellaro.mechanicalcomponent.BeltPulley"))
					strReducer="BELTPULLEY";
				else if(m_objMechComp2.GetType().FullName.Equals("sellaro.mechanicalcomponent.ChainSprocket"))
					strReducer="CHAINSPROCKET";
				else if(m_objMechComp2.GetType().FullName.Equals("sellaro.mechanicalcomponent.VelledexGearbox"))
					strReducer="VELLEDEXGEARBOX";
				else if(m_objMechComp2.GetType().FullName.Equals("sellaro.mechanicalcomponent.UserDefinedGearBox"))
					strReducer="USERDEFINEDGEARBOX";
				
				m_objfoWriter.println("<COMPONENT name=\""+strReducer+"\">");
				
				// Reducer rows use the same index-to-label mapping as the actuator rows.
				int count = m_objMechComp2.OutputReflections.Count;
				
				for(int i=1;i<=count;i++)
				{
					
					m_objfoWriter.println("<ROTARYREFLECTION>");
					
					m_objfoWriter.println("<PARM name=\"INITIAL_VELOCITY\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(1)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"FINAL_VELOCITY\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(2)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATION\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(3)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"TIME\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(4)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"DISPLACEMENT\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(5)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"AVERAGE_VELOCITY\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(6)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"TOTALINERTIA\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(7)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"THRUSTTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(8)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"GRAVITATIONALTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(10)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"FRICTIONALTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(11)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATIONTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(12)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"PEAKACCELERATIONTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(13)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"RMSACCELERATIONTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(14)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"ACCELERATIONLOSSTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(15)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"LOADLOSSTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(16)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"PEAKTOTALTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(17)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"RMSTOTALTORQUE\">");
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp2.OutputReflections.items(i-1).getSIValue(18)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("</ROTARYREFLECTION>");
				}
				
				
				m_objfoWriter.println("</COMPONENT>");
				m_objfoWriter.println("</REDUCER>");
			}
			
			if(m_objMechComp1!=null)
			{
				// Reducer 1 also recognises SpurGear, which the reducer 2 block does not list.
				m_objfoWriter.println("<REDUCER>");
				if(m_objMechComp1.GetType().FullName.Equals("sellaro.mechanicalcomponent.BeltPulley"))
					strReducer="BELTPULLEY";
				else if(m_objMechComp1.GetType().FullName.Equals("sellaro.mechanicalcomponent.ChainSprocket"))
					strReducer="CHAINSPROCKET";
				else if(m_objMechComp1.GetType().FullName.Equals("sellaro.mechanicalcomponent.VelledexGearbox"))
					strReducer="VELLEDEXGEARBOX";
				else if(m_objMechComp1.GetType().FullName.Equals("sellaro.mechanicalcomponent.UserDefinedGearBox"))
					strReducer="USERDEFINEDGEARBOX";
				else if(m_objMechComp1.GetType().FullName.Equals("sellaro.mechanicalcomponent.SpurGear"))
					strReducer="SPURGEAR";
				
				m_objfoWriter.println("<COMPONENT name=\""+strReducer+"\">");
				
				int count = m_objMechComp1.OutputReflections.Count;
				
				for(int i=1;i<=count;i++)
				{					
					m_objfoWriter.println("<ROTARYREFLECTION>");					
					
					m_objfoWriter.println("<PARM name=\"INITIAL_VELOCITY\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(1)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"FINAL_VELOCITY\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(2)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"ACCELERATION\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(3)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"TIME\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(4)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"DISPLACEMENT\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(5)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"AVERAGE_VELOCITY\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(6)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"TOTALINERTIA\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(7)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"THRUSTTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(8)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("<PARM name=\"GRAVITATIONALTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(10)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"FRICTIONALTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(11)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"ACCELERATIONTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(12)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"PEAKACCELERATIONTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(13)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"RMSACCELERATIONTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(14)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"ACCELERATIONLOSSTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(15)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"LOADLOSSTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(16)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"PEAKTOTALTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(17)+"</VALUE>");
					m_objfoWriter.println("</PARM>");					
					
					m_objfoWriter.println("<PARM name=\"RMSTOTALTORQUE\">");					
					
					m_objfoWriter.println("<VALUE>"+m_objMechComp1.OutputReflections.items(i-1).getSIValue(18)+"</VALUE>");
					m_objfoWriter.println("</PARM>");
					
					m_objfoWriter.println("</ROTARYREFLECTION>");
				}				
				
				m_objfoWriter.println("</COMPONENT>");
				m_objfoWriter.println("</REDUCER>");
				
			}
			
			m_objfoWriter.println("</REDUCERS>");
			
			// Echoes the selection preferences so the trace shows which limits and filters
			// produced the solutions.
			m_objfoWriter.println("<PREFERENCES>");
			m_objfoWriter.println("<PREF name=\"APPLICATIONTYPE\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("APPLICATION_TYPE").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");
			
			m_objfoWriter.println("<PREF name=\"SELECTIONTYPE\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("SELECTION_TYPE").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");	
			
			m_objfoWriter.println("<PREF name=\"VOLTAGE\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("VOLTAGE").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");

			m_objfoWriter.println("<PREF name=\"MOTORTYPE\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("MOTOR_TYPE").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");
			
			m_objfoWriter.println("<PREF name=\"MOTORFILTER\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("MOTOR_FILTER").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");
			
			
			
			m_objfoWriter.println("<PREF name=\"DRIVEFILTER\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("DRIVE_FILTER").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");
			
			m_objfoWriter.println("<PREF name=\"SAFEMARGINPEAKTORQUE\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("SAFEMARG_PEAK_TORQUE").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");


			m_objfoWriter.println("<PREF name=\"SAFEMARGINCONTTORQUE\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("SAFEMARG_CONT_TORQUE").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");
			
			m_objfoWriter.println("<PREF name=\"SAFEMARGINSPEED\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("SAFEMARG_SPEED").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");
			

			m_objfoWriter.println("<PREF name=\"SAFEMARGININERTIARATIO\">");
			m_objfoWriter.println("<VALUE>" + m_objPreferences.getParameter("SAFEMARG_RATIO").StringValue +"</VALUE>");
			m_objfoWriter.println("</PREF>");			
			
			m_objfoWriter.println("</PREFERENCES>");

		}
		// added for unit conversions
		protected virtual float convertToUserSelected(float fltVal , int intEntityID)
		{
			// Converts an SI value to the default unit of the given entity. A new converter is
			// created on every call.
			sellaro.units.UnitConverter myUnitConverter = new sellaro.units.UnitConverter();
			float fltReturnVal=0;
			fltReturnVal = myUnitConverter.ConvertFromSI(fltVal ,intEntityID ,sellaro.units.UnitSelection.getDefaultUnitID(intEntityID) );
			return fltReturnVal;
		}
		
		
		/// <summary>
		/// intFlag has no effect. "g4" keeps four significant digits: 1234.567 → "1235",
		/// 0.000123456 → "0.0001235", 12345678 → "1.235E+07". Formatting follows the current
		/// culture.
		/// </summary>
		public virtual String GetFormattedString(float fltValue, int intFlag)
		{
			String strReturnValue="";
			strReturnValue = fltValue.ToString("g4");
			return strReturnValue;
		}
		
		/**
		* This method can be used before any page is drawn .
		* It will parse the values passed before rendering a particular solution
		* or the list page.
		**/
		public virtual void setPageParameters(int intNumber)
		{
			// When leaving a detail view, its index is remembered as the last selected. When
			// already in a list, the old value is kept.
			m_intLastSelectedSolnIdx = (!((m_intSolutionIndex ==SHOW_LIST_VALID) || (m_intSolutionIndex == SHOW_LIST_ALL) )? m_intSolutionIndex:m_intLastSelectedSolnIdx);
			
			if( (intNumber == SHOW_LIST_VALID) || (intNumber == SHOW_LIST_ALL) )
			{
				// Switching from all to valid converts the remembered full-list position into a
				// selected-list position, and switching from valid to all converts it back. The
				// state then follows the new list type.
				if((m_intSolutionIndex == SHOW_LIST_ALL) && (intNumber == SHOW_LIST_VALID) && (m_objSelector.SelectedSolutionCount > 0))
				{
					m_intLastSelectedSolnIdx =  m_objSelector.getSelectedSolutionIndexForAllSolutionIndex( m_intLastSelectedSolnIdx );
				}
				else if((m_intSolutionIndex == SHOW_LIST_VALID) && (intNumber == SHOW_LIST_ALL))
				{
					m_intLastSelectedSolnIdx =  m_objSelector.getSelectedSolutionIndexMapping( m_intLastSelectedSolnIdx );
				}
				
				SOLUTION_STATE=intNumber;
			}
			// The new value is stored last, because the conversions above compare it with the old
			// one.
			m_intSolutionIndex = intNumber;
		}
		
		public virtual String getCurrentMotorName()
		{
			// Returns an empty string when no solution is current, for example after an error.
			if(m_objSystemSizingSol==null)
				return "";
			return m_objSystemSizingSol.getParameter("MOTORMODEL").StringValue;
		}
		
		public virtual String getCurrentDriveName()
		{
			if(m_objSystemSizingSol==null)
				return "";
			return m_objSystemSizingSol.getParameter("DRIVEMODEL").StringValue;
		}
		
		public virtual String getCurrentSysVoltage()
		{
			if(m_objSystemSizingSol==null)
				return "";
			return m_objSystemSizingSol.getParameter("SYS_VOLTAGE").StringValue;
		}
		
		/// <summary>
		/// Sorting reorders positions, so the preferred motor/drive/voltage combination is looked
		/// up again to keep it selected.
		/// </summary>
		public virtual void SortResults(int intSortByField,int intSortOrder)
		{
			m_objSelector.sort(intSortByField,intSortOrder);
			lookupSolutionIndexForSelectedMotorAmpVoltCombination();
		}
		

		
		/// <summary>
		/// Resolves and stores the solution for the current view. In the valid numbering (with
		/// selected solutions) the index or last-selected index is mapped to a full-list position;
		/// an index past the count resets to 0. Otherwise the index is used directly, -1 becomes 0,
		/// and the state becomes SHOW_LIST_ALL.
		/// </summary>
		public virtual SystemSizingSolution getCurrentSolution()
		{
			if(SOLUTION_STATE == SHOW_LIST_VALID && m_objSelector.SelectedSolutionCount > 0)
			{
				if(m_intSolutionIndex >= m_objSelector.SelectedSolutionCount)
					m_intSolutionIndex = 0;
				
				if(m_intSolutionIndex == SHOW_LIST_ALL || m_intSolutionIndex == SHOW_LIST_VALID)
				{
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_objSelector.getSelectedSolutionIndexMapping(m_intLastSelectedSolnIdx));
				}
				else
				{
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_objSelector.getSelectedSolutionIndexMapping(m_intSolutionIndex));
				}
				SOLUTION_STATE = SHOW_LIST_VALID;
			}
			else
			{
				if(m_intSolutionIndex == SHOW_LIST_ALL || m_intSolutionIndex == SHOW_LIST_VALID)
				{
					m_intLastSelectedSolnIdx = ((m_intLastSelectedSolnIdx == -1)?0:m_intLastSelectedSolnIdx);
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_intLastSelectedSolnIdx);
				}
				else
				{
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_intSolutionIndex);
				}
				
				SOLUTION_STATE = SHOW_LIST_ALL;
			}
			
			return m_objSystemSizingSol;
		}
		
		public virtual void lookupSolutionIndexForSelectedMotorAmpVoltCombination()
		{
			// The preferred combination comes from the MOTOR_PARTNO, DRIVE_PARTNO and
			// CURRENT_SYSVOLTAGE preferences. The search runs unless all three are empty, and it
			// requires exact matches on all three.
			String strMotor = m_objPreferences.getParameter("MOTOR_PARTNO").StringValue;
			String strAmp = m_objPreferences.getParameter("DRIVE_PARTNO").StringValue;
			String strVolt =m_objPreferences.getParameter("CURRENT_SYSVOLTAGE").StringValue;
			int intAmpFoundlocation=0;
			
			if(!(strMotor.Equals("") && strAmp.Equals("") && strVolt.Equals("")))
			{
				
				for(int i=0;i<m_objSelector.TotalSolutionCount ;i++)
				{
					String strTempMotor = ((SystemSizingSolution) m_objSelector.getSolution(i)).MotorPN ;
					String strTempAmp =((SystemSizingSolution) m_objSelector.getSolution(i)).DrivePN ;
					String strTempVolt =((SystemSizingSolution) m_objSelector.getSolution(i)).SystemVoltage ;
					
					if(strMotor.Equals(strTempMotor) && strAmp.Equals(strTempAmp) && strVolt.Equals(strTempVolt))
					{
						// In a list view the match becomes the remembered row, converted to a
						// selected-list position in the valid view.
						if(m_intSolutionIndex == SHOW_LIST_ALL || m_intSolutionIndex == SHOW_LIST_VALID)
						{
							if(m_intSolutionIndex == SHOW_LIST_VALID && m_objSelector.SelectedSolutionCount > 0)
							{
								m_intLastSelectedSolnIdx = m_objSelector.getSelectedSolutionIndexForAllSolutionIndex(i) ;
							}
							else
							{
								m_intLastSelectedSolnIdx = i;
							}
							
						}
						else
						{
							// In the detail view the old index becomes the last selected and the
							// index moves to the match, in the same numbering as the current
							// state.
							if(SOLUTION_STATE == SHOW_LIST_VALID && m_objSelector.SelectedSolutionCount > 0 )
							{
								m_intLastSelectedSolnIdx = m_objSelector.getSelectedSolutionIndexForAllSolutionIndex(m_intSolutionIndex) ;
								m_intSolutionIndex = m_objSelector.getSelectedSolutionIndexForAllSolutionIndex(i);
							}
							else
							{
								m_intLastSelectedSolnIdx = m_intSolutionIndex;
								m_intSolutionIndex = i;
							}
						}
						intAmpFoundlocation= i;
						break;
					}
				}
			}
			// A match at position 0 cannot be told apart from no match. In the detail view both
			// end with the index set to 0.
			if(intAmpFoundlocation == 0 && (m_intSolutionIndex != SHOW_LIST_ALL && m_intSolutionIndex != SHOW_LIST_VALID))
			{
				m_intSolutionIndex = 0;
			}
			
		}
		

		
		/// <summary>
		/// Plots the continuous curve (series 1, red) and the peak curve (series 2, blue) in user
		/// units on a 350×350 graph. It marks both operating points and writes a GIF into the
		/// images folder. Curve points are numbered from 1.
		/// </summary>
		protected void generateTSImage(SystemSizingSolution objSolution)
		{
			SystemSizingCurve curve = null;
			int numOfPts = 0;
			sellaro.sizing.Point pt = null;
			
			cmpGraphImage tsGraph = new cmpGraphImage(2,350,350);
			Color c1 = System.Drawing.Color.Red;
			tsGraph.setPlotColor(1,ref c1);
			Color c2=System.Drawing.Color.Blue;
			tsGraph.setPlotColor(2, ref c2 );	// Peak
			tsGraph.setXTitle("Speed");
			tsGraph.setYTitle("Torque");
			tsGraph.setXUnit(m_strAngVelName);
			tsGraph.setYUnit(m_strTorqueName);
			tsGraph.setGraphTitle("Torque Speed Curve");
			
			
			// Any failure while reading curve points is rethrown as DataException, so a partly
			// built graph is never written.
			try
			{
				curve = objSolution.ContinuousCurve;
				
				numOfPts = curve.NoOfPoints;
				for(int l=1;l<=numOfPts;l++)
				{
					pt = curve.getPoint(l);
					tsGraph.addPoint(1,(double) convertToUserSelected(pt.XValue,4) , (double) convertToUserSelected(pt.YValue,10) );
				}
				
				curve = objSolution.PeakCurve; 
				numOfPts = curve.NoOfPoints;
				for(int l=1;l<=numOfPts;l++)
				{
					pt = curve.getPoint(l);
					tsGraph.addPoint(2,(double) convertToUserSelected(pt.XValue,4) , (double) convertToUserSelected(pt.YValue,10) );
				}
			}
			catch(Exception e)
			{
				throw new DataException(e);
			}
			tsGraph.setSpecialPoint(1, (double) convertToUserSelected(objSolution.ContinuousPoint.XValue , 4) , (double) convertToUserSelected(objSolution.ContinuousPoint.YValue,10) );
			tsGraph.setSpecialPoint(2 , (double) convertToUserSelected( objSolution.PeakPoint.XValue , 4) , (double) convertToUserSelected( objSolution.PeakPoint.YValue , 10) );
			String strImageName="generatedTS_print.gif";
			// TemplatePage 15 writes the word-image file name; every other value keeps the print
			// name.
			if(TemplatePage == 14 || TemplatePage == 5)
				strImageName="generatedTS_print.gif";
			else if(TemplatePage == 15)
				strImageName="generatedTS_word.gif";
			
			try
			{
				// FileMode.Create overwrites the image from any earlier render.
				tsGraph.generateGif(new FileStream( PresentationPath+"\\SystemSizing\\images\\"+strImageName , FileMode.Create));
			}
			catch(Exception e)
			{
				throw new DataException(e);
			}
			
			tsGraph=null;
		}
		
		/// <summary>
		/// Same folder choice as generateTabScript, except that every load type other than product
		/// set gets the sizing Template folder.
		/// </summary>
		public String getFolderPath()
		{
			String curPath="";
			
			if(getAppLoadType()==PRODUCTSETLOAD)
			{
				curPath = PresentationPath+"\\SystemSizing\\Template_ProdSet\\";
			}
			else 
			{
				curPath = PresentationPath+"\\SystemSizing\\Template\\";
			}
			return curPath;
		}
		
	}
}
