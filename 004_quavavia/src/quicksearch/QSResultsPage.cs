/*
 * Turns a quick-search sizing string into computed motor and amplifier solutions, then writes them
 * out as JavaScript data files, plus a torque-speed GIF, under PresentationPath. setPageData
 * parses the criteria and unit selection, runs the selector's computation and caches unit names in
 * static fields. generateHTML then writes a criteria script, followed by either a list script or a
 * single-solution detail script, chosen by m_intSolutionIndex. The static fields SOLUTION_STATE,
 * m_intSolutionIndex and m_intLastSelectedSolnIdx hold the list mode and the selected positions
 * across instances. setPageParameters, SortResults and the motor/amp/voltage lookup keep those
 * positions in step with the selector's all-solution and valid-only numbering.
 */
using System;
using System.IO;
using System.Text;
using System.Globalization;
using quavavia.velsavan;
using quavavia.shunt;
using sellaro.units;
using sellaro.webcd;
using sellaro.sizing;
using sellaro.exception;
using sellaro.graph;
using System.Runtime.InteropServices;

namespace quavavia.quicksearch
{
	/// <summary>
	/// Summary description for QSResultsPage.
	/// </summary>
	/// 
	[ProgId("Sizing_Engine.QSResultsPage")]
	[ComVisible(true)]
	public class QSResultsPage : NordaZaTemplate
	{

		// Constants indicating solution state
		public static int SHOW_LIST_ALL = -999;
		/// <summary>
		/// Both list sentinels are negative, so they cannot clash with a zero-based solution
		/// position; any other value in m_intSolutionIndex means one solution is being viewed.
		/// </summary>
		public static int SHOW_LIST_VALID = -111;
		/// <summary>
		/// Records whether indices are currently counted among valid solutions only or among all
		/// solutions; it is written to the scripts as v_solnState and getCurrentSolution can switch
		/// it to SHOW_LIST_ALL.
		/// </summary>
		public static int SOLUTION_STATE = SHOW_LIST_VALID;

		protected QSResource m_objResource = new QSResource();
		/// <summary>
		/// Replaced with a fresh selector on every setPageData call, so solutions from an earlier
		/// search are discarded.
		/// </summary>
		protected QSSelector m_objSelector = new QSSelector();
		private SystemSizingSolution m_objSystemSizingSol = null;

		protected SearchCriteria m_objSearchCriteria = null;

		/// <summary>
		/// Shared writer; makeSearchCriteriaScript replaces and nulls it, so generateHTML opens its
		/// own writer after that call.
		/// </summary>
		private CmpFileOutputWriter out1 = null;

		private string m_strPageTypeName = "QSResultsPage";

		/// <summary>
		/// Static, so the chosen list mode or solution position carries over between page
		/// instances.
		/// </summary>
		protected static int m_intSolutionIndex = SHOW_LIST_VALID;
		/// <summary>
		/// Position of the solution last viewed, kept so returning to a list can highlight it; its
		/// numbering follows the list mode in force.
		/// </summary>
		private static int m_intLastSelectedSolnIdx = 0;

		// Constants indicating solution status

		protected const int STATUS_OK = 0;
		/// <summary>
		/// Compared with each solution's SelectedStatus; only STATUS_ERROR affects which rows the
		/// list script emits.
		/// </summary>
		private const int STATUS_NOSOLUTION = 1;
		private const int STATUS_ERROR  = 2;
		private const int STATUS_USERDEFINED = 3;

		// variables to save accel, velocity, time, length, thrustforce, load, torque
		protected static string m_strAccName = "";
		/// <summary>
		/// Only the inertia, peak and continuous torque, and the three angular-velocity names are
		/// assigned, in setPageData; the others keep their initial empty value in this class.
		/// </summary>
		protected static string m_strVelName = "";
		protected static string m_strTimeName = "" ;
		protected static string m_strLengthName = "";
		protected static string m_strThrustName = "";
		protected static string m_strLoadName = "" ;
		protected static string m_strTorqueName = "";
		protected static string m_strPeakTorqueName = "" ;
		protected static string m_strContTorqueName = "" ;
		protected static string m_strInertiaName = "" ;
		protected static string m_strAngVelName = "";
		protected static string m_strPeakTorqueAngVelName = "" ;
		protected static string m_strContTorqueAngVelName = "" ;
		protected static string m_strMaxAngVelName = "" ;

		protected UnitSelection m_objDefaultUnit = null;
		private static UnitEntity m_objEntity = new UnitEntity();

		/// <summary>
		/// Default unit IDs read in setPageData for entity IDs 10, 4 and 11, in that order.
		/// </summary>
		protected int m_iTorqueID = 0;
		protected int m_iAngVel =0;
		protected int m_iInertia = 0;

		/*****************************************************************
		 ** Public method: To return the output file name
		 *****************************************************************/
		public override string getOutputFileName()
		{
			// Returns a fixed name; the real output paths are built inside generateHTML and
			// makeSearchCriteriaScript.
			return "nothing";
		}


		/*****************************************************************
		 ** Public method: To initialize the page
		 *****************************************************************/
		public override void initializePage()
		{
		}


		/// <summary>
		/// Also runs from setPageData's finally block, so selector resources are closed right after
		/// each computation.
		/// </summary>
		public override void uninitializePage()
		{
			m_objSelector.closeResources();
		}
		 
		/*****************************************************************
		 ** Public method: To create the html contents.
		 *****************************************************************/
		public override void generateHTML()
		{
			// Holds the data file path; list modes and the single-solution view write to different
			// files.
			string m_strPath = null;

			// generate the search criteria scriptlet.
			makeSearchCriteriaScript();

			// created a sperate file for Search Criteria

			//set the path for the calling file
			if (m_intSolutionIndex==SHOW_LIST_ALL || m_intSolutionIndex==SHOW_LIST_VALID)
			{
				m_strPath = PresentationPath + "\\SystemSizing\\js\\QSListData.js";
			}
			else
			{
				m_strPath = PresentationPath + "\\SystemSizing\\js\\QSSolutionData.js";
			}
			
			// Also assigned to the inherited OutputWriter, so it matches the file currently being
			// written.
			out1 = new CmpFileOutputWriter(m_strPath);
			OutputWriter = out1;

			try 
			{

				out1.openFile();

				// Unit names are put between quotes without EncodeScriptString.
				out1.println("var TorqueUnit = '" + m_strPeakTorqueName + "';") ;
				out1.println("var InertiaUnit = '" + m_strInertiaName + "';") ;
				out1.println("var AngularVelUnit =  '" + m_strMaxAngVelName + "';\n") ;

				out1.println("var v_solnState = "+  SOLUTION_STATE  + ";");
				// Written before the -1 adjustment below, so the script receives -1 unchanged.
				out1.println("var presentSoln = '" + m_intSolutionIndex + "';");
				out1.println("var totalSoln = '" + m_objSelector.SelectedSolutionCount + "';");

				// -1 becomes 0; the two list sentinels pass through and pick the list branch.
				m_intSolutionIndex = (m_intSolutionIndex == -1) ? 0 : m_intSolutionIndex;

				// generate the solution data scriptlet
				if (m_intSolutionIndex==SHOW_LIST_ALL || m_intSolutionIndex==SHOW_LIST_VALID)
				{
					makeSolutionListDataScript();
				}
				else
				{
					makeSolutionDetailDataScript();
				}

			}
			catch (Exception)
			{
			}
			finally
			{

				try 
				{
					// Closing is attempted on every path, and a failure to close is ignored as
					// well.
					out1.closeFile();
				}
				catch(Exception)
				{
					// File closing - do nothing if exception
				}

			}

		}

		/*****************************************************************
		 ** Method: create search criteria scriptlet
		 *****************************************************************/
		private void makeSearchCriteriaScript()
		{		

			// Has no try/finally, so an exception here, including one from a null
			// m_objSearchCriteria after a failed setSearchCriteria, reaches generateHTML's caller.
			string strPath = PresentationPath + "\\SystemSizing\\js\\QSCriteria.js" ;
			out1 = new CmpFileOutputWriter(strPath);
			OutputWriter = out1;
			out1.openFile();

			out1.println("var PeakTorqueUnit = '" + m_strPeakTorqueName + "';") ;
			out1.println("var ContTorqueUnit = '" + m_strContTorqueName + "';") ;
			out1.println("var InertiaUnit = '" + m_strInertiaName + "';") ;
			out1.println("var PeakTorqueAngularVelUnit =  '" + m_strPeakTorqueAngVelName + "';\n") ;
			out1.println("var ContTorqueAngularVelUnit =  '" + m_strContTorqueAngVelName + "';\n") ;
			out1.println("var MaxAngularVelUnit =  '" + m_strMaxAngVelName + "';\n") ;

			// support for bilingual end player sizing
			// here AngularVelUnit js variable are set to maximum velocity variables
			// consider this as a bilingual support attempt so that jscripts required by both languages are supported without duplication.
			out1.println("var AngularVelUnit =  '" + m_strMaxAngVelName + "';\n") ;

			// Free-text criteria are escaped because each value is placed inside a single-quoted
			// script string.
			out1.println("var vMotorSeries = '" + EncodeScriptString(m_objSearchCriteria.getStringValue("MOTOR_FAMILY_TEXT")) + "';") ;
			out1.println("var vAmplifierFamily = '" + EncodeScriptString(m_objSearchCriteria.getStringValue("AMP_FAMILY_TEXT")) + "';") ;
			out1.println("var vMotorPartNumber = '" + EncodeScriptString(m_objSearchCriteria.getStringValue("MOTOR_MODEL_TEXT")) + "';") ;
			out1.println("var vAmplifierPartNumber = '" + EncodeScriptString(m_objSearchCriteria.getStringValue("AMP_MODEL_TEXT")) + "';") ;
			out1.println("var vMotorWithBrake = '" + EncodeScriptString(m_objSearchCriteria.getStringValue("WITH_BRAKE")) + "';") ;

			out1.println("var vSysVoltage = '" + EncodeScriptString(m_objSearchCriteria.getStringValue("VOLTAGE_TEXT")) + "';") ;

			// Criteria are held in SI, converted to the default unit for the entity, then
			// shortened to four significant digits; an SI value converted to 1234.567 is written
			// as '1235'.
			out1.println("var vPeakTorqueReq = '" + GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("PEAK_TORQUE"),10),0) + "';") ;
			out1.println("var vPeakTorqueSpeed = '" + GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("PEAK_TORQUE_SPEED"),4),0) + "';") ;

			out1.println("var vContTorqueReq = '" + GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("CONT_TORQUE"),10),0) + "';") ;
			out1.println("var vContTorqueSpeed = '" + GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("CONT_TORQUE_SPEED"),4),0) + "';") ;

			out1.println("var vMaxSpeedReq = '" + GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("MAX_SPEED"),4),0)  + "';") ;
			out1.println("var vRotorInertia = '" + GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("ROTOR_INERTIA"),11),0)  + "';") ;			

			// Tolerances are written as returned, with no unit conversion or g4 formatting.
			out1.println ("var vPeakTorqueReq_Tolerance = '" +  m_objSearchCriteria.getTolerance("PEAK_TORQUE")+ "';") ;
			out1.println ("var vPeakTorqueSpeed_Tolerance = '" +  m_objSearchCriteria.getTolerance("PEAK_TORQUE_SPEED") + "';") ;
			out1.println ("var vContTorqueReq_Tolerance = '" +  m_objSearchCriteria.getTolerance("CONT_TORQUE") + "';") ;
			out1.println ("var vContTorqueSpeed_Tolerance = '" +  m_objSearchCriteria.getTolerance("CONT_TORQUE_SPEED") + "';") ;
			out1.println ("var vMaxSpeedReq_Tolerance = '" +  m_objSearchCriteria.getTolerance("MAX_SPEED") + "';") ;
			out1.println ("var vRotorInertia_Tolerance = '" +  m_objSearchCriteria.getTolerance("ROTOR_INERTIA") + "';") ;


			out1.println("");
			out1.println("");
			// v_listType carries the mode sentinel or the position of the viewed solution.
			out1.println("var v_listType = '" + m_intSolutionIndex +  "';");
			// A -1 last selection is shown as row 0.
			out1.println("var v_LastSelectedIdx = '"+ ( (m_intLastSelectedSolnIdx == -1) ?  0 : m_intLastSelectedSolnIdx ) +  "';");
			// Sort field and order are emitted as bare numeric assignments, not quoted strings and
			// without var.
			out1.println("v_SortByField = "+ m_objSelector.CurrentSortField +  ";");
			out1.println("v_SortOrder =  "+ m_objSelector.CurrentSortOrder +  ";\n");

			// Closing here and nulling out1 means this method cannot share its writer with the
			// data script that follows.
			out1.closeFile() ;
			out1 = null;
		}


		/*****************************************************************
		 ** Method: create solution list scriptlet
		 *****************************************************************/
		private void makeSolutionListDataScript()
		{
			// Appends to the writer opened in generateHTML, which must already be open.
			out1.println("");
			out1.println("var arrSolutions =  new Array();");

			// j walks every computed solution while i counts only emitted rows, so the array stays
			// dense; in valid mode, statuses OK, ERROR, OK give rows 0 and 1 from solutions 0 and
			// 2.
			int intTotalSol = m_objSelector.TotalSolutionCount;
			SystemSizingSolution sol = null ;
			int i = 0, j=0;
			float ftValue;

			// Loop through all the available solutions
			while (j < intTotalSol)
			{
				sol = (SystemSizingSolution)m_objSelector.getSolution(j);

				// Error solutions are skipped only in SHOW_LIST_VALID; SHOW_LIST_ALL emits every
				// solution, errors included.
				if (!(m_intSolutionIndex==QSResultsPage.SHOW_LIST_VALID && sol.SelectedStatus == QSResultsPage.STATUS_ERROR)) 	
				{		
					ftValue = (((SystemSizingSolution) sol).AvailablePeakPoint.YValue);
					
					// Row layout: row index, motor model, drive model, system voltage, available
					// peak torque, available continuous torque, rated speed, status; the numbers
					// are converted and g4-formatted.
					out1.println("arrSolutions["+ i +"] = new Array(" + i + ", '"
							+ EncodeScriptString(sol.getParameter("MOTORMODEL").StringValue)+ "', '"
							+ EncodeScriptString(sol.getParameter("DRIVEMODEL").StringValue) + "', '"
							+ EncodeScriptString(sol.getParameter("SYS_VOLTAGE").StringValue) + "', " 
							+  GetFormattedString(convertToUserSelected(((SystemSizingSolution) sol).AvailablePeakPoint.YValue,10),0) + ", " 
							+  GetFormattedString( convertToUserSelected(((SystemSizingSolution) sol).AvailableContinuousPoint.YValue,10),0) + ", " 
							+  GetFormattedString(convertToUserSelected(((SystemSizingSolution) sol).getSIValue("RATED_SPEED"),4),0)  + ", " 
							+  sol.SelectedStatus + ");");
					
					++i;
				}
				++j;
			}
		}

		// Function to generate solution metadata

		/*****************************************************************
		 ** Method: create result data scriptlet
		 *****************************************************************/
		private void makeSolutionDetailDataScript()
		{
			// Selects the solution through setCurrentSolution, so the index is mapped from
			// valid-only numbering when that list mode is active.
			setCurrentSolution(m_intSolutionIndex);

			out1.println("var vLineVoltage = '" + EncodeScriptString(((SystemSizingSolution) m_objSystemSizingSol).getParameter("SYS_VOLTAGE").StringValue) + "';");
			out1.println("var vMotor = '" + EncodeScriptString(((SystemSizingSolution) m_objSystemSizingSol).getParameter("MOTORMODEL").StringValue) + "';");
			out1.println("var vAmplifier = '" + EncodeScriptString(((SystemSizingSolution) m_objSystemSizingSol).getParameter("DRIVEMODEL").StringValue) + "';");
			float ftValue = ((SystemSizingSolution) m_objSystemSizingSol).AvailablePeakPoint.YValue;
			float formattedValue = convertToUserSelected(ftValue,10);
			out1.println("var vPeakTorqueAvail = '" + GetFormattedString(formattedValue,0) + "';");
			out1.println("var vContTorqueAvail =  '" + GetFormattedString(convertToUserSelected(((SystemSizingSolution) m_objSystemSizingSol).AvailableContinuousPoint.YValue,10),0) + "';");
			out1.println("var vMaxSpeedAvail = '" + GetFormattedString(convertToUserSelected(((SystemSizingSolution) m_objSystemSizingSol).getSIValue("RATED_SPEED"),4),0)  + "';");

			// << Brake Order
			// SAving the motor inertia values
			string MOTOR_INERTIA_PARAM = null;
			// With a brake, the brake inertia parameter is read instead; the chosen name is also
			// passed to the shunt script.
			if(m_objSelector.hasBrake())
				MOTOR_INERTIA_PARAM = "MOTOR_INERTIA_BRAKE";
			else
				MOTOR_INERTIA_PARAM = "MOTOR_INERTIA";
			out1.println("var vInertia = '" + GetFormattedString(convertToUserSelected(((SystemSizingSolution) m_objSystemSizingSol).getSIValue(MOTOR_INERTIA_PARAM),11),0) + "';");
			// Brake Order >>
			out1.println("var vInertiaRatio = '" + GetFormattedString(((SystemSizingSolution) m_objSystemSizingSol).InertiaRatio,0) + "';");
			ftValue = ((SystemSizingSolution) m_objSystemSizingSol).PeakPoint.YValue;
			formattedValue = convertToUserSelected(ftValue,10);
			out1.println("var vPeakTorqueReq = '" + GetFormattedString(convertToUserSelected(((SystemSizingSolution) m_objSystemSizingSol).PeakPoint.YValue,10),0) + "';");
			out1.println("var vPeakTorqueSpeedReq =  '" + GetFormattedString(convertToUserSelected(((SystemSizingSolution) m_objSystemSizingSol).PeakPoint.XValue,4),0) + "';");
			out1.println("var vContTorqueReq =  '" + GetFormattedString(convertToUserSelected(((SystemSizingSolution) m_objSystemSizingSol).ContinuousPoint.YValue,10),0) + "';");
			out1.println("var vContTorqueSpeedReq =  '" + GetFormattedString(convertToUserSelected(((SystemSizingSolution) m_objSystemSizingSol).ContinuousPoint.XValue,4),0) + "';");
			// The derating factor is converted with the same entity ID as torque values.
			out1.println("var DeratingWithBrakes =  '" + GetFormattedString(convertToUserSelected(((SystemSizingSolution) m_objSystemSizingSol).DeratingFactor,10),0) + "';");

			// Shunt data comes before the graph; generateGraphScript also writes the GIF file as a
			// side effect.
			generateShuntDataScript(MOTOR_INERTIA_PARAM);
			generateGraphScript();	
												
		}

		/*****************************************************************
		 ** Child method: create data scriptlet for shunt
		 *****************************************************************/
		public virtual void generateShuntDataScript(String strMotorInertiaParam)
		{

			int nLineVoltage = (int) ((SystemSizingSolution)m_objSystemSizingSol).getParameter("SYS_VOLTAGE").FloatValue;

			AmplifierData objAmplifierData = m_objSystemSizingSol.AmplifierData;

			out1.println("/// For shunt Popup");
			
			// DriveRatedVoltage and DriveVoltageSetting are both written from the same
			// getm_intVoltageSetting value.
			out1.println("var DriveRatedVoltage = '" + objAmplifierData.getm_intVoltageSetting() + "'");
			out1.println("var DriveVoltageSetting = '" +	objAmplifierData.getm_intVoltageSetting() + "'");
			// The motor voltage rating is cast to int, so any fraction is dropped.
			out1.println("var MotorRatedVoltage = '" + (int)m_objSystemSizingSol.getParameter("MOTOR_VOLTAGERATING").FloatValue + "'");

			out1.println("");
			out1.println("var objExternalShunt = new Array();");

			// A null shunt list leaves objExternalShunt as an empty array.
			ShuntData[] arrShuntList = objAmplifierData.getm_arrExternalShunts();
			if (arrShuntList != null)
			{
				for (int i = 0; i < arrShuntList.Length; i++)
				{
					out1.println("// Shunt " + i);
					out1.println("objExternalShunt[" + i + "] = new Array();");
					// SHUNT_PARTNUMBER and the other keys are written as bare identifiers, so the
					// page script must define them for these assignments to work.
					out1.println("objExternalShunt[" + i + "][SHUNT_PARTNUMBER] = '" + EncodeScriptString(arrShuntList[i].getm_strPartnumber())	+ "'; ");
					out1.println("objExternalShunt[" + i + "][SHUNT_RESISTANCE] = '" + GetFormattedString(arrShuntList[i].getm_fltResistance(),0) + "'; ");
					// Power capacities are divided by 1000 before formatting; a stored 2500 is
					// written as '2.5'.
					out1.println("objExternalShunt[" + i + "][SHUNT_CONT_POWER_CAPACITY] = '" + GetFormattedString(arrShuntList[i].getm_fltContPowerCapacity()/1000f,0) + "'; ");
					out1.println("objExternalShunt[" + i + "][SHUNT_PEAK_POWER_CAPACITY] = '" + GetFormattedString(arrShuntList[i].getm_fltPeakPowerCapacity()/1000f,0) + "'; ");
					out1.println("///");
				}
			}
		}

		/*****************************************************************
		 ** Method: create graph data scriptlet
		 *****************************************************************/
		protected virtual void generateGraphScript()
		{
			// Function to plot graph 
			out1.println(" /* Function to plot graph */ ");
												
			// The GIF is written before the script that points to it; the file name in the img tag
			// must match strFilename in generateTSImage.
			generateTSImage((SystemSizingSolution) m_objSystemSizingSol);
			string funGraph = "";
			funGraph += "function DrawGraph_result()\n";
			funGraph += "{\n";								
			// The C# literal yields two backslashes in the script source, which the script string
			// turns into one, so the src is images\generatedQS_TS_print.gif.
			funGraph += "document.getElementById('TS_CURVE').innerHTML = '<img src=\"images\\\\generatedQS_TS_print.gif\" />'; \n";
			funGraph += "}\n";
											
			out1.println(funGraph);	
		}

		/*****************************************************************
		 ** Method: creates the gif image for the System Sizing Solution.
		 ** Parameters: SystemSizingSolution - solution
		 *****************************************************************/
		protected void generateTSImage(SystemSizingSolution objSolution)
		{
			SystemSizingCurve objCurve = null;

			int count = 0;

			Point point = null;
			cmpGraphImage graph =  new cmpGraphImage(2,330,330);

			System.Drawing.Color infoColor = System.Drawing.Color.Red;
			// Plot 1 is red and is used for the continuous curve; plot 2 is blue and is used for
			// the peak curve.
			graph.setPlotColor(1,ref infoColor);

			infoColor = System.Drawing.Color.Blue;
			graph.setPlotColor(2,ref infoColor);

			graph.setXTitle(m_objResource.getCMTString("IDS_QS_GRAPH_TORQUESPEED_X"));
			graph.setYTitle( m_objResource.getCMTString("IDS_QS_GRAPH_TORQUESPEED_Y"));
			graph.setXUnit(m_strMaxAngVelName);
			graph.setYUnit(m_strPeakTorqueName);

			graph.setGraphTitle(m_objResource.getCMTString("IDS_QS_GRAPH_TORQUESPEED"));

			try
			{
				// Plots the Continuous Curve in red with the specified co-ordinates
				objCurve = (SystemSizingCurve)objSolution.ContinuousCurve;
				count = objCurve.NoOfPoints;

				// Curve points are read from 1 to NoOfPoints inclusive, not from 0.
				for (int i = 1; i <= count; i++)
				{
					point = objCurve.getPoint(i);
					graph.addPoint(1, convertToUserSelected(point.XValue,4), convertToUserSelected(point.YValue,10));
				}

				// Plots the Peak Curve in blue with the specified co-ordinates
				objCurve = (SystemSizingCurve)objSolution.PeakCurve;
				count = objCurve.NoOfPoints;

				for (int i = 1; i <= count; i++)
				{
					point = (Point)objCurve.getPoint(i);
					graph.addPoint(2, convertToUserSelected(point.XValue,4),  convertToUserSelected(point.YValue,10));
				}
			}

			catch (Exception e)
			{
				// Wrapped as DataException; on the generateHTML path it ends in that method's
				// catch and is discarded.
				throw new DataException(e);
			}

			// Marks the required continuous and peak operating points on their curves, in the same
			// converted units as the curve points.
			graph.setSpecialPoint(1, convertToUserSelected(objSolution.ContinuousPoint.XValue,4), convertToUserSelected(objSolution.ContinuousPoint.YValue,10));
			graph.setSpecialPoint(2, convertToUserSelected(objSolution.PeakPoint.XValue,4), convertToUserSelected(objSolution.PeakPoint.YValue,10));

			string strFilename = "generatedQS_TS_print.gif";

			try 
			{
				// FileMode.Create overwrites the same fixed file on every call, so only the latest
				// graph remains.
				graph.generateGif(new FileStream(PresentationPath + "\\SystemSizing\\images\\" + strFilename,FileMode.Create));
			}
			catch (IOException e)
			{
				throw new DataException(e);
			}

			graph = null;
		}

		/*****************************************************************
		 ** Public method: resets the solution indices
		 *****************************************************************/
		public virtual void resetSolutionIndices()
		{
			// Goes back to the valid-only list with row 0 as the last selection.
			m_intSolutionIndex = SHOW_LIST_VALID ;
			SOLUTION_STATE = SHOW_LIST_VALID ;
			m_intLastSelectedSolnIdx = 0;
		}

		/*****************************************************************
		 ** Public method: sets the quick search page input.
		 ** Parameters: String - page input.
		 *****************************************************************/
		public override void setPageData(string QuickSearchPageSizingString)
		{
			// A local UnitEntity is used; each loadData call must come before getUnitItem for that
			// entity.
			UnitEntity objEntity = new UnitEntity();

			SizingStringFactory ssFactory = new SizingStringFactory(QuickSearchPageSizingString, "");

			m_objSelector = new QSSelector();

			try
			{
				// Criteria and unit selection are both loaded with argument 1 from the same
				// factory.
				m_objSearchCriteria = (SearchCriteria)ssFactory.loadPreferences(1);
				m_objDefaultUnit = (UnitSelection)ssFactory.loadUnitsSelection(1);

				m_iTorqueID = UnitSelection.getDefaultUnitID(10);
				m_iAngVel = UnitSelection.getDefaultUnitID(4);
				m_iInertia = UnitSelection.getDefaultUnitID(11);

				// The criteria must be handed to the selector before initializeResources and
				// ComputeSolutions.
				m_objSelector.SearchCriteria = m_objSearchCriteria;
				m_objSelector.initializeResources();

				int result = m_objSelector.ComputeSolutions();

				objEntity.loadData(11);
				m_strInertiaName = objEntity.getUnitItem(m_iInertia, 11).UnitName;

				objEntity.loadData(10);
				m_strPeakTorqueName = objEntity.getUnitItem(m_iTorqueID, 10).UnitName;
				m_strContTorqueName = objEntity.getUnitItem(m_iTorqueID, 10).UnitName;

				objEntity.loadData(4);
				m_strPeakTorqueAngVelName = objEntity.getUnitItem(m_iAngVel, 4).UnitName;
				m_strContTorqueAngVelName = objEntity.getUnitItem(m_iAngVel, 4).UnitName;
				m_strMaxAngVelName = objEntity.getUnitItem(m_iAngVel, 4).UnitName;


			}

			catch (Exception)
			{
				// Data validation - do nothing
			}
			finally
			{	
				// Closes selector resources whether or not computation succeeded.
				uninitializePage();				
			}
		}

		/*****************************************************************
		 ** Method: converts the value to the user's current selection.
		 ** Parameters: 	int - parameter value
		 **					int - entity ID
		 *****************************************************************/
		protected virtual float convertToUserSelected(float fltVal, int intEntityID)
		{
			UnitConverter objConverter = new UnitConverter();

			float convertedValue = 0;
			// The target unit is the default unit for the entity, so this works the same way no
			// matter which unit the caller meant.
			convertedValue = objConverter.ConvertFromSI(fltVal, intEntityID, UnitSelection.getDefaultUnitID(intEntityID));
			return convertedValue;
		}


		/*****************************************************************
		 ** Method: Returns the formatted output of the given number
		 ** Parameters: 	float - value to format
		 **					flag - sgnifying the magnical order of the number
		 *****************************************************************/
		protected virtual string GetFormattedString(float fltValue, int intFlag)
		{
			// for now we are not using the unitsettin at all to format as per settings
			return fltValue.ToString("g4", CultureInfo.InvariantCulture);
		}

		/*****************************************************************
		 ** Method: Encodes text for use inside a quoted script string
		 ** Parameters: 	string - text to encode
		 *****************************************************************/
		private static string EncodeScriptString(string strValue)
		{
			// null is returned as is; joined with strings in C# it turns into an empty script
			// string.
			if (strValue == null)
				return strValue;

			StringBuilder sb = new StringBuilder(strValue.Length);
			foreach (char c in strValue)
			{
				switch (c)
				{
					case '\\': sb.Append("\\\\"); break;
					case '\'': sb.Append("\\'"); break;
					case '"': sb.Append("\\\""); break;
					case '\n': sb.Append("\\n"); break;
					case '\r': sb.Append("\\r"); break;
					default:
						if (c < 0x20 || c == '<' || c == '>' || c == '&' || c == '\u2028' || c == '\u2029')
							sb.AppendFormat("\\u{0:x4}", (int)c);
						else
							sb.Append(c);
						break;
				}
			}
			return sb.ToString();
		}

		/*****************************************************************
		 ** Public method: sets the solution index.
		 ** Parameters: 	int - index
		 *****************************************************************/
		public virtual void setPageParameters(int intNumber)
		{
			// if previous state was a single solution,
			// we need to save last selected solution index
			m_intLastSelectedSolnIdx =  !(m_intSolutionIndex == QSResultsPage.SHOW_LIST_VALID ||
				m_intSolutionIndex == QSResultsPage.SHOW_LIST_ALL) ? m_intSolutionIndex : m_intLastSelectedSolnIdx;

			// if our result is a list result we need to just set all valid result
			if (intNumber == QSResultsPage.SHOW_LIST_VALID || intNumber == QSResultsPage.SHOW_LIST_ALL )
			{
				// When moving from all to valid, the saved position is converted with
				// getSelectedSolutionIndexForAllSolutionIndex, as long as valid solutions exist.
				if(m_intSolutionIndex == QSResultsPage.SHOW_LIST_ALL && intNumber == QSResultsPage.SHOW_LIST_VALID && m_objSelector.SelectedSolutionCount > 0)
				{
					m_intLastSelectedSolnIdx = m_objSelector.getSelectedSolutionIndexForAllSolutionIndex(m_intLastSelectedSolnIdx);
				}
				else if(m_intSolutionIndex == QSResultsPage.SHOW_LIST_VALID && intNumber == QSResultsPage.SHOW_LIST_ALL )
				{
					// When moving from valid to all, the saved position is converted back with
					// getSelectedSolutionIndexMapping.
					m_intLastSelectedSolnIdx = m_objSelector.getSelectedSolutionIndexMapping(m_intLastSelectedSolnIdx);
				}
				// Only list sentinels change SOLUTION_STATE; a single solution index keeps the
				// previous mode, so it is read in that mode's numbering.
				QSResultsPage.SOLUTION_STATE = intNumber;
			}
			m_intSolutionIndex = intNumber;
		}

		/*****************************************************************
		 ** Method: Returns the part number of the motor being viewed
		 *****************************************************************/
		public virtual string getCurrentMotorName()
		{
			// No solution has been chosen yet, so an empty name is returned.
			if (m_objSystemSizingSol == null)
				return "";

			return ((SystemSizingSolution) m_objSystemSizingSol).getParameter("MOTORMODEL").StringValue;
		}

		/*****************************************************************
		 ** Method: returns the part number of the amplifier being viewed
		 *****************************************************************/
		public virtual string getCurrentDriveName()
		{
			if (m_objSystemSizingSol == null)
				return "";

			return ((SystemSizingSolution) m_objSystemSizingSol).getParameter("DRIVEMODEL").StringValue;
		}	

		/*****************************************************************
		 ** Public method: returns the system voltage of the solution.
		 ** Return Type: String - voltage
		 *****************************************************************/
		public virtual string getCurrentSysVoltage()
		{
			if (m_objSystemSizingSol == null)
				return "";

			return ((SystemSizingSolution) m_objSystemSizingSol).getParameter("SYS_VOLTAGE").StringValue;
		}

		/*****************************************************************
		 ** Method: sorts the result.
		 ** Parameters: 	intSortByField - column to sort on
		 **					intSortOrder -	the sorting order
		 *****************************************************************/
		public virtual void SortResults(int intSortByField,  int intSortOrder)
		{
			// After sorting, positions point at different solutions, so the current selection is
			// found again by motor, amplifier and voltage.
			m_objSelector.sort(intSortByField, intSortOrder);

			// this function needs to be called every time because once solution index
			// , sort , selected result are in synch this page will get updated result through current index
			// which belongs to a different solution in db, after doing a sort.
			lookupSolutionIndexForSelectedMotorAmpVoltCombination();
		}

		/*****************************************************************
		 ** Method: returns the current solution.
		 ** Return Type: SolutionObject
		 *****************************************************************/
		public virtual SystemSizingSolution getCurrentSolution()
		{
	
			// The valid-only path is used only when valid solutions exist; with zero valid
			// solutions the else branch runs and SOLUTION_STATE falls back to SHOW_LIST_ALL.
			if (SOLUTION_STATE == QSResultsPage.SHOW_LIST_VALID && m_objSelector.SelectedSolutionCount > 0)
			{
				// An index at or above the valid count is reset to 0.
				if(m_intSolutionIndex >= m_objSelector.SelectedSolutionCount)
					m_intSolutionIndex = 0;

				if (m_intSolutionIndex == QSResultsPage.SHOW_LIST_ALL || m_intSolutionIndex == QSResultsPage.SHOW_LIST_VALID)
				{
				
					// In list mode the saved last selection is mapped to an all-solution position
					// and fetched.
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_objSelector.getSelectedSolutionIndexMapping(m_intLastSelectedSolnIdx));
				}
				else
				{
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_objSelector.getSelectedSolutionIndexMapping(m_intSolutionIndex));
				}
				SOLUTION_STATE = QSResultsPage.SHOW_LIST_VALID ;
			}
			else
			{
				if (m_intSolutionIndex == QSResultsPage.SHOW_LIST_ALL || m_intSolutionIndex == QSResultsPage.SHOW_LIST_VALID)
				{
					// Without the valid-only mode, positions are used directly as all-solution
					// positions.
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_intLastSelectedSolnIdx);
				}
				else
				{
					m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(m_intSolutionIndex);
				}
				SOLUTION_STATE = QSResultsPage.SHOW_LIST_ALL ;
			}

			return m_objSystemSizingSol;
		}

		/*****************************************************************
		 ** Public method: sets the current solution
		 ** Parameters: 	nIndex - solution index
		 *****************************************************************/
		public virtual void setCurrentSolution(int nIndex)
		{
			// While the valid-only list is active, the page index counts within the selected subset,
			// so it is mapped to a position among all solutions before the solution is fetched.
			int selectedSolutionIndex = (SOLUTION_STATE == QSResultsPage.SHOW_LIST_VALID && m_objSelector.SelectedSolutionCount > 0)
				? m_objSelector.getSelectedSolutionIndexMapping(nIndex) : nIndex;
			// With valid-only mode active and valid position 1 mapped to all position 4, solution
			// 4 is the one fetched.
			m_objSystemSizingSol = (SystemSizingSolution)m_objSelector.getSolution(selectedSolutionIndex);
		}

		/*****************************************************************
		 ** Public method: sets the search criteria.
		 ** Parameters: 	String - search criteria
		 *****************************************************************/
		public virtual void setSearchCriteria(string QuickSearchPageSizingString)
		{ 
			SizingStringFactory ssFactory = new SizingStringFactory(QuickSearchPageSizingString, "");

			try 
			{
				// On failure the criteria become null, while the selector keeps whatever criteria
				// it had before.
				m_objSearchCriteria = (SearchCriteria)ssFactory.loadPreferences(1);
				// Change to pass the criteria to selector
				m_objSelector.SearchCriteria = m_objSearchCriteria;
				
			}
			catch (Exception)
			{
				m_objSearchCriteria = null;
			}
		}
	
		/*****************************************************************
		 ** Method: sets the type of the page
		 ** Parameters: 	strPageType - page type
		 *****************************************************************/
		protected virtual void setResultsPageType(string strPageType)
		{
			m_strPageTypeName = strPageType;
		}
	
		/*****************************************************************
		 ** Method: retrieves the page type
		 **	Return Type: String
		 *****************************************************************/
		protected virtual string getResultsPageType()
		{
			return m_strPageTypeName;
		}

		/*****************************************************************
		 ** Public method: this method will lookup the solution index if
		 ** the drive motor and voltage has been changed and this match
		 ** the one of the curves.
		 *****************************************************************/
		public virtual void lookupSolutionIndexForSelectedMotorAmpVoltCombination()
		{
			// Matching needs all three current values to be equal to a solution's values, but the
			// search runs if any one of them is non-empty.
			string motorPartNumber = m_objSearchCriteria.getStringValue("CURRENT_MOTOR_MODEL");
			string ampPartNumber = m_objSearchCriteria.getStringValue("CURRENT_AMP_MODEL");
			string systemVoltage = m_objSearchCriteria.getStringValue("CURRENT_SYSVOLTAGE");

			int indexFound = 0;
			if(!motorPartNumber.Equals("") || !ampPartNumber.Equals("")
				|| !systemVoltage.Equals(""))
			{
				// Loop through available solutions to find the matching one.
				for(int solutionCounter=0;
					solutionCounter < m_objSelector.TotalSolutionCount;
					solutionCounter++)
				{
					string solutionMotor =
						((SystemSizingSolution)m_objSelector.getSolution(solutionCounter)).MotorPN;
					string solutionAmp =
						((SystemSizingSolution)m_objSelector.getSolution(solutionCounter)).DrivePN;
					string solutionVoltage =
						((SystemSizingSolution)m_objSelector.getSolution(solutionCounter)).SystemVoltage;

					if(motorPartNumber.Equals(solutionMotor) &&
						ampPartNumber.Equals(solutionAmp) &&
						systemVoltage.Equals(solutionVoltage))
					{
						// In list mode only the saved last selection moves; when viewing one
						// solution, the viewed position moves and the old one is saved.
						if(m_intSolutionIndex == QSResultsPage.SHOW_LIST_ALL ||
							m_intSolutionIndex == QSResultsPage.SHOW_LIST_VALID)
						{
							// In valid-only mode the match is converted to valid numbering before
							// it is stored.
							if(m_intSolutionIndex == QSResultsPage.SHOW_LIST_VALID
								&& m_objSelector.SelectedSolutionCount > 0)
							{
								m_intLastSelectedSolnIdx = 
									m_objSelector.getSelectedSolutionIndexForAllSolutionIndex(solutionCounter);
							}
							else
							{
								m_intLastSelectedSolnIdx = solutionCounter;
							}
						}
						else
						{
							// Here SOLUTION_STATE decides the numbering, because
							// m_intSolutionIndex holds a position, not a mode.
							if(QSResultsPage.SOLUTION_STATE == QSResultsPage.SHOW_LIST_VALID
								&& m_objSelector.SelectedSolutionCount > 0)
							{
								m_intLastSelectedSolnIdx = 
									m_objSelector.getSelectedSolutionIndexForAllSolutionIndex(m_intSolutionIndex);
								m_intSolutionIndex = 
									m_objSelector.getSelectedSolutionIndexForAllSolutionIndex(solutionCounter);
							}
							else
							{
								m_intLastSelectedSolnIdx = m_intSolutionIndex;
								m_intSolutionIndex = solutionCounter;
							}
						}
						// indexFound stays 0 when nothing matches and also when the match is
						// solution 0.
						indexFound = solutionCounter;
						break;
					}
				}
			}
			// In either of those cases, a single-solution view is reset to position 0.
			if(indexFound == 0 && 
				(m_intSolutionIndex != QSResultsPage.SHOW_LIST_ALL &&
				m_intSolutionIndex != QSResultsPage.SHOW_LIST_VALID))
			{
				m_intSolutionIndex = 0;
			}
		}
	}
}
