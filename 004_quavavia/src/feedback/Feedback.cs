/*
 * Builds an HTML report listing each feedback type read from the database, with its encoder
 * resolution and derating factors for one motor part number. setPageData splits the incoming page
 * string into the part number and a sizing string. generateHTML calls GetFeedbackData, which fills
 * the per-encoder arrays from the database. Except on the quick-search page, it then calls
 * SetFeedbackOutput, which scales those counts through up to two reducers and the load to give
 * resolution at the load. The arrays, FeedbackCount and strUnitName are instance state shared by
 * these calls, and uninitializePage clears them between reports.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Runtime.InteropServices;
using sellaro.dal;
using sellaro.exception;
using sellaro.webcd;
using sellaro.units;
using sellaro.sizing;
using sellaro.mechanicalcomponent;
using quavavia.accessories;
using quavavia.mechanicalcomponent;
using quavavia.velsavan;
 
namespace quavavia.feedback
{
	/// <summary>
	/// The class is exposed to COM under this ProgId, so COM clients create it by that name and
	/// call its public members directly.
	/// </summary>
	[ProgId("Sizing_Engine.Feedback")]
	[ComVisible(true)]
	public class Feedback: NordaZaTemplate
	{
		#region DATAMEMBERS
		/// <summary>
		/// Holds the preferences loaded from the sizing string in SetFeedbackOutput, and is read
		/// only there.
		/// </summary>
		private MSPreferences m_objPreferences;
		private sellaro.sizing.MechanicalComponent m_objMechComp1;
		private sellaro.sizing.MechanicalComponent m_objMechComp2;
		private sellaro.sizing.MechanicalComponent m_objMechComp4;
		/// <summary>
		/// The default "NOTHING" means the full report is produced; only the value
		/// "QUICKSEARCHPAGE", set through setPageName, drops the load-side resolution column.
		/// </summary>
		private String strPageName = "NOTHING";
		/// <summary>
		/// Set by setPageData and parsed by SetFeedbackOutput into preferences and mechanical
		/// components.
		/// </summary>
		private String strSizingString = "";
		/// <summary>
		/// Stays empty unless the load branch in SetFeedbackOutput names a length unit; the column
		/// header falls back to "Counts/rev" when it is empty.
		/// </summary>
		private String strUnitName = "";
		private String strReducer1;
		private String strReducer2;
		private String strLoad;
		private String strAppType;
		/// <summary>
		/// Source unit for the derating values read from the database; each value is converted from
		/// this unit to the default unit before it is printed.
		/// </summary>
		public int DB_TORQUE_UNIT_ID = 3;
		
		/// <summary>
		/// Created anew on each SetFeedbackOutput call from strSizingString, so it reflects the
		/// last string passed to setPageData.
		/// </summary>
		internal SizingStringFactory objStringFact = null;
		/// <summary>
		/// One field is reused for the first reducer, the second reducer and the load factor in
		/// turn. Each stage overwrites it before multiplying it into EncoderRefl.
		/// </summary>
		float ReducerRatio = (float) 1.0;
		private float PI = (float) 3.141593;
		#endregion
		#region VARIABLEDECLARATION
		/// <summary>
		/// Static, so every instance shares one unit table. Each getUnitItem call is preceded by
		/// loadData for the same category number, so the table holds the right category when it is
		/// read.
		/// </summary>
		private static UnitEntity m_objEntity = new UnitEntity();

		String strMotorPartNo = "";
		/// <summary>
		/// Number of rows counted in PL_Feedback_Type by the last GetFeedbackData; every array loop
		/// runs from 1 to this value.
		/// </summary>
		int FeedbackCount = 0;
		/// <summary>
		/// The arrays are indexed from 1 and slot 0 is never used, so each array holds at most 9
		/// feedback entries.
		/// </summary>
		public String[] strEncoderName = new String[10];
		public int[] Encoder = new int[10];
		
		public Single [] EncoderDerateWithBrake = new Single[10];
		public Single [] EncoderDerateWithoutBrake = new Single[10];
		/// <summary>
		/// Resolution at the load output: Encoder[i] multiplied by both reducer ratios and the load
		/// factor. It is computed only by SetFeedbackOutput.
		/// </summary>
		public Single [] EncoderRefl = new Single[10];
		#endregion VARIABLEDECLARATION
        
		#region METHODS
		///<summary>Method to set the file name for writing the check report</summary>
		public override String getOutputFileName() 
		{ 
			// Each call writes to the same file, so the previous report is replaced.
			return PresentationPath + "\\SystemSizing\\Feedback.htm"; 
		}
		
		///<summary>Method that does Page Initialization</summary>
		public override void initializePage() 
		{
			// Clearing the part number here means a GetFeedbackData call made before setPageData
			// matches no motor, and all counts stay at their current values.
			strMotorPartNo="";
		}
		
		///<summary>Method that generates the Report as an HTML file</summary>
		public override void generateHTML() 
		{
			// opens the file anc clears all contents in it..
			OutputWriter = new CmpFileOutputWriter(getOutputFileName());
			((CmpFileOutputWriter) out_Renamed).openFile();

			// Start writing the output to the Results File. HTML output..
			out_Renamed.println("<html>"); 
			out_Renamed.println("<head>"); 
			out_Renamed.println("<title>Feedback Devices</title>"); 
			out_Renamed.println("<meta http-equiv='Content-Type' content='text/html; charset=iso-8859-1'>"); 
			out_Renamed.println("<link rel='stylesheet' href='template/NordaZaStyleSheet.css'type='text/css'>"); 
			out_Renamed.println("<style type='text/css'>"); 
			out_Renamed.println("<!--");
			out_Renamed.println(".txt {  font-family: 'Arial', 'Helvetica', 'sans-serif'; font-size: x-small; height: 18px}");
			out_Renamed.println(".smalltxt {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt};");
			out_Renamed.println(".mediumtxt {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 10pt};");
			out_Renamed.println(".chk {  height: 12px; width: 12px}");
			out_Renamed.println(".txtdisable {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt; background-color: DDDDDD}");
			out_Renamed.println(".fontsize {  font-family: 'Verdana', 'Arial', 'Helvetica', 'sans-serif'; font-size: xx-small}");
			out_Renamed.println(".fontsize1 {font-family: 'Verdana', 'Arial', 'Helvetica', 'sans-serif'; font-size: xx-small}");
			out_Renamed.println("-->"); 
			out_Renamed.println("</style>"); 
			out_Renamed.println("</head>"); 
			
			out_Renamed.println("");
			
			out_Renamed.println("<body bgcolor='#666666' text='#000000' topmargin='0' leftmargin='0' marginwidth='0' marginheight='0'>"); 
			out_Renamed.println("<form name='frmFeedback'>"); 
			out_Renamed.println("  <table width='500' border='0' cellspacing='0' cellpadding='0' height='39' align='center'>"); 
			out_Renamed.println("    <tr> "); 
			out_Renamed.println("      <td width='300' bgcolor='#666666' height='39'><b> <font size='4' face='Verdana'><font color='#FFFFFF' face='Arial, Helvetica, sans-serif'>Feedback Devices</font></font></b></td>");
			out_Renamed.println("      <td width='200' align='right' bgcolor='#666666'><img src='images/ms-sizelogo.gif' width='96' height='31'></td>");
			out_Renamed.println("    </tr>"); 
			out_Renamed.println("  </table>"); 
			// The start of first table..
			out_Renamed.println("  <table width='500' border='0' cellspacing='0' cellpadding='0' align='center'>"); 
			out_Renamed.println("    <tr>");
			out_Renamed.println("      <td width='100%' valign='top' bgcolor='#FFFFFF'> <table width='100%' border='0' cellspacing='0' cellpadding='0' bgcolor='666666'>"); 
			out_Renamed.println("          <tr valign='top'> "); 
			out_Renamed.println("  <td colspan='2'> <table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println(" <tr> "); 
			out_Renamed.println(" <td width='10' height='1' ></td>"); 
			out_Renamed.println(" <td height='1' valign='bottom'> <table width='100%' border='0' cellspacing='0' cellpadding='0'>"); 
			out_Renamed.println(" <tr>"); 
			out_Renamed.println(" <td><img src='images/siz_tabgap.gif' width='100%' height='1'></td>"); 
			out_Renamed.println(" </tr>"); 
			out_Renamed.println(" </table></td>"); 
			out_Renamed.println(" <td width='8' height='1' align='right' ></td>"); 
			out_Renamed.println(" </tr>"); 
			out_Renamed.println(" <tr> "); 
			out_Renamed.println(" <td width='10' valign='top' height='7' bgcolor='666666'><img src='images/siz_curveleft.gif' width='10' height='7'></td>");
			out_Renamed.println(" <td height='7' bgcolor='F6F6F6' valign='top' align='right'></td>"); 
			out_Renamed.println("   <td align='right' width='10' valign='top' height='7' bgcolor='666666'><img src='images/siz_curveright.gif' width='10' height='7'></td>"); 
			out_Renamed.println("  </tr>"); 
			out_Renamed.println("   </table></td>"); 
			out_Renamed.println("          </tr>"); 
			out_Renamed.println("        </table>"); 
			// Start of second table..
			out_Renamed.println("        <table width='100%' border='0' align='center' cellpadding='2' cellspacing='1' dwcopytype='CopyTableRow'>"); 
			out_Renamed.println("          <tr bgcolor='#E7D8F3'> "); 
			out_Renamed.println("            <td height='16' colspan='5' valign='middle' class='mediumtxt'><font face='Arial, Helvetica, sans-serif' size='2'><strong> "); 
			out_Renamed.println("              Feedback Details</strong></font></td>"); 
			out_Renamed.println("          </tr>"); 
			out_Renamed.println("          <tr bgcolor='#666666'>");
			out_Renamed.println("            <td height='22'width='144' rowspan='2'><font color='#FFFFFF' size='2' face='Arial, Helvetica, sans-serif' class='fontsize1'>Feedback Type</font></td>"); 
			out_Renamed.println("            <td height='22' width='105' rowspan='2'><div align='center'><font color='#FFFFFF' size='2' face='Arial, Helvetica, sans-serif' class='fontsize1'>Resolution (Counts/rev)<br>");
			out_Renamed.println("              [at motor output]</font></div></td>"); 

			// This header cell stays open while GetFeedbackData and SetFeedbackOutput run. Neither
			// method writes to the output, so the cell's content resumes correctly at the script
			// below.
			if(!strPageName.Equals("QUICKSEARCHPAGE"))
			{
				out_Renamed.println("            <td  width='100' rowspan='2'><div align='center'><font color='#FFFFFF' size='2' face='Arial, Helvetica, sans-serif' class='fontsize1'>Resolution<br>");
			}
			
			// This call must come before SetFeedbackOutput, which scales Encoder[], and before the
			// row loop, which prints the arrays.
			GetFeedbackData();

			// Skipping SetFeedbackOutput on the quick-search page leaves EncoderRefl and
			// strUnitName uncomputed, which is safe only because that page never prints them.
			if(!strPageName.Equals("QUICKSEARCHPAGE"))
				SetFeedbackOutput();
			
			if(!strPageName.Equals("QUICKSEARCHPAGE"))
			{
				out_Renamed.println("              <script language='JavaScript'>");

				// strUnitName is filled by SetFeedbackOutput just above. An empty name, as for a
				// cylinder load, gives "(Counts/rev)"; otherwise the header reads, for example,
				// "(Counts/mm)".
				if(strUnitName.Equals(""))
					out_Renamed.println("					document.writeln('(Counts/rev)');");
				else
					out_Renamed.println("					document.writeln('(Counts/" + strUnitName + ")');");

				out_Renamed.println("              </script>");
				out_Renamed.println(" <br>[at load output]</font></div></td>");
			}

			// Show the derating factor...
			out_Renamed.println("<td colspan='2'><div align='center'><font color='#FFFFFF' size='2' face='Arial, Helvetica, sans-serif' class='fontsize1'>Derating factor<br>(");
			// The category is loaded before it is looked up. The unit named in the header is the
			// same default unit the derating values are converted to in the row loop, so the
			// header and the numbers agree.
			m_objEntity.loadData(10);
			out_Renamed.println(m_objEntity.getUnitItem(sellaro.units.UnitSelection.getDefaultUnitID(10), 10).UnitName);
			out_Renamed.println(")</font></div>");
			out_Renamed.println("<tr bgcolor='#666666'>"); 
			out_Renamed.println(" <td width='77'align='center'><font color='#FFFFFF' size='2' face='Arial, Helvetica, sans-serif' class='fontsize1'>Encoder only</font></td>"); 
			out_Renamed.println("<td width='74'align='center'><font color='#FFFFFF' size='2' face='Arial, Helvetica, sans-serif' class='fontsize1'>Encoder and Brakes </font></td>"); 
			out_Renamed.println(" </tr>"); 


			// .. end of derating factor show..
			out_Renamed.println(" </td>"); 

			
			out_Renamed.println(" </tr>"); 
			
			// Rows alternate background colour: odd rows use #CED3CE and even rows use #EFEFEF, so
			// row 1 is grey-green and row 2 is light grey.
			for(int i=1; i<=FeedbackCount; i++)
			{
				String strbgcolor="#CED3CE";
				
				if(i%2==0)
					strbgcolor="#EFEFEF";

				out_Renamed.println("          <tr> "); 
				out_Renamed.println("            <td height='22'width='144' bgcolor='" + strbgcolor+"'><font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'>" + strEncoderName[i] +"</font></td>"); 
				out_Renamed.println("            <td height='22' width ='105'align='center' bgcolor='"+ strbgcolor +"' > <font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt' color='#0000BB'> "); 
				out_Renamed.println("              </font><font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> "); 
				out_Renamed.println("              <script language='JavaScript'>");

				// A zero count prints NA. Zero is also what remains when GetFeedbackData found no
				// cross-reference row for this encoder and motor.
				if(Encoder[i] == 0)
					out_Renamed.println("					document.writeln('NA');");
				else
					out_Renamed.println("					document.writeln(" + Encoder[i] +");");
				
				out_Renamed.println("			</script>");
				out_Renamed.println("         </font></td>");
				if(!strPageName.Equals("QUICKSEARCHPAGE"))
				{
					out_Renamed.println("            <td width='100' height='22' align='center' bgcolor='"+ strbgcolor +"'>");
					out_Renamed.println("               <font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");
					out_Renamed.println("              <script language='JavaScript'>");

					// EncoderRefl is a float, so a fractional resolution such as 0.4 is written
					// into the script as is.
					if(EncoderRefl[i] == 0)
						out_Renamed.println("					document.writeln('NA');");
					else
						out_Renamed.println("					document.writeln(" + EncoderRefl[i]+");");

					out_Renamed.println("			</script> ");
					out_Renamed.println("			</font>");
					out_Renamed.println("         </td>");
				}

				out_Renamed.println(" <td width='77'  bgcolor='"+ strbgcolor +"' ><div align='center'>");
				out_Renamed.println("<font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");
				out_Renamed.println("<script language='JavaScript'>");
				UnitConverter objUnitConv = new UnitConverter();
				quavavia.velsavan.ResultsPage objMSTemplate = new quavavia.velsavan.ResultsPage();
				// Derating values are printed even when zero, with no NA check. GetFormattedString
				// is given 0 as its second argument for both columns.
				String strDeratingFact = objMSTemplate.GetFormattedString(objUnitConv.ConvertUnit(EncoderDerateWithoutBrake[i], 10, DB_TORQUE_UNIT_ID, 10, UnitSelection.getDefaultUnitID(10)), 0);
				out_Renamed.println("document.writeln(" + strDeratingFact +");");
				out_Renamed.println("</script>");
				out_Renamed.println("</font></div></td>");
				out_Renamed.println(" <td width='74' bgcolor='"+ strbgcolor +"'><div align='center'>");
				out_Renamed.println("<font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");
				out_Renamed.println("<script language='JavaScript'>");
				// Same conversion as the column before, applied to the with-brake derating value.
				String strDeratingFactBrake = objMSTemplate.GetFormattedString(objUnitConv.ConvertUnit(EncoderDerateWithBrake[i], 10, DB_TORQUE_UNIT_ID, 10, UnitSelection.getDefaultUnitID(10)), 0);
				out_Renamed.println("document.writeln(" + strDeratingFactBrake + ");"); 
				out_Renamed.println("</script>");
				out_Renamed.println("</font></div></td>");
				out_Renamed.println("          </tr>");
			}

			out_Renamed.println("        </table>		");
			
			out_Renamed.println("		"); 
			// First extra row in the table with less padding..
			out_Renamed.println("        <table width='100%' cellpadding='0' cellspacing='0'>  "); 
			out_Renamed.println("          <tr bgcolor='#FFFFFF' id='ExtRow' name='ExtRow'> "); 
			out_Renamed.println("            <td height='16' colspan='5' valign='middle' class='fontsize' size='1'>&nbsp;</td>"); 
			out_Renamed.println("          </tr>		  "); 
			out_Renamed.println("        </table>");
			out_Renamed.println("        <table width='100%' cellpadding='0' cellspacing='0'>");
			out_Renamed.println("          <tr> "); 
			out_Renamed.println("            <td width='10' valign='top' height='7' bgcolor='666666'><img src='images/siz_curveleftdown.gif' width='10' height='7'></td>");
			out_Renamed.println("            <td colspan='5' height='7' bgcolor='F6F6F6' valign='top' align='right'></td>"); 
			out_Renamed.println("            <td align='right' width='10' valign='top' height='7' bgcolor='666666'><img src='images/siz_curverightdown.gif' width='10' height='7'></td>"); 
			out_Renamed.println("          </tr>");
			out_Renamed.println("        </table> </td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("</table>");
			out_Renamed.println("</form>");
			out_Renamed.println("</body>");
			out_Renamed.println("</html>");  
			((CmpFileOutputWriter) out_Renamed).closeFile();  
		}
		
		///<summary>Method that fetches the application data</summary>
		public virtual void GetFeedbackData()
		{
			// These locals are declared outside the try block so that the finally block can close
			// the reader and connection whatever happens.
			sellaro.dal.StdDataAccess objDal = null;
			OleDbDataReader objOleDbDataReader = null;
			String SELECTQUERY = null;

			try
			{
				objDal            = new sellaro.dal.StdDataAccess();

				objDal.openConnection();

				SELECTQUERY  = "SELECT * FROM PL_Feedback_Type";
				
				objOleDbDataReader   = objDal.getDataReader(SELECTQUERY);

				// The count comes from a separate call rather than from the reader. The loop below
				// then reads exactly that many rows without checking Read's result.
				FeedbackCount = objDal.getCount("PL_Feedback_Type");	// Compute the no of feedback.
				
				// The name at position i is stored in slot i, and the next loop looks up EncoderID
				// = i. The code therefore pairs the i-th row of PL_Feedback_Type with encoder ID
				// i.
				for(int i = 1 ; i <= FeedbackCount; i++)
				{
					objOleDbDataReader.Read();
					strEncoderName[i] = Convert.ToString(objOleDbDataReader["FeedbackName"]);
				}

				for(int i = 1 ; i <= FeedbackCount; i++)
				{
					objOleDbDataReader = null;

					// Single quotes in the part number are doubled so they stay inside the SQL
					// string literal. For example, O'B becomes O''B.
					SELECTQUERY  = "SELECT * FROM MotorData INNER JOIN MotorEncoderXRef ON " +
						"MotorData.MotorID = MotorEncoderXRef.MotorID WHERE MotorEncoderXRef." + 
						"EncoderID=" + i + " AND MotorData.Partnumber='" + strMotorPartNo.Replace("'", "''") + "'";
				
					objOleDbDataReader   = objDal.getDataReader(SELECTQUERY);
				
					// When no row matches, the slots for this encoder keep their current values:
					// zero after uninitializePage, which the report shows as NA for the count.
					if (!objOleDbDataReader.Read())
					{
						continue;
					}
					else
					{
						// Only the first matching row is used; any further rows for the same motor
						// and encoder are ignored.
						Encoder[i] = Convert.ToInt32(objOleDbDataReader["Counts"]);
						EncoderDerateWithBrake[i] = Convert.ToSingle(objOleDbDataReader["DeratingWithBrake"]);
						EncoderDerateWithoutBrake[i] = Convert.ToSingle(objOleDbDataReader["Derating"]);
					}
				}				
			}
			catch (OleDbException odExp)
			{
				// Only OleDbException is wrapped into DataException; other exceptions pass through
				// unchanged after the finally block runs.
				throw new sellaro.exception.DataException(odExp);
			}
			finally
			{
				// Closing happens in the order reader first, then connection. An OleDbException
				// during either step is ignored so it cannot hide the original exception.
				try
				{
					objOleDbDataReader.Close();
					objDal.closeConnection();
				}
				catch(OleDbException)
				{}

				objOleDbDataReader = null;
				objDal = null;
			}
		}
		
		///<summary>Method that calculates the resolution in motors,actuator and feed roll </summary>
		public virtual void SetFeedbackOutput()
		{
			try	
			{
				// Preferences and mechanical components are all decoded from the sizing string set
				// by setPageData; an empty string reaches this factory unchanged.
				objStringFact = new SizingStringFactory(strSizingString, "");
				m_objPreferences = new MSPreferences();
				
				m_objPreferences = (MSPreferences)objStringFact.loadPreferences(1);
				
				strReducer1 = m_objPreferences.getParameter("REDUCER1_TYPE").StringValue; 
				strReducer2 = m_objPreferences.getParameter("REDUCER2_TYPE").StringValue; 
				strLoad = m_objPreferences.getParameter("LOAD_TYPE").StringValue; 
				strAppType = m_objPreferences.getParameter("APPLICATION_TYPE").StringValue;	
				// calculate the reducer is one then
				if(!(strReducer1.Equals("NONE")))
				{
					m_objMechComp1	= objStringFact.loadMechanicalComponent(1, 1);

					if(strReducer1.Equals("BELTPULLEY"))
						ReducerRatio = m_objMechComp1.getSIValue("DN_DIAMETER") / m_objMechComp1.getSIValue("DR_DIAMETER");	
					else if(strReducer1.Equals("CHAINSPROCKET"))
					{
						// A chain sprocket can be given either by diameters or by tooth counts;
						// RATIO_TYPE picks which pair forms the ratio.
						if(m_objMechComp1.getStringValue("RATIO_TYPE").Equals("DIAMETER"))
						{
							ReducerRatio = m_objMechComp1.getSIValue("DNSP_DIAMETER") / m_objMechComp1.getSIValue("DRSP_DIAMETER");	
						}
						else 
						{
							ReducerRatio = m_objMechComp1.getSIValue("DRIVEN_TEETH_NO") / m_objMechComp1.getSIValue("DRIVER_TEETH_NO");	
						}
					}
					else if(strReducer1.Equals("SPURGEAR"))
						ReducerRatio = m_objMechComp1.getSIValue("DN_GEAR_NO_OF_TEETH") / m_objMechComp1.getSIValue("DR_GEAR_NO_OF_TEETH");	
					else if(strReducer1.Equals("USERGEARBOX"))
						ReducerRatio = m_objMechComp1.getSIValue("REDUCTION_RATIO");
				}
				else
				{
					ReducerRatio = (float) 1.0;
				}
				
				for(int i = 1; i<=FeedbackCount; i++)
				{	
					// This loop assigns rather than multiplies, so it resets EncoderRefl from
					// Encoder on every call. The later loops then multiply onto this value.
					EncoderRefl[i] = (Encoder[i]*ReducerRatio);	
				}

				// calculate the reducer is Two..
				if(!strReducer2.Equals("NONE"))
				{
					m_objMechComp2	= objStringFact.loadMechanicalComponent(1, 2);

					if(strReducer2.Equals("BELTPULLEY"))
						ReducerRatio = m_objMechComp2.getSIValue("DN_DIAMETER") / m_objMechComp2.getSIValue("DR_DIAMETER");		
					else if(strReducer2.Equals("CHAINSPROCKET"))
					{
						if(m_objMechComp2.getStringValue("RATIO_TYPE").Equals("DIAMETER"))
						{
							ReducerRatio = m_objMechComp2.getSIValue("DNSP_DIAMETER") / m_objMechComp2.getSIValue("DRSP_DIAMETER");	
						}
						else 
						{
							ReducerRatio = m_objMechComp2.getSIValue("DRIVEN_TEETH_NO") / m_objMechComp2.getSIValue("DRIVER_TEETH_NO");	
						}
					}
					else if(strReducer2.Equals("SPURGEAR"))
						ReducerRatio = m_objMechComp2.getSIValue("DN_GEAR_NO_OF_TEETH") / m_objMechComp2.getSIValue("DR_GEAR_NO_OF_TEETH");	
					else if(strReducer2.Equals("USERGEARBOX"))
						ReducerRatio = m_objMechComp2.getSIValue("REDUCTION_RATIO");
				}
				else
				{
					ReducerRatio = (float) 1.0;
				}
				
				for(int i = 1; i<=FeedbackCount; i++)
				{
					EncoderRefl[i] =(EncoderRefl[i] * ReducerRatio);
				}

				if(strAppType.Equals("ROTARY"))
				{
				}
				else
				{
					// The load component is loaded only for non-rotary applications. The load
					// branches below call methods on it.
					m_objMechComp4 = objStringFact.loadMechanicalComponent(1, 4);
				}

				int nUnitID = 0;
				
				// Load components are read with getValue, not getSIValue, and the unit name comes
				// from the same parameter's unit ID. The resulting counts-per-length therefore
				// match the unit the pitch or diameter was entered in.
				if(strLoad.Equals("CYLINDER"))
				{
					ReducerRatio = (float) 1.0;
				}
				else if (strLoad.Equals("LEADSCREW"))
				{
					// Counts per unit of travel equal counts per turn divided by pitch. For
					// example, 2000 counts with a pitch of 5 gives 400.
					ReducerRatio = (1 / m_objMechComp4.getValue("PITCH"));
					m_objEntity.loadData(26);
					nUnitID = ((MSLeadScrew)m_objMechComp4).getUnitID("PITCH");
					strUnitName = m_objEntity.getUnitItem(nUnitID, 26).UnitName;
					// Only the part of the pitch unit's name before the first "/" is kept as the
					// travel unit. The name must contain "/", or Substring receives a length of
					// -1.
					strUnitName = strUnitName.Substring(0, strUnitName.IndexOf("/"));
				}
				else if(strLoad.Equals("RACKPINION"))
				{
					// One pinion turn moves the rack by π times the diameter. For example, 2000
					// counts with a diameter of 20 gives 2000 / (3.141593 × 20), about 31.8 counts
					// per length unit.
					ReducerRatio =  (1 / (PI * m_objMechComp4.getValue("DIAMETER_PINION")));
					m_objEntity.loadData(1);
					nUnitID = ((sellaro.mechanicalcomponent.RackPinion)m_objMechComp4).getUnitID("DIAMETER_PINION");
					strUnitName = m_objEntity.getUnitItem(nUnitID, 1).UnitName;

				}
				else if (strLoad.Equals("CONVEYOR"))
				{
					// A conveyor, a feed roll and a chain sprocket load each use π times the
					// driver diameter as the travel per turn, just as the rack and pinion does.
					ReducerRatio = (1 / (PI * m_objMechComp4.getValue("DRIVER_DIAMETER")));
					m_objEntity.loadData(1);
					nUnitID = ((sellaro.mechanicalcomponent.Conveyor)m_objMechComp4).getUnitID("DRIVER_DIAMETER");
					strUnitName = m_objEntity.getUnitItem(nUnitID, 1).UnitName;
				}
				else if (strLoad.Equals("FEEDROLL"))
				{
					ReducerRatio  = (1 / (PI * m_objMechComp4.getValue("DRIVER_DIAMETER")));
					m_objEntity.loadData(1);
					nUnitID = ((sellaro.mechanicalcomponent.FeedRoll)m_objMechComp4).getUnitID("DRIVER_DIAMETER");
					strUnitName = m_objEntity.getUnitItem(nUnitID, 1).UnitName;
				}
				else if (strLoad.Equals("CHAINSPROCKET"))
				{
					ReducerRatio = (1 / (PI * m_objMechComp4.getValue("DRSP_DIAMETER")));
					m_objEntity.loadData(1);
					nUnitID = ((sellaro.mechanicalcomponent.ChainSprocket)m_objMechComp4).getUnitID("DRSP_DIAMETER");
					strUnitName = m_objEntity.getUnitItem(nUnitID, 1).UnitName;
				}

				// This loop applies the load factor to the value left after both reducers; a
				// cylinder load leaves it unchanged by multiplying by 1.
				for(int i = 1 ; i <= FeedbackCount; i++)
					EncoderRefl[i] = (EncoderRefl[i] * ReducerRatio);
			}
			catch (Exception)
			{}
		}
	
		///<summary>Method that fetches the page from the page download stream and set values to variables </summary>
		public override void setPageData(String strFeedback) 
		{
			// The input starts with a 14-character prefix, followed by the part number and then
			// "MotorPartEND". For example, with part number AB12 the marker sits at index 18, so
			// characters 14 to 17 are taken.
			strMotorPartNo = strFeedback.Substring(14,strFeedback.IndexOf("MotorPartEND")-14);
			// The offset 26 is the 14-character prefix plus the 12 characters of "MotorPartEND".
			// For AB12 the sizing string therefore starts at index 30 and runs to the end.
			strSizingString= strFeedback.Substring(26+strMotorPartNo.Length);
		}
		/// <summary>Method to set Uninitialize Page specific variables</summary>
		public override void uninitializePage()
		{
			// strUnitName is reset so the next report's header falls back to Counts/rev unless
			// SetFeedbackOutput sets a unit again.
			strMotorPartNo = "";
			strUnitName = "";
			
			// Only entries 1 to FeedbackCount are cleared, which must happen before FeedbackCount
			// is reset to 0. The derating arrays are cleared along with them.
			for(int i = 1; i<=FeedbackCount; i++)
			{
				strEncoderName[i] = "";
				Encoder[i] = 0;
				EncoderRefl[i] = 0;
				EncoderDerateWithBrake[i] = 0;
				EncoderDerateWithoutBrake[i] = 0;
			}

			FeedbackCount = 0;
		}
		///<summary>Method that sets the page name</summary>
		/// <param name="str">the page name</param>
		public virtual void setPageName(String str)
		{
			// Read at several points in generateHTML, so it must be set before that call to take
			// effect.
			strPageName = str;
		}

		/// <summary>Retrieves the feedback count from the database for the selected motor.</summary>
		/// <returns>Returns the count.</returns>
		public virtual int GetFeedbackCount()
		{
			// This is the number of rows counted in PL_Feedback_Type by the last GetFeedbackData.
			// It is 0 before that call and after uninitializePage.
			return FeedbackCount;
		}
		///<summary>Retrieves the unit name associated with the load.</summary>
		/// <returns>Returns the name of the unit</returns>
		public virtual String GetUnitName() 
		{
			// Filled by SetFeedbackOutput, so it stays empty on the quick-search page and for
			// cylinder loads.
			return strUnitName;
		}
		#endregion
	}
}
