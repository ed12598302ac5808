/*
 * Writes the body of a printable HTML sizing report to out_Renamed, one println per HTML line.
 * generateBody sets the order: first the customer and preparer details and the system selection
 * block. After a page break come the load, each reducer whose type is not "NONE", and the
 * reflections and inertia at the final shaft. The motion profile and the results follow on further
 * pages. Text read from user info and preferences goes through unescape, which builds its answer
 * in the shared fields strPrefix, strTemp, strSuffix and strPrevValue, so each call is followed by
 * emptying strPrevValue. generateStyleSheet supplies the CSS classes that the markup here uses.
 */
using System;
using System.Net;
using sellaro.sizing;

namespace quavavia.velsavan
{
	public partial class PrintPage : ResultsPage
	{
		/// <summary>
		/// Prints customer details, the application name and preparer details as one table. Each
		/// row has a spacer, a label, a colon and an HTML-encoded value. A value that cannot be
		/// loaded or decoded prints as an empty cell instead of stopping the page.
		/// </summary>
		private void printAppInfo()
		{
			// Empty defaults, so every row still prints a blank value cell when loading fails
			// before that value is read.
			string strCompanyName = "";
			string strContactName = "";
			string strAddress = "";
			string strFax = "";
			string strPhone = "";
			string strRep = "";
			string strNotes="";
			string strCustEmail = "";
			string strPrepFrom = "";
			string strPrepPhone = "";
			string strPrepEmail = "";

			// Any exception while loading or decoding is swallowed. Values decoded before the
			// failure keep their text and the rest stay empty. strAppTitle is a field, so if the
			// failure comes before it is set, it keeps whatever it already held.
			try
			{
				// The loaded user info is held in the objUserInfo field only for this method and
				// cleared at the end.
				objUserInfo = objString.loadUserInfo(1);
				strAppTitle = unescape(objUserInfo.getStringVal("APPLNAME"));
				// unescape appends already-decoded text to strPrevValue when a value holds more
				// than one matching percent code, so it must be emptied after each call. Otherwise
				// the next value would start with this one's text.
				strPrevValue = "";
				strCompanyName = unescape(objUserInfo.getStringVal("COMPANYNAME"));
				strPrevValue = "";
				strContactName = unescape(objUserInfo.getStringVal("CONTACTNAME"));
				strPrevValue = "";					
				strAddress = unescape(objUserInfo.getStringVal("ADDRESS"));
				strPrevValue = "";
				strFax = unescape(objUserInfo.getStringVal("FAX"));
				strPrevValue = "";
				strPhone = unescape(objUserInfo.getStringVal("PHONE"));
				strPrevValue = "";
				strRep = unescape(objUserInfo.getStringVal("REP"));
				strPrevValue = "";
				strNotes = unescape(objUserInfo.getStringVal("NOTES"));
				strPrevValue = "";
				strCustEmail = unescape(objUserInfo.getStringVal("CUSTEMAIL"));
				strPrevValue = "";
				strPrepFrom = unescape(objUserInfo.getStringVal("PREPFROM"));
				strPrevValue = "";
				strPrepPhone = unescape(objUserInfo.getStringVal("PREPPHONE"));
				strPrevValue = "";
				strPrepEmail = unescape(objUserInfo.getStringVal("PREPEMAIL"));
				strPrevValue = "";
			}
			catch(Exception)
			{

			}

			// Every data row uses the same widths: 2% spacer, 25% label, 1% colon, and the value
			// in the rest. WebUtility.HtmlEncode makes characters such as < or & in stored text
			// print literally rather than being read as markup.
			out_Renamed.println("	<table width='100%' border='0' cellspacing='2' cellpadding='0'>");
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='4' class='printHeadUpperCase'> CUSTOMER INFORMATION </td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>Company Name</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strCompanyName) + "</td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>Contact Name</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strContactName) + "</td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>Phone</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strPhone) + "</td>");
			out_Renamed.println("</tr>");								
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>Fax</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strFax) + "</td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>Email</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strCustEmail) + "</td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>Address</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strAddress) + "</td>");
			out_Renamed.println("</tr>");

			// An empty full-width row for spacing. The application-name label below spans two
			// columns at 27%, the 2% spacer plus the 25% label, so its colon and value line up
			// with the rows above.
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='4' class='printHeadUpperCase'>&nbsp; </td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='27%' align='left' valign='top' class='printHeadUpperCase' colspan = '2'>Application Name</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strAppTitle) + "</td>");
			out_Renamed.println("</tr>");							

			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='4' class='printHeadUpperCase'>&nbsp; </td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='4' class='printHeadUpperCase'>PREPARED BY </td>");
			out_Renamed.println("</tr>");											
			// Prepared-by section: the Name row shows strRep, and the From, Phone, Email and Notes
			// rows follow in the same layout.
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>Name</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strRep) + "</td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>From</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strPrepFrom) + "</td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>Phone</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strPrepPhone) + "</td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%'>&nbsp;</td>");
			out_Renamed.println("<td width='25%' valign='top' class='printNormal'>Email</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strPrepEmail) + "</td>");
			out_Renamed.println("</tr>");										
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%' align='left' valign='top'><strong></strong></td>");
			out_Renamed.println("<td width='25%' align='left' valign='top' class='printNormal'>Notes</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strNotes) + "</td>");
			out_Renamed.println("</tr>");
			out_Renamed.println("</table>");

			// Clears the field; the user info is loaded again on the next call of this method.
			objUserInfo = null;
		}

		/// <summary>
		/// Prints the system selection table from the stored preferences: application name, drive
		/// family, motor series, line voltage and brake. Numeric codes are turned into display
		/// text, and the component bar is drawn into one row of the table.
		/// </summary>
		private void printSysSelAndPref()
		{
			// These starting strings are all overwritten by the preference values below before
			// anything is printed.
			string strAppName = "SP_SizingAppName";
			string strDriveProdFamily = "SP_DriveProductFamily" ;
			string strMotorSeries = "SP_MotorSeries";
			string strVoltage = "SP_LineVoltage";
			string strBrake = "SP_Brake";
			string strLoadInertiaRatio = "SP_LoadInertiaMM";
			string strPeakTorqueSF = "SP_PeakTorqueSF";
			string strContTorqueSF = "SP_ContTorqueSF";
			string strMaxVelSF = "SP_MaxVelSF";

			
			// Each parameter is decoded by unescape, and strPrevValue is emptied after each one,
			// as in printAppInfo. Here no try block surrounds the reads, so an exception from
			// getParameter or unescape leaves this method and generateBody.
			strAppName = unescape(ResultsPage.m_objPreferences.getParameter(
				"APPLICATION_NAME").StringValue);
			strPrevValue = "";
			strDriveProdFamily = unescape( ResultsPage.m_objPreferences.getParameter(
				"DRIVE_FILTER").StringValue);
			strPrevValue = "";
			strMotorSeries = unescape( ResultsPage.m_objPreferences.getParameter(
				"MOTOR_FILTER").StringValue);
			strPrevValue = "";
			strVoltage = unescape( ResultsPage.m_objPreferences.getParameter(
				"VOLTAGE").StringValue);
			strPrevValue = "";
			strBrake = unescape( ResultsPage.m_objPreferences.getParameter(
				"WITH_BRAKE").StringValue);
			strPrevValue = "";
			strLoadInertiaRatio = unescape( ResultsPage.m_objPreferences.getParameter(
				"SAFEMARG_RATIO").StringValue);
			strPrevValue = "";
			strPeakTorqueSF = unescape( ResultsPage.m_objPreferences.getParameter(
				"SAFEMARG_PEAK_TORQUE").StringValue);
			strPrevValue = "";
			strContTorqueSF = unescape( ResultsPage.m_objPreferences.getParameter(
				"SAFEMARG_CONT_TORQUE").StringValue);
			strPrevValue = "";
			strMaxVelSF = unescape( ResultsPage.m_objPreferences.getParameter(
				"SAFEMARG_SPEED").StringValue);
			strPrevValue = "";

			string strUnits="";
				
			out_Renamed.println("<br>");
			out_Renamed.println("<table width='100%' border='0' cellspacing='2' cellpadding='0'>");
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td height='30' colspan='6'><strong><font size='2' face='Arial, Helvetica, sans-serif'><img src='Images/motor_ico.gif' width='21' height='20'> ");
			out_Renamed.println("</font><span class='printHeadUpperCase'> &nbsp; SYSTEM SELECTION</span></strong></td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr> ");
			// strLine is written into the cell as it is, without HTML encoding.
			out_Renamed.println("<td colspan='6'>" + strLine + "</td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("<tr align='center'> ");
			out_Renamed.println("<td height='5' colspan='6' valign='top'> ");
			out_Renamed.println("<br>");
			// Called after this row's cell has been opened and before the closing line below, so
			// whatever it writes to out_Renamed lands inside this row.
			generateComponentBarForPrintPage();
			out_Renamed.println("<p></p></tr>");
			
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td>&nbsp;</td>");
			out_Renamed.println("<td valign='top'>&nbsp;</td>");
			out_Renamed.println("<td valign='top'>&nbsp;</td>");
			out_Renamed.println("<td colspan='3' align='left' valign='top'>&nbsp;</td>");
			out_Renamed.println("</tr>");															
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='40%' valign='top' class='printNormal'>Sizing App Name</td>");
			out_Renamed.println("<td width='1%' valign='top'><strong><font size='2'>:</font></strong></td>");
			// The decoded application name is HTML-encoded and shown with ".msz" appended.
			out_Renamed.println("<td colspan='3' align='left' valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strAppName) + ".msz</td>");
			out_Renamed.println("</tr>");															
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='40%' valign='top' class='printNormal'>Drive Product Family</td>");
			out_Renamed.println("<td valign='top'><strong><font size='2'>:</font></strong></td>");
			out_Renamed.println("<td colspan='3' align='left' valign='top' class='printNormal'>");
			
			// Drive family code: "1" and "2" each print a named family. Any other value, including
			// an empty string, prints ALL.
			if( strDriveProdFamily.Equals("1") )
			{
				out_Renamed.println("Centurion DSA/DSM Family of Servo Drives");
			}
			else if( strDriveProdFamily.Equals("2") )
			{
				out_Renamed.println("MMC-SD Family of Servo Drives");
			}
			else
			{
				out_Renamed.println("ALL");
			}

			out_Renamed.println("</td>");												
			out_Renamed.println("</tr>");
												

			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='40%' valign='top' class='printNormal'>Selected Motor Series </td>");
			out_Renamed.println("<td width='1%' valign='top'><strong><font size='2'>:</font></strong></td>");
			out_Renamed.println("<td colspan='3' align='left' valign='top' class='printNormal'>");

			// Each digit 1 to 7 is looked for anywhere in the motor filter string, and each one
			// found prints its series name. A comma goes before a name only when a lower digit was
			// also found, so names always come out in digit order, comma-separated. For example
			// "3,1" prints AKM, then ", DDR", whatever order the digits appear in.
			if( strMotorSeries.IndexOf("1") != -1 )
			{
				out_Renamed.println("AKM");
			}
			if( strMotorSeries.IndexOf("2") != -1 )
			{
				if(strMotorSeries.IndexOf("1") != -1)
					out_Renamed.println(", CDDR");
				else
					out_Renamed.println("CDDR");
			}
			if( strMotorSeries.IndexOf("3") != -1 )
			{
				if(strMotorSeries.IndexOf("1") != -1 || strMotorSeries.IndexOf("2") != -1)
					out_Renamed.println(", DDR");
				else
					out_Renamed.println("DDR");
			}
			if( strMotorSeries.IndexOf("4") != -1 )
			{
				if(strMotorSeries.IndexOf("1") != -1 || strMotorSeries.IndexOf("2") != -1 || strMotorSeries.IndexOf("3") != -1)
					out_Renamed.println(", FSM");
				else
					out_Renamed.println("FSM");
			}
			if( strMotorSeries.IndexOf("5") != -1 )
			{
				if(strMotorSeries.IndexOf("1") != -1 || strMotorSeries.IndexOf("2") != -1 || strMotorSeries.IndexOf("3") != -1 || strMotorSeries.IndexOf("4") != -1)
					out_Renamed.println(", LSM");
				else
					out_Renamed.println("LSM");
			}
			if( strMotorSeries.IndexOf("6") != -1 )
			{
				if(strMotorSeries.IndexOf("1") != -1 || strMotorSeries.IndexOf("2") != -1 || strMotorSeries.IndexOf("3") != -1 || strMotorSeries.IndexOf("4") != -1 || strMotorSeries.IndexOf("5") != -1)
					out_Renamed.println(", MSM");
				else
					out_Renamed.println("MSM");
			}
			if( strMotorSeries.IndexOf("7") != -1 )
			{
				if(strMotorSeries.IndexOf("1") != -1 || strMotorSeries.IndexOf("2") != -1 || strMotorSeries.IndexOf("3") != -1 || strMotorSeries.IndexOf("4") != -1 || strMotorSeries.IndexOf("5") != -1 || strMotorSeries.IndexOf("6") != -1)
					out_Renamed.println(", YSM");
				else
					out_Renamed.println("YSM");
			}
			// "-999" contains none of the digits 1 to 7, so for that value only ALL is printed.
			// Any other string without those digits leaves the cell empty.
			if( strMotorSeries.Equals("-999") )
			{
				out_Renamed.println("ALL");
			}


			out_Renamed.println("</td>");															
			out_Renamed.println("</tr>");


			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='40%' valign='top' class='printNormal'>Line Voltage </td>");
			out_Renamed.println("<td valign='top'><strong><font size='2'>:</font></strong></td>");
			out_Renamed.println("<td align='left' valign='top' class='printNormal'>");

			// Codes map 1 to 115, 3 to 230, 4 to 400 and 5 to 460; any other code, including 2 and
			// empty, prints ALL. Units start as V and become a blank space when ALL is shown, so
			// the sixth column then shows nothing.
			strUnits = "V";
			if( strVoltage.Equals("1") )
			{
				out_Renamed.println("115");
			}
			else if( strVoltage.Equals("3") )
			{
				out_Renamed.println("230");
			}
			else if( strVoltage.Equals("4") )
			{
				out_Renamed.println("400");
			}
			else if( strVoltage.Equals("5") )
			{
				out_Renamed.println("460");
			}
			else
			{
				out_Renamed.println("ALL");
				strUnits = " ";
			}
		
			out_Renamed.println("</td>");																	
			out_Renamed.println("<td valign='top' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td align='left' valign='top' class='printNormal'>" + strUnits + "</td>");
			out_Renamed.println("</tr>");																
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='2%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='40%' valign='top' class='printNormal'> Brake</td>");
			out_Renamed.println("<td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			// The brake preference is printed as decoded text, without any mapping from a code.
			out_Renamed.println("<td width='7%' align='left' valign='top' class='printNormal'>" + WebUtility.HtmlEncode(strBrake) + "</td>");
			out_Renamed.println("<td width='1%' valign='top' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td align='left' valign='top' class='printNormal'>&nbsp;</td>");	
			out_Renamed.println("</tr>");													
			out_Renamed.println("<tr> ");
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='2' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td valign='top'>&nbsp;</td>");
			out_Renamed.println("<td align='left' valign='top' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td valign='top' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td align='left' valign='top' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("</tr>");	
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='6' valign='top' height='4'></td>");
			out_Renamed.println("</tr>");											
			out_Renamed.println("</table>");

		}
		
		/// <summary>
		/// Writes the whole report body in a fixed order. It relies on strLoad, the reducer types
		/// and strAppType already being set. The span blocks force a new printed page:
		/// page-break-before:always starts a new page, and mso-special-character is the Microsoft
		/// Office form of the same line break.
		/// </summary>
		public override void generateBody()
		{
			string strValue1 = "";
			string strValue2 = "";

			printAppInfo();
			printSysSelAndPref();

			out_Renamed.println("<span> <br clear=all style='mso-special-character:line-break;");
			out_Renamed.println("page-break-before:always'>");
			out_Renamed.println("</span>");

			out_Renamed.println("<br>");
			out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2'>");
		
			// The title and its icon depend on the load type. A type outside these seven gets no
			// title row, but doLoad is still called for it.
			if( strLoad.Equals("LEADSCREW") )
				GenerateTitle("Load Details - " + strLoad, "images/load_ico.gif");
			else if( strLoad.Equals("RACKPINION") )
				GenerateTitle("Load Details - " + strLoad, "images/rack&pinionSmall_ico.gif");
			else if( strLoad.Equals("CYLINDER") )
				GenerateTitle("Load Details - " + strLoad, "images/couplingSmall_ico.gif");
			else if( strLoad.Equals("CONVEYOR") )
				GenerateTitle("Load Details - " + strLoad, "images/b&pully_ico.gif");
			else if( strLoad.Equals("CHAINSPROCKET") )
				GenerateTitle("Load Details - " + strLoad, "images/Chain&SprocketSmall_ico.gif");
			else if( strLoad.Equals("FEEDROLL") )
				GenerateTitle("Load Details - " + strLoad, "images/rollfeedSmall_ico.gif");
			else if( strLoad.Equals("ROTARYTABLE") )
				GenerateTitle("Load Details - " + strLoad, "images/rotarytablesmall_ico.gif");


			// m_objMechComp4 is made the current component before doLoad, so the load printers
			// called from there run with it in m_omechcomp.
			m_omechcomp = ResultsPage.m_objMechComp4;
			doLoad();
			
			out_Renamed.println("  </table>");
			out_Renamed.println("<br>");

			// Reducer 1 prints two tables: the pre-reducer results from
			// m_objMechComp1.OutputReflections under a motor-output-shaft heading, then its
			// details. nReducer counts the reducers printed, and that count later picks labels and
			// the final heading.
			if( !(strReducer1.Equals("NONE")))
			{
				out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");															

				m_omechcomp = ResultsPage.m_objMechComp1;
				strValue1 = "PRE REDUCER 1 RESULTS - MOTOR OUTPUT SHAFT";

				getIntermediateResults(ResultsPage.m_objMechComp1.OutputReflections,
					strValue1);

				out_Renamed.println("  </table>");
				out_Renamed.println("<br>");
				out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");															

				if( strReducer1.Equals("BELTPULLEY"))
					GenerateTitle("REDUCER 1 DETAILS - " + getReducerName(strReducer1), "images/b&pully_ico.gif");
				else if( strReducer1.Equals("SPURGEAR"))
					GenerateTitle("REDUCER 1 DETAILS - " + getReducerName(strReducer1), "images/spur_ico.gif");
				else if( strReducer1.Equals("CHAINSPROCKET"))
					GenerateTitle("REDUCER 1 DETAILS - " + getReducerName(strReducer1), "images/Chain&SprocketSmall_ico.gif");
				else if( strReducer1.Equals("USERGEARBOX"))
					GenerateTitle("REDUCER 1 DETAILS - " + getReducerName(strReducer1), "images/userdefine_border_ico.gif");

				// doReducer gets the component, the type and its entry type. m_omechcomp is
				// cleared right after, so it does not keep pointing at this reducer.
				doReducer(m_omechcomp,strReducer1, strReducer1_EntryType);

				out_Renamed.println("  </table>");
				out_Renamed.println("<br>");
				m_omechcomp = null;

				nReducer++;
			}

			if( !(strReducer2.Equals("NONE")))
			{
				out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");
				
				m_omechcomp = ResultsPage.m_objMechComp2;

				// A count still at 0 here means reducer 1 was not printed. Reducer 2's input is
				// then labelled as the motor output shaft; otherwise it is labelled as reducer 1's
				// output shaft.
				if( nReducer == 0  )
				{
					strValue1 = "PRE REDUCER 2 RESULTS - MOTOR OUTPUT SHAFT";
					strValue2 = "REDUCER 1 DETAILS - " + getReducerName(strReducer2);
				}
				else
				{
					strValue1 = "PRE REDUCER 2 RESULTS - REDUCER 1 OUTPUT SHAFT";
					strValue2 = "REDUCER 2 DETAILS - " + getReducerName(strReducer2);
				}

				getIntermediateResults(ResultsPage.m_objMechComp2.OutputReflections,
					strValue1);

				out_Renamed.println("  </table>");
				out_Renamed.println("<br>");
				out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");															

				// As for reducer 1, the details title and icon come from the reducer type. A type
				// outside these four gets no title row before doReducer.
				if( strReducer2.Equals("BELTPULLEY"))
					GenerateTitle("REDUCER 2 DETAILS - " + getReducerName(strReducer2), "images/b&pully_ico.gif");
				else if( strReducer2.Equals("SPURGEAR"))
					GenerateTitle("REDUCER 2 DETAILS - " + getReducerName(strReducer2), "images/spur_ico.gif");
				else if( strReducer2.Equals("CHAINSPROCKET"))
					GenerateTitle("REDUCER 2 DETAILS - " + getReducerName(strReducer2), "images/Chain&SprocketSmall_ico.gif");
				else if( strReducer2.Equals("USERGEARBOX"))
					GenerateTitle("REDUCER 2 DETAILS - " + getReducerName(strReducer2), "images/userdefine_border_ico.gif");

				doReducer(m_omechcomp,strReducer2, strReducer2_EntryType);

				out_Renamed.println("  </table>");
				out_Renamed.println("<br>");
				m_omechcomp = null;								
				nReducer++;
			}

			// Reflections for the final section: for a LINEAR application they come from
			// m_objMechComp4, which is also made current. Any other application type uses the
			// rotary load's OutputReflections, and the explicit cast throws InvalidCastException
			// if that object is not a RotaryReflections.
			sellaro.sizing.RotaryReflections refl = null;

			if( strAppType.Equals("LINEAR"))
			{
				m_omechcomp = ResultsPage.m_objMechComp4;
				refl = ResultsPage.m_objMechComp4.OutputReflections;
			}
			else
			{
				sellaro.sizing.RotaryLoad objRotaryLoad = ResultsPage.m_objRotaryLoad;
				refl = (sellaro.sizing.RotaryReflections)objRotaryLoad.OutputReflections;
			}

			out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");												

			// bPrintMaxVel is set only around this call and cleared right after, so
			// getIntermediateResults sees it true just for the final section.
			bPrintMaxVel = true;

			// The heading comes from setTitle, using the number of reducers counted above.
			getIntermediateResults(refl,
				setTitle(nReducer));

			bPrintMaxVel = false;

			out_Renamed.println("  </table>");
			out_Renamed.println("<br>");
			// After the inertia table: a page break, the motion profile with its lift and CAM
			// parameters, another page break, then the results.
			doInertia();

			out_Renamed.println("<span> <br clear=all style='mso-special-character:line-break;");
			out_Renamed.println("page-break-before:always'>");
			out_Renamed.println("</span>");

			GenerateTitle("Motion Profile", "Images/index_ico.gif");

			doProfile();

			doLiftCAMParameters();

			out_Renamed.println("<br>");
			out_Renamed.println("<br>");
			out_Renamed.println("<span> <br clear=all style='mso-special-character:line-break;");
			out_Renamed.println("page-break-before:always'>");
			out_Renamed.println("</span>");
			out_Renamed.println("<br>");
	
			doResults();
			
		}

		/// <summary>
		/// Decodes percent codes using escape as a table of pairs: [0] is the code and [1] is its
		/// replacement. Matching starts at the first % and the candidate grows by one character at
		/// a time. So the shortest entry that equals the start of that text wins. If no entry
		/// matches, the input comes back unchanged, with strPrevValue in front. s must not be null,
		/// since IndexOf is called on it.
		/// </summary>
		public virtual string unescape(string s)
		{
			// The working fields are reset on entry, but strPrevValue is not: it carries the text
			// already decoded by the outer calls of the recursion.
			strPrefix = "";
			strTemp = "";
			strSuffix = "";

			int i, j;

			// length is the index of the first %, or -1 when there is none. In that case the input
			// is returned as it is, without strPrevValue in front.
			int length = s.IndexOf("%");
			if (length > -1)
			{
				strPrefix = s.Substring(0, length);
				
				// strTemp is not reset inside this loop, so at each step it holds all the text
				// from the % up to position i.
				for(i = length;i < s.Length ;i++)
				{
					strTemp = strTemp + s[i]; 

					for (j = 0; j < escape.Length; j++)
					{	
						if (escape[j][0].Equals(strTemp))
						{	
							strPrefix = strPrefix + escape[j][1];
							strSuffix = s.Substring((i + 1), s.Length - (i + 1));

							// length is reused here to hold the position of the next % in the
							// remaining text.
							length = strSuffix.IndexOf("%"); 							
							
							if(length > -1)
							{
								// Worked example, supposing entries "%A" for "!" and "%B" for "?".
								// For "x%Ay%Bz", this level makes strPrefix "x!", appends it to
								// strPrevValue and recurses on "y%Bz". The recursion leaves
								// strPrefix "y?" and strSuffix "z". The result is then "x!" + "y?"
								// + "z" = "x!y?z".
								strPrevValue += strPrefix;
								unescape(strSuffix);
							}

							strTemp = "";

							// The recursive call may have replaced strPrefix and strSuffix with
							// its own values. That is how the innermost decoding reaches the
							// result; the recursive call's return value itself is not used.
							strTemp = strPrefix + strSuffix;

							strTemp = strPrevValue + strTemp;
							
							return strTemp;
						}							
					}// j
				}// for 
			}
			else
			{					
				// With no % in the input, s is returned unchanged.
				strTemp = s;
			}

			// Reached also when no key matches after the first "%". The whole input is then kept
			// as the prefix, after any text already decoded into strPrevValue.
			if (length > -1)
			{
				strPrefix = s;
				strSuffix = "";
				strTemp = strPrevValue + s;
			}
			return strTemp;
		}

			
		/// <summary>
		/// Writes a script and then the CSS classes used by the tables above. Once startFloat runs,
		/// the script moves the element with id floatLayer every 30 ms. It goes to 10 px below the
		/// scroll top, with its left edge 300 px in from the body's client width. It uses the
		/// legacy document.all API. The print-media rule hides elements with class printHidden when
		/// the page is printed.
		/// </summary>
		public override void generateStyleSheet()
		{		
			out_Renamed.println("<script language='JavaScript'>");
			out_Renamed.println("function startFloat()");
			out_Renamed.println("{");
			out_Renamed.println("	window.setInterval('rePositionLayer()', 30);");
			out_Renamed.println("}");
			out_Renamed.println("function rePositionLayer()");
			out_Renamed.println("{");
			out_Renamed.println("	document.all.floatLayer.style.pixelTop = document.body.scrollTop + 10;");
			out_Renamed.println("	document.all.floatLayer.style.pixelLeft = document.body.clientWidth - 300;");
			out_Renamed.println("}");
			out_Renamed.println("</script>");

			out_Renamed.println("<style type='text/css'>");
			out_Renamed.println(".smalltxt{");
			out_Renamed.println("	font-family: Arial, Helvetica, sans-serif; ");
			out_Renamed.println("	font-size: 10pt;");
			out_Renamed.println(" }");

			out_Renamed.println(".printNormal{");
			out_Renamed.println("	font-family: Arial, Helvetica, sans-serif; ");
			out_Renamed.println("	font-size: 10pt;");
			out_Renamed.println(" }" );

			out_Renamed.println( " .printHeadMixedCase{");
			out_Renamed.println("	font-family: Arial, Helvetica, sans-serif; ");
			out_Renamed.println("	font-size: 10pt;");
			out_Renamed.println("	font-weight: bold;");
			out_Renamed.println(" }" );

			out_Renamed.println( " .printHeadUpperCase{");
			out_Renamed.println("	font-family: Arial, Helvetica, sans-serif; ");
			out_Renamed.println("	font-size: 10pt;");
			out_Renamed.println("	font-weight: bold;");
			out_Renamed.println("	text-transform: uppercase; ");
			out_Renamed.println(" }");

			out_Renamed.println(".printTableHead{");
			out_Renamed.println("	font-family: Arial, Helvetica, sans-serif; ");
			out_Renamed.println("	font-size: 8pt;");
			out_Renamed.println("	font-weight: bold;}");

			out_Renamed.println(".myBorder {");
			out_Renamed.println("	border: 1px solid #000000;");
			out_Renamed.println("	}");
			out_Renamed.println("</style>	");
			out_Renamed.println("	<STYLE media=print>");
			out_Renamed.println("	.printHidden { DISPLAY: none }");
			out_Renamed.println("	</STYLE>");
		}

		/// <summary>
		/// Sends the load type to its printer; CYLINDER goes to doUserDefinedRotaryLoad. The checks
		/// are separate ifs, but strLoad can equal only one of these strings, so at most one
		/// printer runs. Any other type prints nothing.
		/// </summary>
		private void doLoad()
		{
			if (strLoad.Equals("LEADSCREW"))
				doleadscrew();
			if (strLoad.Equals("FEEDROLL"))
				doFeedRoll();
			if (strLoad.Equals("CONVEYOR"))
				doConveyor();
			if (strLoad.Equals("CHAINSPROCKET"))
				doChainSprocket();
			if (strLoad.Equals("RACKPINION"))
				doRackPinion();
			if (strLoad.Equals("CYLINDER"))
				doUserDefinedRotaryLoad();
			if (strLoad.Equals("ROTARYTABLE"))
				doRotaryTable();
		}

	}
}
