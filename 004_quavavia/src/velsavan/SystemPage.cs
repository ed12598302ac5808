/*
 * Builds a system-sizing HTML page from a sizing string, writing every line through the inherited
 * out_Renamed writer. setPageData turns the string into a preferences object, and generateBody
 * reads that object. generateBody copies a template file, then writes JavaScript that restores
 * saved choices into the page's radio groups, drop-downs and checkboxes. Outside product-set mode
 * it also fills the drive and voltage drop-downs and builds the motor-series checkboxes from
 * database tables. Main shows the call order: setPageData, initializePage, generateHTML, then
 * uninitializePage, which drops the preferences.
 */
namespace quavavia.velsavan
{
	using System;
	using System.Data;

	using sellaro.sizing;
	using sellaro.dal;

	using quavavia.accessories;

	[System.Runtime.InteropServices.ProgId("Sizing_Engine.SystemPage")]
	[ System.Runtime.InteropServices.ComVisible( true ) ]
	public class SystemPage : NordaZaTemplate
	{
		public static string SystemPageSizingString = "";

		/// <summary>
		/// Reader for the most recent template file; each generate method that copies a template
		/// replaces it.
		/// </summary>
		private SMFileReader smf;

		/// <summary>
		/// Set by setPageData. generateBody and generateMotorCheckboxesFromResultSet dereference
		/// it, so setPageData must run before them.
		/// </summary>
		private quavavia.accessories.MSPreferences m_objPref;
		private SizingStringFactory m_objStringFactory;
		
		private string strReducer1 = "", strReducer2 = "", strLoad = "", strShowAppType = "";

		public SystemPage(): base()
		{
		}

		public override String getOutputFileName()
		{
			return ( PresentationPath + "\\SystemSizing\\System.htm" );
		}

		public override void initializePage()
		{
			TemplateAttribute = 1;
		}

		public override void generateTabScript()
		{
			// The template text is written out unchanged; no values are substituted into it.
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\Template\\tabScript.htm");
			out_Renamed.println( smf.FileString );	
		}
        
		public override void generateTabBar()
		{
               
 	        smf = new SMFileReader(PresentationPath + "\\SystemSizing\\Template\\SystemTabBar.htm");
		    out_Renamed.println( smf.FileString );   
       
        }

		public override void generateBodyTag()
			{
				// The names r3, r2 and r1 match the radio groups that generateBody's script marks
				// as checked.
				out_Renamed.println("<body bgcolor='#FFFFFF' topmargin=0 leftmargin=0 onLoad = getLoadType();changeBMP('r3');changeBMP('r2');changeBMP('r1')>");
   		}

		public override void generateComponentBar()
		{		
		}

        public override void generateBody()
		{
			string strLoadType = "";
			string strRed1Type = "";

			string strRed2Type = "";
			string strDriveType = "";
			string strVoltage = "";//Goes into "Define Voltage" menu DropDown List

			string strWithBrake = "";

			string strAppName = "";

			// Every value read here comes from m_objPref, so generateBody needs setPageData to
			// have run first.
			strLoadType = m_objPref.getParameter("LOAD_TYPE").StringValue;
			strRed1Type = m_objPref.getParameter("REDUCER1_TYPE").StringValue;
			strRed2Type = m_objPref.getParameter("REDUCER2_TYPE").StringValue;
			strDriveType = m_objPref.getParameter("DRIVE_FILTER").StringValue;
			strVoltage = m_objPref.getParameter("VOLTAGE").StringValue;
			strWithBrake = m_objPref.getParameter("WITH_BRAKE").StringValue;
			strAppName = m_objPref.getParameter("APPLICATION_NAME").StringValue;

			string strTemplatePath = "";
			// Product-set mode reads its templates from Template_ProdSet and gets a shorter
			// script. It skips the entry-type lines and all database work.
			if (getAppLoadType() == PRODUCTSETLOAD)
			{
				strTemplatePath = PresentationPath + "\\SystemSizing\\Template_ProdSet\\";
			}
			else
			{
				strTemplatePath = PresentationPath + "\\SystemSizing\\Template\\";

			}
			smf = new SMFileReader(strTemplatePath + "SystemPage.htm" );
			out_Renamed.println( smf.FileString );	
			
			// Default Script <To be populated with data fetched from the query string>
			out_Renamed.println("<script language=JavaScript>");

			if (getAppLoadType() != PRODUCTSETLOAD)
			{
				out_Renamed.println("strRed1_EntryType= '" + jsString(m_objPref.getParameter("REDUCER1_ENTRYTYPE").StringValue) + "'");
				out_Renamed.println("strRed2_EntryType= '" + jsString(m_objPref.getParameter("REDUCER2_ENTRYTYPE").StringValue) + "'");
				// The cast truncates the stored float toward zero, so 2.7 is written as '2'.
				out_Renamed.println("intResults_ViewMode= '" +  ((int)m_objPref.getParameter("RESULTS_VIEWMODE").FloatValue) + "'");					
				out_Renamed.println("intResults_SortByField= '" +  ((int)m_objPref.getParameter("RESULTS_SORTFIELD").FloatValue) + "'");									
				out_Renamed.println("intResults_SortOrder= '" +  ((int)m_objPref.getParameter("RESULTS_SORTORDER").FloatValue) + "'");												
				out_Renamed.println("SelectedMotor_PartNo= '" + jsString(m_objPref.getParameter("MOTOR_PARTNO").StringValue) + "'");
				out_Renamed.println("SelectedDrive_PartNo= '" + jsString(m_objPref.getParameter("DRIVE_PARTNO").StringValue) + "'");
				out_Renamed.println("SelectedSystemVoltage= '" + jsString(m_objPref.getParameter("CURRENT_SYSVOLTAGE").StringValue) + "'");
				out_Renamed.println("</script>");
			}
			else
			{
				// This script block is left open so the voltage lines further down land in the
				// same block, which is closed at the end of the product-set branch.
				out_Renamed.println("SelectedSystemVoltage= '"+jsString(m_objPref.getParameter("CURRENT_SYSVOLTAGE").StringValue)+"'");		
				out_Renamed.println("intResults_ViewMode= '" +  ((int)m_objPref.getParameter("RESULTS_VIEWMODE").FloatValue) + "'");					
				out_Renamed.println("intResults_SortByField= '" +  ((int)m_objPref.getParameter("RESULTS_SORTFIELD").FloatValue) + "'");									
				out_Renamed.println("intResults_SortOrder= '" +  ((int)m_objPref.getParameter("RESULTS_SORTORDER").FloatValue) + "'");												
				out_Renamed.println("SelectedMotor_PartNo= '" + jsString(m_objPref.getParameter("MOTOR_PARTNO").StringValue) + "'");
				out_Renamed.println("SelectedDrive_PartNo= '" + jsString(m_objPref.getParameter("DRIVE_PARTNO").StringValue) + "'");
			}

			// If product set
			if (getAppLoadType() == PRODUCTSETLOAD)
			{
				out_Renamed.println("var objVoltage = document.getElementsByName('selectVoltage').item(0);");
				// In product-set mode only "3" and "6" get their own options, at indexes 0 and 1.
				// Any other voltage, including an empty one, selects index 2.
				if (strVoltage.Equals("3"))
				{
					out_Renamed.println("objVoltage.selectedIndex = 0");
				}
				else if (strVoltage.Equals("6"))
				{
					out_Renamed.println("objVoltage.selectedIndex =1");					
				}
				else 
				{
					out_Renamed.println("objVoltage.selectedIndex = 2");
				}
				out_Renamed.println("</script>");
				
			}
			else
			{
				//Loads Data from DB
				//Fills the combos for Drive Series and Voltage
				try
				{
					// An OleDbException here writes its message into the page as text, and the
					// preset script below is still written.
					generateComboFillScript();
				}
				catch(System.Data.OleDb.OleDbException e)
				{
					out_Renamed.println("Exception Caught: could not fill combo's fro database. Reason:" + e.Message);
				}
				
				out_Renamed.println("<script language='javascript'>");

				// Pre-filled

				// Load Type
				out_Renamed.println("var objLoadType = document.all.item('r3');");
				// The checked index does not follow the order of these tests: RACKPINION maps to 5
				// and FEEDROLL to 6. A value such as LEADSCREW checks index 1. An unrecognised
				// value checks no load-type radio at all.
				if (strLoadType.Equals("CYLINDER"))
					out_Renamed.println("objLoadType[0].checked = true");
				else if (strLoadType.Equals("LEADSCREW"))
					out_Renamed.println("objLoadType[1].checked = true");
				else if (strLoadType.Equals("RACKPINION"))
					out_Renamed.println("objLoadType[5].checked = true");
				else if (strLoadType.Equals("CONVEYOR"))
					out_Renamed.println("objLoadType[2].checked = true");
				else if (strLoadType.Equals("FEEDROLL"))
					out_Renamed.println("objLoadType[6].checked = true");
				else if (strLoadType.Equals("CHAINSPROCKET"))
					out_Renamed.println("objLoadType[3].checked = true");
				else if (strLoadType.Equals("ROTARYTABLE"))
					out_Renamed.println("objLoadType[4].checked = true");

				// Reducer 1
				out_Renamed.println("var objRed1Type = document.all.item('r1');");
				// Both reducer groups use the same map, NONE through USERGEARBOX to indexes 0
				// through 4. Unknown values leave the group unchecked.
				if (strRed1Type.Equals("NONE"))
					out_Renamed.println("objRed1Type[0].checked = true");
				else if (strRed1Type.Equals("BELTPULLEY"))
					out_Renamed.println("objRed1Type[1].checked = true");
				else if (strRed1Type.Equals("SPURGEAR"))
					out_Renamed.println("objRed1Type[2].checked = true");
				else if (strRed1Type.Equals("CHAINSPROCKET"))
					out_Renamed.println("objRed1Type[3].checked = true");
				else if (strRed1Type.Equals("USERGEARBOX"))
					out_Renamed.println("objRed1Type[4].checked = true");

				// Reducer 2
				out_Renamed.println("var objRed2Type = document.all.item('r2');");
				if (strRed2Type.Equals("NONE"))
					out_Renamed.println("objRed2Type[0].checked = true");
				else if (strRed2Type.Equals("BELTPULLEY"))
					out_Renamed.println("objRed2Type[1].checked = true");
				else if (strRed2Type.Equals("SPURGEAR"))
					out_Renamed.println("objRed2Type[2].checked = true");
				else if (strRed2Type.Equals("CHAINSPROCKET"))
					out_Renamed.println("objRed2Type[3].checked = true");
				else if (strRed2Type.Equals("USERGEARBOX"))
					out_Renamed.println("objRed2Type[4].checked = true");

				// Amplifier/Drive Series
				out_Renamed.println("var objDriveSeries = document.getElementsByName('selectDriveSeries').item(0);");
				// Only "1" and "-999" are matched; any other value, such as ALL, selects index 1.
				if (strDriveType.Equals("1"))
					out_Renamed.println("objDriveSeries.selectedIndex = 0");
				else if (strDriveType.Equals("-999"))
					out_Renamed.println("objDriveSeries.selectedIndex = 2");
				else
					out_Renamed.println("objDriveSeries.selectedIndex = 1");

				// Voltage
				out_Renamed.println("var objVoltage = document.getElementsByName('selectVoltage').item(0);");
				// "1", "3", "4" and "6" select indexes 0 to 3, and anything else selects index 4.
				// For example, a voltage of 230 selects index 4.
				if (strVoltage.Equals("1"))
					out_Renamed.println("objVoltage.selectedIndex = 0");
				else if (strVoltage.Equals("3"))
					out_Renamed.println("objVoltage.selectedIndex = 1");
				else if (strVoltage.Equals("4"))
					out_Renamed.println("objVoltage.selectedIndex = 2");
				else if (strVoltage.Equals("6"))
					out_Renamed.println("objVoltage.selectedIndex = 3");
					
				else
					out_Renamed.println("objVoltage.selectedIndex = 4");

				out_Renamed.println("var objBrake = document.getElementsByName('Brake');");
				// The test is case-sensitive, so only the exact text "Yes" checks the first Brake
				// button; "yes" or an empty value checks the second.
				if (strWithBrake.Equals("Yes"))
				{
					out_Renamed.println("objBrake[0].checked = true");
				}
				else
				{
					out_Renamed.println("objBrake[1].checked = true");
				}



				out_Renamed.println("</script>");
			}
		}

		/// <summary>
		/// Runs three queries on one connection, each ordered by its ID column. The drive and
		/// voltage results become options in a single script block, which is closed before the
		/// motor checkbox scripts, since those open their own blocks.
		/// </summary>
		private void generateComboFillScript()
		{
			sellaro.dal.StdDataAccess objDataAccess = null;
			System.Data.OleDb.OleDbDataReader Rs = null;
			string strSQL = null;
			
			out_Renamed.println("<Script language='javascript'>");
			out_Renamed.println("var arrOption;");
			objDataAccess = new StdDataAccess();
			objDataAccess.openConnection();

			strSQL = "select * from Pl_AmplifierFamily order by AmplifierFamilyID";
			Rs = objDataAccess.getDataReader(strSQL);
			fillComboFromResultSet("selectDriveSeries", Rs);

			strSQL = "select * from Pl_Voltage order by VoltageID";			
			Rs = objDataAccess.getDataReader(strSQL);
			fillComboFromResultSet("selectVoltage", Rs);

			out_Renamed.println("</Script>");

			strSQL = "select * from Pl_MotorFamily order by MotorFamilyID";
			Rs = objDataAccess.getDataReader(strSQL);

			generateMotorCheckboxesFromResultSet(Rs);

			Rs.Close();

			objDataAccess.closeConnection();
			Rs = null;
			objDataAccess= null;
		}

		/// <summary>
		/// Writes script that creates a checkbox plus a label for each motor family row, followed
		/// by an ALL box with value -999. It then writes onclick handlers. Checking ALL sets every
		/// family box to match it. Unchecking any family box clears ALL, and checking every family
		/// box sets ALL again.
		/// </summary>
		private void generateMotorCheckboxesFromResultSet(System.Data.OleDb.OleDbDataReader Rs)
		{
			int Value = 0;
			String Text = null, Filter = null;

			// The filter is matched by plain substring search on each row's ID, so a filter text
			// containing "-999" anywhere checks every family box.
			Filter = m_objPref.getParameter("MOTOR_FILTER").StringValue;

			out_Renamed.println("<Script language='javascript'>");
			out_Renamed.println("");
			out_Renamed.println(" /********* Script To generate Motor Series Checkboxes *********/");
			out_Renamed.println("");
			out_Renamed.println(" function getNewCheckBoxElement( vName, vValue) { ");
			out_Renamed.println("\tvar v_chkBox = document.createElement('INPUT'); ");
			out_Renamed.println("\tv_chkBox.type = 'CHECKBOX';");
			out_Renamed.println("\tv_chkBox.name = vName;");
			out_Renamed.println("\tv_chkBox.id = vName;");
			out_Renamed.println("\tv_chkBox.value = vValue;");
			out_Renamed.println("\treturn v_chkBox;");
			out_Renamed.println(" }");
			out_Renamed.println("");
			out_Renamed.println(" function getNewTextElement( vName ) { ");
			out_Renamed.println("\tvar vFont = document.createElement( 'FONT' );");
			out_Renamed.println("\tvFont.face = 'Arial';");
			out_Renamed.println("\tvFont.size = '2';");
			out_Renamed.println("\tvFont.className = 'desc';");
			out_Renamed.println("\tvFont.innerText = vName + '  ';");
			out_Renamed.println("\treturn vFont;");
			out_Renamed.println(" }");
			out_Renamed.println("");
			out_Renamed.println(" var v_motorOptions = document.getElementById('cellMotorOptions');");
			out_Renamed.println("");

			// The name list starts with room for seven families, grows when more rows are read
			// and is cut to the families read.
			string[] checkBoxNames = new string[7];
			int i = 0;
			
			while( Rs.Read() )
				{
					// Column 0 must hold a 32-bit integer for GetInt32 to succeed; column 1
					// becomes both the checkbox name and its label text.
					Value = Rs.GetInt32( 0 );
					Text = System.Convert.ToString(Rs[1]);

					if (i == checkBoxNames.Length)
						Array.Resize(ref checkBoxNames, checkBoxNames.Length * 2);
					checkBoxNames[i ++] = Text;

						out_Renamed.println(" v_motorOptions.appendChild( getNewCheckBoxElement( '" + Text + "', '" + Value + "') );");
						out_Renamed.println(" v_motorOptions.appendChild( getNewTextElement( '" + Text + "') );");

						if ( (Filter.IndexOf("" + Value) != -1) || (Filter.IndexOf("-999") != -1) )
							out_Renamed.println("document.forms[0]." + Text + ".checked = true; \n");
						else
							out_Renamed.println("document.forms[0]." + Text + ".checked = false; \n");
				}

			// After this cut the array holds exactly i names and no null slots, so each later loop
			// writes only real family names.
			Array.Resize(ref checkBoxNames, i);

			Value = -999;
			Text = "ALL";

			out_Renamed.println(" v_motorOptions.appendChild( getNewCheckBoxElement( '" + Text + "', '" + Value + "') );");
			out_Renamed.println(" v_motorOptions.appendChild( getNewTextElement( '" + Text + "') );");
			if (Filter.IndexOf("-999") != -1)
				out_Renamed.println("document.forms[0]." + Text + ".checked = true; \n");

			out_Renamed.println("");
			out_Renamed.println("</Script>");
			out_Renamed.println("");

			out_Renamed.println("<SCRIPT FOR='ALL' EVENT='onclick()'> ");
			out_Renamed.println("\tif( document.forms[0].ALL.checked ) {");

			// With names A, B and C this writes three lines that set A, B and C checked when ALL
			// is checked, and three that clear them when it is not.
			for (i = 0; i < checkBoxNames.Length; i ++)
				out_Renamed.println("\t\tdocument.forms[0]." + checkBoxNames[i] + ".checked = true;");

			out_Renamed.println("\t} else {");

			for (i = 0; i < checkBoxNames.Length; i ++)
				out_Renamed.println("\t\tdocument.forms[0]." + checkBoxNames[i] + ".checked = false;");

			out_Renamed.println("\t}");
			out_Renamed.println("</SCRIPT>");

			for (i = 0; i < checkBoxNames.Length; i ++)
			{
				out_Renamed.println("<SCRIPT FOR='" + checkBoxNames[i] + "' EVENT='onclick()'> ");
				out_Renamed.println("\tif( document.forms[0]." + checkBoxNames[i] + ".checked == false ) {");
				out_Renamed.println("\t\tdocument.forms[0].ALL.checked = false;");
				out_Renamed.println("\t}");

				out_Renamed.println("if(");
				// For names A, B and C this builds "(A checked)&&(B checked)&&(C checked)". With
				// no rows the outer loop never runs, so the index Length - 1 is never used on an
				// empty array.
				for (int j = 0; j < checkBoxNames.Length - 1; j ++)
				{
					out_Renamed.println("(document.forms[0]." + checkBoxNames[j] + ".checked == true)&&");
				}
				out_Renamed.println("(document.forms[0]." + checkBoxNames[checkBoxNames.Length - 1] + ".checked == true)");

				out_Renamed.println(")");
				out_Renamed.println("document.forms[0].ALL.checked = true;");

				out_Renamed.println("</SCRIPT>");
			}
		}

		/// <summary>
		/// Appends one option per row at the end of the named drop-down, then always adds a final
		/// ALL option with value -999.
		/// </summary>
		private void fillComboFromResultSet(string objComboName, System.Data.OleDb.OleDbDataReader Rs)
		{
			int Value = 0;
			String Text = null;
			out_Renamed.println("");
			out_Renamed.println(" /********* Script To Fill" + objComboName + " Object *********/");
			while( Rs.Read() )
			{
				// Convert.ToInt16 throws OverflowException for IDs outside the 16-bit range.
				Value = System.Convert.ToInt16(Rs[0]);
				Text = System.Convert.ToString(Rs[1]);

				if (objComboName.Equals("selectMotorSeries"))
				{
					Text += " Servo Motors";
				}

				// Voltage rows whose text is exactly "115/230" or "400/460" get no option, so
				// later options move up one index.
				if (objComboName.Equals("selectVoltage"))
				{
					if (Text.Equals("115/230"))
						continue;
					if (Text.Equals("400/460"))
						continue;
				}

				out_Renamed.println(" arrOption = new Option('" + Text + "', '" + Value + "', false, false);");
				out_Renamed.println(" document.forms[0]." + objComboName + ".options[document.forms[0]." + objComboName + ".length] = arrOption;");

			}
			out_Renamed.println(" arrOption = new Option('ALL', '-999', false, false);");
			out_Renamed.println(" document.forms[0]." + objComboName + ".options[document.forms[0]." + objComboName + ".length] = arrOption;");
		}

		private static string jsString(string value)
		{
			if (value == null)
				return "";
			System.Text.StringBuilder sb = new System.Text.StringBuilder(value.Length);
			foreach (char c in value)
			{
				if (c < 0x20 || c == '\'' || c == '"' || c == '\\' || c == '<' || c == '>' || c == '&' || c == '\u2028' || c == '\u2029')
					sb.Append("\\u").Append(((int)c).ToString("x4"));
				else
					sb.Append(c);
			}
			return sb.ToString();
		}

		public override void setPageData(string strSizingString)
		{
		    // The factory is given an empty second argument. Preference set 1 is loaded from it.
		    m_objStringFactory = new SizingStringFactory(strSizingString, "");

			try
			{
				m_objPref = (MSPreferences)m_objStringFactory.loadPreferences(1);
			}
			catch(System.Exception)
			{
				m_objPref = new MSPreferences(); // Default Preferences
			}
		}

		public override string getComponentName(int CompNo)
		{
			// Component numbers 1, 2, 4 and 7 map to the reducer, load and app-type fields. Any
			// other number, such as 3, returns "".
			if (CompNo == 1)
			{
				return strReducer1;
			}
			if (CompNo == 2)
			{
				return strReducer2;
			}
			if (CompNo == 4)
			{
				return strLoad;
			}
			
			if (CompNo == 7)
			{
				return strShowAppType;
			}

			return "";
		}

		public override void setPageParam(string Param)
		{
		}

		public override void uninitializePage()
		{
			// Setting these to null means generateBody must not run again until setPageData has
			// run again.
			m_objPref = null;
			m_objStringFactory	= null;

			// Resets the load type held by the base class to SIZINGLOAD, the mode in which
			// generateBody takes its full database-driven branch.
			setAppLoadType( NordaZaTemplate.SIZINGLOAD );
		}

        [STAThread]
		public static void Main(string[] args)
			{
				SystemPage CurrentPage = new SystemPage();

				// A sample sizing string in the format that SizingStringFactory reads, carrying
				// values such as LOAD_TYPE LEADSCREW and VOLTAGE 230.
				CurrentPage.setPageData("CmpSizeSelectorParameters=DATA0='sellaro.sizing.MSPreferences<>APPLICATION_NAME=1~Sample.siz~0~0~0~true<>VOLTAGE=1~230~0~0~0~true<>MOTOR_TYPE=1~SERVO~0~0~0~true<>REDUCER1_TYPE=1~NONE~0~0~0~true<>REDUCER2_TYPE=1~NONE~0~0~0~true<>REDUCER3_TYPE=1~NONE~0~0~0~true<>LOAD_TYPE=1~LEADSCREW~0~0~0~true<>PROFILE_TYPE=1~INDEXING~0~0~0~true<>APPLICATION_TYPE=1~LINEAR~0~0~0~true<>SHOW_IN_APPLICATION=1~HIDE~0~0~0~true<>SELECTION_TYPE=1~DATABASE~0~0~0~true<>MOTOR_FILTER=1~ALL~0~0~0~true<>DRIVE_FILTER=1~ALL~0~0~0~true<>SAFEMARG_PEAK_TORQUE=1~80~0~0~0~true<>SAFEMARG_CONT_TORQUE=1~80~0~0~0~true<>SAFEMARG_SPEED=1~80~0~0~0~true<>SAFEMARG_RATIO=1~100~0~0~0~true<>'#$@#!!#");

				CurrentPage.initializePage();

				CurrentPage.generateHTML();

				CurrentPage.uninitializePage();
    		}
	}
}
