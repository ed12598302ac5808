/*
 * Builds the HTML and JavaScript of a selection page where the user picks a drive and motor either
 * through database filters (voltage, drive, motor, brake) or by typing user-defined ratings and
 * torque/speed points. setPageData parses a sizing string into preference and user-defined objects
 * and copies preference values into fields. generateBody writes the scripts and the form, and
 * PaintSelectionPage emits the controls plus the script that presets them from those objects. On
 * load, the emitted PopulateCombo fills the lists and cascades voltage to drive to motor. Main
 * shows the call order: initializePage, setPageData, page generation, uninitializePage.
 */
using System;

using quavavia.accessories;
using sellaro.webcd;
using sellaro.sizing;
using sellaro.units;

namespace quavavia.velsavan
{
	/// <summary>
	/// SelectionPage Class
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(true), System.Runtime.InteropServices.ProgId("Sizing_Engine.SelectionPage")]
	public class SelectionPage : NordaZaTemplate
	{
		/// <summary>
		/// Preferences parsed from the sizing string in setPageData, or a fresh default
		/// MSPreferences when parsing fails; its parameters fill the str* fields below.
		/// </summary>
		private MSPreferences	m_objPref;
		/// <summary>
		/// User-defined drive and motor values; PaintSelectionPage reads FloatValue, StringValue
		/// and UnitID from it to preset every user-defined control, and setPageData replaces a
		/// failed load with a new empty instance.
		/// </summary>
		private PriraTorUserDefinedApp m_objUserPref;

		/// <summary>
		/// Created anew on each setPageData and handed to getUnitInfoString, whose result is
		/// written into each emitted UnitInfo constructor call.
		/// </summary>
		private UnitEntity	m_objUnitEntity;

		/// <summary>
		/// Accumulates decoded text across recursive unescape calls; unescape only ever appends to
		/// it, so PaintSelectionPage clears it right before unescaping MOTOR_NAME.
		/// </summary>
		private string strPrevValue			= "";
		/// <summary>
		/// Working buffers of unescape, kept as instance fields rather than locals; unescape resets
		/// strTemp, strPrefix and strSuffix on entry but not strPrevValue.
		/// </summary>
		private string strTemp				= "";
		private string strPrefix			= "";
		private string strSuffix			= "";

		/// <summary>
		/// Preference values copied out in setPageData. The reducer, load and show-in-application
		/// strings are returned by getComponentName; voltage, the two filters, selection type and
		/// brake flag preset the database controls in PaintSelectionPage.
		/// </summary>
		private string strReducer1,strReducer2,strReducer3,strLoad,strAppType,strShowAppType,
						strSelectionType,strMotorFilter,strDriveFilter,strVoltage,
						strWithBrake;
		/// <summary>
		/// Application name returned by getAppName: the APPLICATION_NAME preference, or the base
		/// class name when preferences fail to load.
		/// </summary>
		private string m_strAppName;

		public static bool		isValidated			= true;
		/// <summary>
		/// Pairs of percent-escape sequence and the character it stands for, scanned in order by
		/// unescape. The first key spans two escapes, so a CR LF pair collapses into a single
		/// space.
		/// </summary>
		private static string[][] escape = new string[][]
   {
    new string[]{"%0D%0A"," "},
    new string[]{"%3B",";"},
    new string[]{"%20"," "},
    new string[]{"%2C",","},
    new string[]{"%7E","~"},
    new string[]{"%5E","^"},
    new string[]{"%21","!"},
    new string[]{"%24","$"},
    new string[]{"%25","%"},
    new string[]{"%26","&"},
    new string[]{"%28","("},
    new string[]{"%29",")"},
    new string[]{"%23","#"},
    new string[]{"%60","`"},
    new string[]{"%27","'"},
    new string[]{"%22","\""},
    new string[]{"%3A",":"},
    new string[]{"%3C","<"},
    new string[]{"%3E",">"},
    new string[]{"%3F","?"},
    new string[]{"%7B","{"},
    new string[]{"%7D","}"},
    new string[]{"%5B","["},
    new string[]{"%5D","]"},
    new string[]{"%5C","\\"},
    new string[]{"%7C","|"}
   };

		/// <summary>
		/// Constructs the handle for each HTML page
		/// </summary>
		public SelectionPage()
		{
		}

		/// <summary>
		/// Gets the output file name for the HTML page
		/// </summary>
		public override string getOutputFileName()
		{
			// PresentationPath comes from the base class; the fixed relative part places the
			// output under its SystemSizing folder using a Windows path separator.
			return PresentationPath + @"\SystemSizing\SelectionPage.htm";
		}

		/// <summary>
		/// Sets the attributes for the templates
		/// </summary>
		public override void initializePage()
		{
			// Only sets the template attribute the base class reads; no page data exists yet, so
			// setPageData must follow before the body is generated.
			TemplateAttribute  = 7;
		}

		/// <summary>
		/// Gets the BRG / REDUCER combo name / load for each HTML page eg REDUCER / BRG / LOAD
		/// </summary>
		public override string getComponentName(int CompNo)
		{
			// Maps slot numbers to preference strings: 1 to 3 the three reducer types, 4 the load
			// type, 7 the show-in-application value; 5, 6 and any other number give an empty
			// string. After a failed preference load, slots 1 to 4 keep whatever the fields held
			// before, which on a fresh instance is null.
			if(CompNo == 1) 
				return strReducer1;
			else if(CompNo == 2) 
				return strReducer2;
			else if(CompNo == 3) 
				return strReducer3;
			else if(CompNo == 4) 
				return strLoad;
			else if(CompNo == 7)
				return strShowAppType;
			else
				return "";
		}

		/// <summary>
		/// Returns the name chosen in setPageData; null if setPageData has not run yet.
		/// </summary>
		public override string getAppName()
		{
			return m_strAppName;
		}
		public override void generateBodyTag()
		{
			// Wires two emitted script functions to the page: AppPageKeyPress on every key press
			// and PopulateCombo once loading ends, by which time the later script blocks that
			// define PopulateCombo and its helpers have been parsed.
			out_Renamed.println("<body bgcolor='#FFFFFF' topmargin=0 leftmargin=0 onkeydown=javascript:AppPageKeyPress() onload='javascript:PopulateCombo()'>");
		}

		/// <summary>
		/// Generates the HTML body for the sizing pages
		/// </summary>
		public override void generateBody()
		{
			// The inline code below calls EditCombo, UnitInfo and AddToComboArray, which no inline
			// block here defines, so these includes must stay ahead of it.
			out_Renamed.println("<script language=JavaScript src='CreateEditComboObject.js'></script>");
			out_Renamed.println("<script language=JavaScript src='webcdintf.js'></script>");
			out_Renamed.println("<SCRIPT language=javascript>");
			out_Renamed.println("        UniqueNeeded=false;");
			out_Renamed.println("        InitializeComponentArrays(1,'SELECTION');");
			// Last unit index of the four torque/speed unit combos 7 to 10; PaintSelectionPage
			// overwrites them with the stored units, and PrefUnitComboChange reads and updates
			// them as its conversion source.
			out_Renamed.println("        var UserUnit7=0;");
			out_Renamed.println("        var UserUnit8=0;");
			out_Renamed.println("        var UserUnit9=0;");
			out_Renamed.println("        var UserUnit10=0;");
			out_Renamed.println("");
			// Key handler using the window.event model: backspace (8) is cancelled by zeroing
			// keyCode; Ctrl with A, N, O, S or P, and Alt with A, each cancel the default action
			// and pass a file command to the host by navigating to a WebCDBroker: URL.
			out_Renamed.println("function AppPageKeyPress()");
			out_Renamed.println("{");
			out_Renamed.println("	var key = window.event.keyCode;");
			out_Renamed.println("	if(key == 8)");
			out_Renamed.println("	{");
			out_Renamed.println("		window.event.keyCode = 0;");
			out_Renamed.println("	}");
			out_Renamed.println("	if(event.ctrlKey)");
			out_Renamed.println("	{");
			out_Renamed.println("		if(event.keyCode == 65)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileAbout()';");
			out_Renamed.println("		}");
			out_Renamed.println("		if(event.keyCode == 78)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileNew()';");
			out_Renamed.println("		}");
			out_Renamed.println("		if(event.keyCode == 79)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileOpen()';");
			out_Renamed.println("		}");
			out_Renamed.println("		if(event.keyCode == 83)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileSave()';");
			out_Renamed.println("		}");
			out_Renamed.println("		if(event.keyCode == 80)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFilePrint()';");
			out_Renamed.println("		}");
			out_Renamed.println("\t }");
			out_Renamed.println("	if(event.altKey)");
			out_Renamed.println("	{");
			out_Renamed.println("		if(event.keyCode == 65)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileSaveAs()';");
			out_Renamed.println("		}");
			out_Renamed.println("\t }");
			out_Renamed.println("}");
			out_Renamed.println("</SCRIPT>");
			
			// The form name frmSelection is repeated in every EditCombo constructor and every
			// document.frmSelection reference of the emitted script, so renaming it means changing
			// all of them.
			out_Renamed.println("<form name='frmSelection'>");
			out_Renamed.println("<CENTER>");
			// Controls are written inside the form so the emitted scripts can reach them through
			// document.frmSelection.elements; CreateWebCDIntfHandle is emitted after them, once
			// every control exists.
			PaintSelectionPage();
			out_Renamed.println("<script>");
			out_Renamed.println("   CreateWebCDIntfHandle();");
			out_Renamed.println("</script>");
			out_Renamed.println("</CENTER>");
			out_Renamed.println("</form>");
		}

		/// <summary>
		/// Loads the page data
		/// </summary>
		public override void setPageData(string LoadPageSizingString)
		{
			// The factory parses the whole sizing string; both data sets are read from it below,
			// each in its own try, so a failure in one does not discard the other.
			SizingStringFactory objFactory = new SizingStringFactory(LoadPageSizingString, "");
			m_objUnitEntity				   = new UnitEntity();

			// Get unit values from preferences
			try
			{
				// An invalid cast, a failed load or a failing getParameter lookup all land in the
				// catch; fields already assigned before the failure keep their values there.
				m_objPref	= (MSPreferences)objFactory.loadPreferences(1);

				strReducer1		= m_objPref.getParameter("REDUCER1_TYPE").StringValue;
				strReducer2		= m_objPref.getParameter("REDUCER2_TYPE").StringValue;
				strReducer3		= m_objPref.getParameter("REDUCER3_TYPE").StringValue;
				strLoad			= m_objPref.getParameter("LOAD_TYPE").StringValue;
				strAppType		= m_objPref.getParameter("APPLICATION_TYPE").StringValue;
				strShowAppType  = m_objPref.getParameter("SHOW_IN_APPLICATION").StringValue;
				strSelectionType= m_objPref.getParameter("SELECTION_TYPE").StringValue;
				strMotorFilter	= m_objPref.getParameter("MOTOR_FILTER").StringValue;
				strDriveFilter	= m_objPref.getParameter("DRIVE_FILTER").StringValue;
				strVoltage		= m_objPref.getParameter("VOLTAGE").StringValue;
				strWithBrake	= m_objPref.getParameter("WITH_BRAKE").StringValue;
				m_strAppName	= m_objPref.getParameter("APPLICATION_NAME").StringValue;
			}
			catch(Exception)
			{
				// Fallback: a default MSPreferences supplies the values painting needs, but the
				// reducer and load fields are not reassigned, so getComponentName then returns
				// their earlier values.
				m_objPref		= new MSPreferences();
				strAppType		= m_objPref.getParameter("APPLICATION_TYPE").StringValue;
				strShowAppType	= m_objPref.getParameter("SHOW_IN_APPLICATION").StringValue;
				strSelectionType= m_objPref.getParameter("SELECTION_TYPE").StringValue;
				strMotorFilter	= m_objPref.getParameter("MOTOR_FILTER").StringValue;
				strDriveFilter	= m_objPref.getParameter("DRIVE_FILTER").StringValue;
				strVoltage		= m_objPref.getParameter("VOLTAGE").StringValue;
				strWithBrake	= m_objPref.getParameter("WITH_BRAKE").StringValue;
				// In the fallback the name comes from the base class instead of the preferences.
				m_strAppName	= base.getAppName();
			}

			try
			{
				// Loaded independently of the preferences; any exception yields an empty
				// user-defined app so the painting code still has an object to query.
				m_objUserPref	= objFactory.loadUserDefinedApp(1);
			}
			catch(Exception)
			{
				m_objUserPref	= new PriraTorUserDefinedApp();
			}

		}

		/// <summary>
		/// Sets the parameter with the page name
		/// </summary>
		public override void setPageParam(string Param)
		{
		}

		/// <summary>
		/// Displays the HMTL page for the selection page
		/// </summary>
		private void PaintSelectionPage()
		{

			// Outer frame: a title row, then a cell holding the database-selection block and the
			// user-defined block, each headed by one of the two MotorPref radio buttons.
			out_Renamed.println("<table width='100%' border='1' cellspacing='0' cellpadding='0' bordercolor='#AEAEAE'>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("  <td><font face='Arial, Helvetica, sans-serif' size='2'><b>&nbsp;Enter Selection Parameters</b></font></td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("  <td>");
			out_Renamed.println("      <table width='98%' border='0' align='right' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("        <tr>");
			out_Renamed.println("          <td valign='top' align='right'>");
			out_Renamed.println("            <table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("              <tr>");
			// The first MotorPref radio (item 0) is database mode and is checked in the markup;
			// ChangeSelectionType, ApplySelection and the preset script refer to the radios by
			// this position.
			out_Renamed.println("\t\t\t\t   <td width='2%'><input type='radio' name='MotorPref' value='radiobutton' checked onClick=JavaScript:ChangeSelectionType();></td>");
			out_Renamed.println("                <td colspan='3'><font color='#000000' face='Verdana, Arial, Helvetica, sans-serif' size='1'>Select from Database</font></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr>");
			out_Renamed.println("				   <td>&nbsp;</td>");
			out_Renamed.println("                <td width='75%'>");
			out_Renamed.println("                  <table width='100%' align='left' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("                    <tr>");
			out_Renamed.println("                      <td width='25%%'><font face='Arial, Helvetica, sans-serif' size='1'>Operating Voltage</font></td>");
			out_Renamed.println("                      <td width='25%' align='left'><font face='Arial, Helvetica, sans-serif' size='1'>Drive</font>");
			out_Renamed.println("                      </td>");
			populateArrays();
			out_Renamed.println("                      <td width='25%' align='left'><font face='Arial, Helvetica, sans-serif' size='1'>Motor</font></td>");
			out_Renamed.println("                      <td width='25%'>&nbsp;</td>");
			out_Renamed.println("                    </tr>");
			out_Renamed.println("                    <tr>");
			out_Renamed.println("                      <td width='25%'>");
			// The voltage, drive and motor selects start empty; PopulateCombo fills them on load,
			// and onChange chains ChangeDrive and ChangeMotor so each choice refills the next
			// list.
			out_Renamed.println("                        <select name='VOLTAGE' class='combo' onChange=javascript:ChangeDrive(this.value)>");
			out_Renamed.println("                        </select></font></td>");
			out_Renamed.println("                      <td width='25%' align='left'><font face='Arial, Helvetica, sans-serif' size='1'>");
			out_Renamed.println("                        <select name='DRIVE_FILTER' class='combo'  onChange=javascript:ChangeMotor(this.value)>");
			out_Renamed.println("                        </select></font></td>");
			out_Renamed.println("                      <td width='25%'><font face='Arial, Helvetica, sans-serif' size='1'>");
			out_Renamed.println("                        <select name='MOTOR_FILTER' class='combo'>");
			out_Renamed.println("                        </select>");
			out_Renamed.println("                        </font></td>");
			// The brake box is checked or cleared from strWithBrake inside PopulateCombo.
			out_Renamed.println("                      <td width='25%' align='left'><input type='checkbox' name='WITH_BRAKE'><font face='Arial, Helvetica, sans-serif' size='1'>&nbsp;With Brake</font></td>");
			out_Renamed.println("                    </tr>");
			out_Renamed.println("                  </table>");
			out_Renamed.println("                </td>");
			out_Renamed.println("                <td colspan='2'>&nbsp;</td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("            </table>");

			out_Renamed.println("            <table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("              <tr>");
			out_Renamed.println("                <td colspan='2'>&nbsp;</td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr>");
			// The second MotorPref radio (item 1) selects user-defined mode.
			out_Renamed.println("                <td width='2%'><input type='radio' name='MotorPref' value='radiobutton' onClick=JavaScript:ChangeSelectionType();></td>");
			out_Renamed.println("                <td><font color='#000000' face='Verdana, Arial, Helvetica, sans-serif' size='1'>User Defined Selection</font></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr>");
			out_Renamed.println("                <td rowspan='3' width='2%'>&nbsp;</td>");
			out_Renamed.println("                <td>");
			out_Renamed.println(@"<table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println(@"  <tr>");
			out_Renamed.println(@"    <td width=18%><font face='Arial, Helvetica, sans-serif' size='1'>Drive</font></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"    <td width=18%><font face='Arial, Helvetica, sans-serif' size='1'>Drive Type</font></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"    <td width=18%><font face='Arial, Helvetica, sans-serif' size='1'>Cont. Current</font></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"    <td width=18%><font face='Arial, Helvetica, sans-serif' size='1'>Peak Current</font></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"  </tr>");
			out_Renamed.println(@"  <tr>");
			out_Renamed.println(@"    <td>");
			// DRIVE_NAME and DRIVE_SIZE form a second cascade: choosing a series refills the sizes
			// through ChangeDriveSize, and choosing a size copies that model's currents into
			// combos 5 and 6 through ChangeDriveType.
			out_Renamed.println(@"                	  <select name='DRIVE_NAME' class='combo' onchange=javascript:ChangeDriveSize(this.value)>");
			out_Renamed.println(@"                	  </select>");
			out_Renamed.println(@"    </td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"    <td>");
			out_Renamed.println(@"                	  <select name='DRIVE_SIZE' class='combo' onchange=javascript:ChangeDriveType(this.value)>");
			out_Renamed.println(@"                	  </select>");
			out_Renamed.println(@"    </td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"                    <td align='left'><script>");
			// The UnitInfo built for unit 19 is kept in CurrentUnitData, and the peak-current
			// combo just after reuses it. Each EditCombo gets the form name, a field name, a
			// unit-field name and the unit data, is registered with AddToComboArray, and is then
			// painted.
			out_Renamed.println(@"                                      	CurrentUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, 19) +");"); //CURRENT_UNIT
			out_Renamed.println(@"                			LoadObjCombo5 = new EditCombo( 'frmSelection', 'DRIVE_CONTINUOUS_CURRENT', 'unitDRIVE_CONTINUOUS_CURRENT', CurrentUnitData, '0', '', '');");
			out_Renamed.println(@"                		AddToComboArray(0,'LoadObjCombo5');");
			out_Renamed.println(@"                			LoadObjCombo5.PaintMe('LoadObjCombo5');");
			out_Renamed.println(@"                    </script></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"                	<td> <script>");
			// Same CurrentUnitData as combo 5, with an extra 'Amps' argument that the other combos
			// leave empty.
			out_Renamed.println(@"                    			LoadObjCombo6 = new EditCombo( 'frmSelection', 'DRIVE_PEAK_CURRENT', 'unitDRIVE_PEAK_CURRENT', CurrentUnitData, '0', 'Amps', '');");
			out_Renamed.println(@"                    			AddToComboArray(0,'LoadObjCombo6');");
			out_Renamed.println(@"                    			LoadObjCombo6.PaintMe('LoadObjCombo6');");
			out_Renamed.println(@"                	</script></td>");
			out_Renamed.println(@"    <td>");
			// Hidden drive frequency, filled from the user-defined data and enabled or disabled
			// together with the other user-defined fields.
			out_Renamed.println(@"                	  <Input class=textboxstyle TYPE=hidden  name='DRIVE_FREQ' value='0.0' size=8>");
			out_Renamed.println(@"    </td>");
			out_Renamed.println(@"  </tr>");

			out_Renamed.println(@"  <tr>");
			out_Renamed.println(@"    <td><font face='Arial, Helvetica, sans-serif' size='1'>Motor Name</font></td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"    <td><font face='Arial, Helvetica, sans-serif' size='1'>Motor Inertia&nbsp;</font></td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"    <td><font face='Arial, Helvetica, sans-serif' size='1'>Cont. Current</font></td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"    <td><font face='Arial, Helvetica, sans-serif' size='1'>Peak Current</font></td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"  </tr>");
			out_Renamed.println(@"  <tr>");
			// Free-text motor name, capped at 25 characters; its stored value is written back
			// through unescape and jsString further down.
			out_Renamed.println(@"    <td align='left'><INPUT class=textboxstyle TYPE=text name='MOTOR_NAME' value='USERDEFINED' size=12 MAXLENGTH='25'></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"                	<td align='left'><script>");
			// LengthUnitData is a single JavaScript variable reassigned before each combo, so each
			// constructor receives the UnitInfo built just before it, whatever unit number that
			// one uses.
			out_Renamed.println(@"                				LengthUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, 11) +");");
			out_Renamed.println(@"                			LoadObjCombo4 = new EditCombo( 'frmSelection', 'MOTOR_INERTIA', 'unitMOTOR_INERTIA', LengthUnitData, '0', '', '');");
			out_Renamed.println(@"                		AddToComboArray(0,'LoadObjCombo4');");
			out_Renamed.println(@"                			LoadObjCombo4.PaintMe('LoadObjCombo4');");
			out_Renamed.println(@"                	 </script></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"                    <td align='left'><script>");
			out_Renamed.println(@"                                      	CurrentUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, 19) +");"); //CURRENT_UNIT
			// Combos are numbered by handle, not screen order: 1 and 2 motor currents, 3
			// MAX_SPEED, 4 MOTOR_INERTIA, 5 and 6 drive currents, 7 to 10 the torque/speed units.
			// The scripts below address them by these numbers.
			out_Renamed.println(@"                			LoadObjCombo1 = new EditCombo( 'frmSelection', 'MOTOR_CONTINUOUS_CURRENT', 'unitMOTOR_CONTINUOUS_CURRENT', CurrentUnitData, '0', '', '');");
			out_Renamed.println(@"                        			AddToComboArray(0,'LoadObjCombo1');");
			out_Renamed.println(@"                			LoadObjCombo1.PaintMe('LoadObjCombo1');");
			out_Renamed.println(@"                 	</script></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"                    <td align='left'><script>");
			out_Renamed.println(@"                			LoadObjCombo2 = new EditCombo( 'frmSelection', 'MOTOR_PEAK_CURRENT', 'unitMOTOR_PEAK_CURRENT', CurrentUnitData, '0', '', '');");
			out_Renamed.println(@"                			AddToComboArray(0,'LoadObjCombo2');");
			out_Renamed.println(@"                			LoadObjCombo2.PaintMe('LoadObjCombo2');");
			out_Renamed.println(@"                 	</script></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"  </tr>");
			out_Renamed.println(@"  <tr>");
			out_Renamed.println("    <td><font face='Arial, Helvetica, sans-serif' size='1'>Max Speed&nbsp;</font></td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"    <td>&nbsp;</td>");
			out_Renamed.println(@"  </tr>");
			out_Renamed.println(@"  <tr>");
			out_Renamed.println(@"                	<td align='left'><script>");
			out_Renamed.println(@"                				LengthUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity , 4) +");");
			out_Renamed.println(@"                			LoadObjCombo3 = new EditCombo( 'frmSelection', 'MAX_SPEED', 'unitMAX_SPEED', LengthUnitData, '0', '', '');");
			out_Renamed.println(@"                			AddToComboArray(0,'LoadObjCombo3');");
			out_Renamed.println(@"                			LoadObjCombo3.PaintMe('LoadObjCombo3');");
			out_Renamed.println(@"                	</script></td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"    <td align='left'>&nbsp;</td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"    <td align='left'>&nbsp;</td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"    <td align='left'>&nbsp;</td>");
			out_Renamed.println(@"    <td width=2%>&nbsp;</td>");
			out_Renamed.println(@"  </tr>");
			out_Renamed.println("</table>");

			out_Renamed.println(@"                </td>");
			out_Renamed.println(@"              </tr>");
			out_Renamed.println(@"              <tr>");
			out_Renamed.println(@"                <td height='15'>&nbsp;</td>");
			out_Renamed.println(@"              </tr>");
			out_Renamed.println(@"              <tr>");
			out_Renamed.println(@"                <td align='left' valign='top' height='15'><font face='Verdana, Arial, Helvetica, sans-serif' size='1'>Torque/Speed Definition</font></td>");
			out_Renamed.println(@"              </tr>");
			out_Renamed.println(@"              <tr>");
			out_Renamed.println(@"                <td>&nbsp;</td>");
			out_Renamed.println(@"                <td>");
			out_Renamed.println(@"                        <table width='100%' border='0' cellpadding='0' cellspacing='0'>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                            <td colspan='4'><font face='Verdana, Arial, Helvetica, sans-serif' size='1'>Cont. Torque</font></td>");
			out_Renamed.println(@"                            <td>&nbsp;</td>");
			out_Renamed.println(@"                            <td colspan='2'><font face='Verdana, Arial, Helvetica, sans-serif' size='1'>Peak Torque</font></td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                            <td colspan='3' height='10'><font size='1' face='Arial, Helvetica, sans-serif'><b>Torque</b></font></td>");
			out_Renamed.println(@"                            <td><font size='1' face='Arial, Helvetica, sans-serif'><b>Speed</b></font></td>");
			out_Renamed.println(@"                            <td></td>");
			out_Renamed.println(@"                            <td><font size='1' face='Arial, Helvetica, sans-serif'><b>Torque</b></font></td>");
			out_Renamed.println(@"                            <td><font size='1' face='Arial, Helvetica, sans-serif'><b>Speed</b></font></td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                           <td colspan='3'><script>");
			out_Renamed.println(@"							LengthUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity , 10) +");"); //TORQUE_UNIT
			// Unit combos 7 to 10 are painted with PaintComboOnly; their change handler calls
			// PrefUnitComboChange with the prefix of the four boxes it converts and the combo's
			// own number. Inside the verbatim string each doubled quote emits one double quote
			// into the JavaScript.
			out_Renamed.println(@"							LoadObjCombo7 = new EditCombo( 'frmSelection', 'CONTINUOUS_TORQUE10', 'unitCONTINUOUS_TORQUE10', LengthUnitData, '0', '', 'PrefUnitComboChange(""CONTINUOUS_TORQUE"",7)');");
			out_Renamed.println(@"					        AddToComboArray(0,'LoadObjCombo7');");
			out_Renamed.println(@"							LoadObjCombo7.PaintComboOnly('LoadObjCombo7');");
			out_Renamed.println(@"		                   </script></td>");
			out_Renamed.println(@"                            <td><script>");
			out_Renamed.println(@"							LengthUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, 4) +");"); //SPEED_UNIT
			// The field names of these combos end in 10, 20, 30 and 40, so they never collide with
			// the row boxes, whose names end in 1 to 4.
			out_Renamed.println(@"							LoadObjCombo8 = new EditCombo( 'frmSelection', 'CONTINUOUS_SPEED20', 'unitCONTINUOUS_SPEED20', LengthUnitData, '0', '', 'PrefUnitComboChange(""CONTINUOUS_SPEED"",8)');");
			out_Renamed.println(@"					        AddToComboArray(0,'LoadObjCombo8');");
			out_Renamed.println(@"							LoadObjCombo8.PaintComboOnly('LoadObjCombo8');");
			out_Renamed.println(@"		                   </script></td>");
			out_Renamed.println(@"                            <td align='right'>&nbsp;</td>");
			out_Renamed.println(@"                            <td><script>");
			out_Renamed.println(@"							LengthUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, 10) +");"); //TORQUE_UNIT
			out_Renamed.println(@"							LoadObjCombo9 = new EditCombo( 'frmSelection', 'PEAK_TORQUE30', 'unitPEAK_TORQUE30', LengthUnitData, '0', '', 'PrefUnitComboChange(""PEAK_TORQUE"",9)');");
			out_Renamed.println(@"					        AddToComboArray(0,'LoadObjCombo9');");
			out_Renamed.println(@"							LoadObjCombo9.PaintComboOnly('LoadObjCombo9');");
			out_Renamed.println(@"		                   </script></td>");
			out_Renamed.println(@"                            <td><script>");
			out_Renamed.println(@"							LengthUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, 4) +");"); //SPEED_UNIT
			out_Renamed.println(@"							LoadObjCombo10 = new EditCombo( 'frmSelection', 'PEAK_SPEED40', 'unitPEAK_SPEED40', LengthUnitData, '0', '', 'PrefUnitComboChange(""PEAK_SPEED"",10)');");
			out_Renamed.println(@"					        AddToComboArray(0,'LoadObjCombo10');");
			out_Renamed.println(@"							LoadObjCombo10.PaintComboOnly('LoadObjCombo10');");
			out_Renamed.println(@"		                   </script></td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                            <td colspan='7'></td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                            <td colspan='7'></td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                            <td colspan='7' height='5'></td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                            <td colspan=3 width='20%'>");
			// Four rows of text boxes hold the torque/speed points; the suffix 1 to 4 is the row
			// number PrefUnitComboChange appends to its prefix. All start at 0.0 until the preset
			// script writes stored values.
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='CONTINUOUS_TORQUE1' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td width='20%'>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='CONTINUOUS_SPEED1' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td width='20%' align='right'>&nbsp;</td>");
			out_Renamed.println(@"                            <td width='20%'>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='PEAK_TORQUE1' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td width='20%'>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='PEAK_SPEED1' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                            <td colspan=3>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='CONTINUOUS_TORQUE2' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='CONTINUOUS_SPEED2' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td align='right'>&nbsp;</td>");
			out_Renamed.println(@"                            <td>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='PEAK_TORQUE2' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='PEAK_SPEED2' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                            <td colspan=3>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='CONTINUOUS_TORQUE3' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='CONTINUOUS_SPEED3' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td align='right'>&nbsp;</td>");
			out_Renamed.println(@"                            <td>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='PEAK_TORQUE3' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='PEAK_SPEED3' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                          <tr>");
			out_Renamed.println(@"                            <td colspan=3>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='CONTINUOUS_TORQUE4' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='CONTINUOUS_SPEED4' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td align='right'>&nbsp;</td>");
			out_Renamed.println(@"                            <td>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='PEAK_TORQUE4' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                            <td>");
			out_Renamed.println(@"							<INPUT class=textboxstyle TYPE=text name='PEAK_SPEED4' value='0.0' size=8>");
			out_Renamed.println(@"		                   </td>");
			out_Renamed.println(@"                          </tr>");
			out_Renamed.println(@"                        </table>");
			out_Renamed.println(@"                </td>");
			out_Renamed.println(@"              </tr>");
			out_Renamed.println(@"              <tr>");
			out_Renamed.println(@"                <td height='10'>&nbsp;</td>");
			out_Renamed.println(@"              </tr>");
			out_Renamed.println(@"            </table>");
			out_Renamed.println(@"     </td>");
			out_Renamed.println(@"    </tr>");
			out_Renamed.println(@"  </table>");


			// Helper and mode-switch functions; this block also runs setup statements after the
			// definitions, so those statements can already call DisableDatabaseSelection and
			// DisableUserDefinedSelection when the browser reaches them.
			out_Renamed.println(@"      <script language='JavaScript'>");
			// SetCombo selects the first option whose value equals the argument, SetComboText the
			// first whose visible text does; with no match the selection stays as it was.
			out_Renamed.println(@"    function SetCombo(strCombo, Combovalue)");
			out_Renamed.println(@"    {");
			out_Renamed.println(@"var combo = document.all.tags('SELECT').item(strCombo);");
			out_Renamed.println(@"var i = 0;");
			out_Renamed.println(@"OptCount = combo.options.length;");
			out_Renamed.println(@"for (i = 0; i < OptCount; i++ )");
			out_Renamed.println(@"{	");
			out_Renamed.println(@"        if (combo.options(i).value==Combovalue)");
			out_Renamed.println(@"        {");
			out_Renamed.println(@"                combo.selectedIndex = i;");
			out_Renamed.println(@"                break;");
			out_Renamed.println(@"        }");
			out_Renamed.println(@"}	");
			out_Renamed.println(@"    }");
			out_Renamed.println(@"    function SetComboText(strCombo, ComboText)");
			out_Renamed.println(@"    {");
			out_Renamed.println(@"var combo = document.all.tags('SELECT').item(strCombo);");
			out_Renamed.println(@"var i = 0;");
			out_Renamed.println(@"OptCount = combo.options.length;");
			out_Renamed.println(@"for (i = 0; i < OptCount; i++ )");
			out_Renamed.println(@"{	");
			out_Renamed.println(@"        if (combo.options(i).text==ComboText)");
			out_Renamed.println(@"        {");
			out_Renamed.println(@"                combo.selectedIndex = i;");
			out_Renamed.println(@"                break;");
			out_Renamed.println(@"        }");
			out_Renamed.println(@"}	");
			out_Renamed.println(@"    }");
			// Reacts to either radio: disables the controls of the other mode and reports DATABASE
			// or USERDEFINED to the host through a WebCDBroker: navigation.
			out_Renamed.println(@"    function ChangeSelectionType()");
			out_Renamed.println(@"    {");
			out_Renamed.println(@"	  if (document.frmSelection.MotorPref.item(0).checked==true)");
			out_Renamed.println(@"         {");
			out_Renamed.println(@"					DisableUserDefinedSelection()");
			out_Renamed.println(@"                 document.location.href='WebCDBroker:ChangeSelection(DATABASE)';");
			out_Renamed.println(@"         }");
			out_Renamed.println(@"	  if (document.frmSelection.MotorPref.item(1).checked==true)");
			out_Renamed.println(@"         {");
			out_Renamed.println(@"					DisableDatabaseSelection()");
			out_Renamed.println(@"                 document.location.href='WebCDBroker:ChangeSelection(USERDEFINED)';");
			out_Renamed.println(@"         }");
			out_Renamed.println(@"    }");
			// Switches to user-defined mode: the database selects and brake box are disabled and
			// styled txtdisable, while the user-defined fields and unit combos become editable.
			// CONTINUOUS_TORQUE4, PEAK_TORQUE4, CONTINUOUS_SPEED1 and PEAK_SPEED1 stay disabled;
			// the preset script writes 0.0 into these same four boxes.
			out_Renamed.println(@"    function DisableDatabaseSelection()");
			out_Renamed.println(@"    {");
			out_Renamed.println(@"					document.frmSelection.elements['VOLTAGE'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['VOLTAGE'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_FILTER'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_FILTER'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['MOTOR_FILTER'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['MOTOR_FILTER'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['WITH_BRAKE'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_NAME'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_NAME'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_SIZE'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_SIZE'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_FREQ'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_FREQ'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['MOTOR_NAME'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['MOTOR_NAME'].disabled=false;");
			out_Renamed.println(@"					LoadObjCombo4.SetReadOnlyEditBox(false);");
			out_Renamed.println(@"					LoadObjCombo1.SetReadOnlyEditBox(false);");
			out_Renamed.println(@"					LoadObjCombo2.SetReadOnlyEditBox(false);");
			out_Renamed.println(@"					LoadObjCombo3.SetReadOnlyEditBox(false);");
			out_Renamed.println(@"					LoadObjCombo7.SetReadOnlyEditBox(false);");
			out_Renamed.println(@"					LoadObjCombo8.SetReadOnlyEditBox(false);");
			out_Renamed.println(@"					LoadObjCombo9.SetReadOnlyEditBox(false);");
			out_Renamed.println(@"					LoadObjCombo10.SetReadOnlyEditBox(false);");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE1'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE1'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE2'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE2'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE3'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE3'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE4'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE4'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED1'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED1'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED2'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED2'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED3'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED3'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED4'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED4'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE1'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE1'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE2'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE2'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE3'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE3'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE4'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE4'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED1'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED1'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED2'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED2'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED3'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED3'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED4'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED4'].disabled=false;");
			out_Renamed.println(@"    }");
			// Switches to database mode, the reverse of DisableDatabaseSelection, except that here
			// all sixteen torque/speed boxes are disabled, including those the other mode keeps
			// editable.
			out_Renamed.println(@"    function DisableUserDefinedSelection()");
			out_Renamed.println(@"    {");
			out_Renamed.println(@"					document.frmSelection.elements['VOLTAGE'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['VOLTAGE'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_FILTER'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_FILTER'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['MOTOR_FILTER'].className='textboxstyle';");
			out_Renamed.println(@"					document.frmSelection.elements['MOTOR_FILTER'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['WITH_BRAKE'].disabled=false;");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_NAME'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_NAME'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_SIZE'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_SIZE'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_FREQ'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['DRIVE_FREQ'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['MOTOR_NAME'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['MOTOR_NAME'].disabled=true;");
			out_Renamed.println(@"					LoadObjCombo4.SetReadOnlyEditBox(true);");
			out_Renamed.println(@"					LoadObjCombo1.SetReadOnlyEditBox(true);");
			out_Renamed.println(@"					LoadObjCombo2.SetReadOnlyEditBox(true);");
			out_Renamed.println(@"					LoadObjCombo3.SetReadOnlyEditBox(true);");
			out_Renamed.println(@"					LoadObjCombo7.SetReadOnlyEditBox(true);");
			out_Renamed.println(@"					LoadObjCombo8.SetReadOnlyEditBox(true);");
			out_Renamed.println(@"					LoadObjCombo9.SetReadOnlyEditBox(true);");
			out_Renamed.println(@"					LoadObjCombo10.SetReadOnlyEditBox(true);");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE1'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE1'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE2'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE2'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE3'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE3'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE4'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_TORQUE4'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED1'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED1'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED2'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED2'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED3'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED3'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED4'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['CONTINUOUS_SPEED4'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE1'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE1'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE2'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE2'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE3'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE3'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE4'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_TORQUE4'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED1'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED1'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED2'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED2'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED3'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED3'].disabled=true;");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED4'].className='txtdisable';");
			out_Renamed.println(@"					document.frmSelection.elements['PEAK_SPEED4'].disabled=true;");
			out_Renamed.println(@"    }");
			// These calls run as the block is parsed, after every EditCombo was created above.
			// Only DATABASE and USERDEFINED change the form; any other value leaves the first
			// radio checked as marked up, with both groups enabled. strSelectionType must be set,
			// so setPageData has to run first.
			if (strSelectionType.Equals("DATABASE")) 
			{
				out_Renamed.println(@"					DisableUserDefinedSelection()");
				out_Renamed.println(@"document.frmSelection.MotorPref.item(0).checked=true");
			}
			else if (strSelectionType.Equals("USERDEFINED"))
			{
				out_Renamed.println(@"					DisableDatabaseSelection()");
				out_Renamed.println(@"document.frmSelection.MotorPref.item(1).checked=true");
			}
			// Numbers emitted as bare JavaScript literals are formatted with the invariant
			// culture, so the decimal separator is always a period.
			out_Renamed.println(@"LoadObjCombo1.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("MOTOR_CONTINUOUS_CURRENT").FloatValue, System.Globalization.CultureInfo.InvariantCulture) +");");
			out_Renamed.println(@"LoadObjCombo2.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("MOTOR_PEAK_CURRENT").FloatValue, System.Globalization.CultureInfo.InvariantCulture) +");");
			out_Renamed.println(@"LoadObjCombo3.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("MAX_SPEED").FloatValue, System.Globalization.CultureInfo.InvariantCulture) +");");
			out_Renamed.println(@"LoadObjCombo4.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("MOTOR_INERTIA").FloatValue, System.Globalization.CultureInfo.InvariantCulture) +");");
			out_Renamed.println(@"LoadObjCombo5.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("DRIVE_CONTINUOUS_CURRENT").FloatValue, System.Globalization.CultureInfo.InvariantCulture) +");");
			out_Renamed.println(@"LoadObjCombo6.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("DRIVE_PEAK_CURRENT").FloatValue, System.Globalization.CultureInfo.InvariantCulture) +");");
			// unescape appends to strPrevValue and never clears it, so it is emptied here right
			// before the MOTOR_NAME call.
			strPrevValue	= "";

			out_Renamed.println(@"document.frmSelection.MOTOR_NAME.value=""" + jsString(unescape(m_objUserPref.getParameter("MOTOR_NAME").StringValue)) + @""";");
			// Presets the row boxes from the stored points; CONTINUOUS_TORQUE4, CONTINUOUS_SPEED1,
			// PEAK_TORQUE4 and PEAK_SPEED1 are always written as 0.0 whatever is stored, matching
			// the four boxes that stay disabled in both modes.
			out_Renamed.println(@"document.frmSelection.CONTINUOUS_TORQUE1.value='" + m_objUserPref.getParameter("CONTINUOUS_TORQUE1").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.CONTINUOUS_TORQUE2.value='" + m_objUserPref.getParameter("CONTINUOUS_TORQUE2").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.CONTINUOUS_TORQUE3.value='" + m_objUserPref.getParameter("CONTINUOUS_TORQUE3").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.CONTINUOUS_TORQUE4.value='0.0';");
			out_Renamed.println(@"document.frmSelection.CONTINUOUS_SPEED1.value='0.0';");
			out_Renamed.println(@"document.frmSelection.CONTINUOUS_SPEED2.value='" + m_objUserPref.getParameter("CONTINUOUS_SPEED2").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.CONTINUOUS_SPEED3.value='" + m_objUserPref.getParameter("CONTINUOUS_SPEED3").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.CONTINUOUS_SPEED4.value='" + m_objUserPref.getParameter("CONTINUOUS_SPEED4").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.PEAK_TORQUE1.value='" + m_objUserPref.getParameter("PEAK_TORQUE1").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.PEAK_TORQUE2.value='" + m_objUserPref.getParameter("PEAK_TORQUE2").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.PEAK_TORQUE3.value='" + m_objUserPref.getParameter("PEAK_TORQUE3").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.PEAK_TORQUE4.value='0.0';");
			out_Renamed.println(@"document.frmSelection.PEAK_SPEED1.value='0.0';");
			out_Renamed.println(@"document.frmSelection.PEAK_SPEED2.value='" + m_objUserPref.getParameter("PEAK_SPEED2").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.PEAK_SPEED3.value='" + m_objUserPref.getParameter("PEAK_SPEED3").FloatValue + @"';");
			out_Renamed.println(@"document.frmSelection.PEAK_SPEED4.value='" + m_objUserPref.getParameter("PEAK_SPEED4").FloatValue + @"';");

			// Each EditCombo's unit selection is set from the UnitID stored with its value, so the
			// value shows in the unit it was saved in.
			out_Renamed.println(@"LoadObjCombo1.SetCurrentUnitIndex(" + m_objUserPref.getParameter("MOTOR_CONTINUOUS_CURRENT").UnitID + @");");
			out_Renamed.println(@"LoadObjCombo2.SetCurrentUnitIndex(" + m_objUserPref.getParameter("MOTOR_PEAK_CURRENT").UnitID + @");");
			out_Renamed.println(@"LoadObjCombo3.SetCurrentUnitIndex(" + m_objUserPref.getParameter("MAX_SPEED").UnitID + @");");
			out_Renamed.println(@"LoadObjCombo4.SetCurrentUnitIndex(" + m_objUserPref.getParameter("MOTOR_INERTIA").UnitID + @");");
			out_Renamed.println(@"LoadObjCombo5.SetCurrentUnitIndex(" + m_objUserPref.getParameter("DRIVE_CONTINUOUS_CURRENT").UnitID + @");");
			out_Renamed.println(@"LoadObjCombo6.SetCurrentUnitIndex(" + m_objUserPref.getParameter("DRIVE_PEAK_CURRENT").UnitID + @");");
			// Combos 7 to 10 take the value and unit of row 1 of their family.
			out_Renamed.println(@"LoadObjCombo7.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("CONTINUOUS_TORQUE1").FloatValue, System.Globalization.CultureInfo.InvariantCulture) + @");");
			out_Renamed.println(@"LoadObjCombo8.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("CONTINUOUS_SPEED1").FloatValue, System.Globalization.CultureInfo.InvariantCulture) + @");");
			out_Renamed.println(@"LoadObjCombo9.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("PEAK_TORQUE1").FloatValue, System.Globalization.CultureInfo.InvariantCulture) + @");");
			out_Renamed.println(@"LoadObjCombo10.SetEditValue(" + Convert.ToString(m_objUserPref.getParameter("PEAK_SPEED1").FloatValue, System.Globalization.CultureInfo.InvariantCulture) + @");");
			out_Renamed.println(@"LoadObjCombo7.SetCurrentUnitIndex(" + m_objUserPref.getParameter("CONTINUOUS_TORQUE1").UnitID + @");");
			out_Renamed.println(@"LoadObjCombo8.SetCurrentUnitIndex(" + m_objUserPref.getParameter("CONTINUOUS_SPEED1").UnitID + @");");
			out_Renamed.println(@"LoadObjCombo9.SetCurrentUnitIndex(" + m_objUserPref.getParameter("PEAK_TORQUE1").UnitID + @");");
			out_Renamed.println(@"LoadObjCombo10.SetCurrentUnitIndex(" + m_objUserPref.getParameter("PEAK_SPEED1").UnitID + @");");
			// Records the stored unit of each torque/speed family as the starting point for
			// PrefUnitComboChange; left at the default 0, the first unit change would convert from
			// index 0 instead.
			out_Renamed.println(@"UserUnit7=" + m_objUserPref.getParameter("CONTINUOUS_TORQUE1").UnitID + @"");
			out_Renamed.println(@"UserUnit8=" + m_objUserPref.getParameter("CONTINUOUS_SPEED1").UnitID + @"");
			out_Renamed.println(@"UserUnit9=" + m_objUserPref.getParameter("PEAK_TORQUE1").UnitID + @"");
			out_Renamed.println(@"UserUnit10=" + m_objUserPref.getParameter("PEAK_SPEED1").UnitID + @"");
			// Hidden drive frequency restored from the user-defined data.
			out_Renamed.println(@"document.frmSelection.DRIVE_FREQ.value='" + m_objUserPref.getParameter("DRIVE_FREQ").FloatValue + @"';");

			// FromUnit is a page-level variable shared by every call of PrefUnitComboChange.
			out_Renamed.println("      var FromUnit = 0;");																				
			// Converts the four boxes of one family when its unit combo changes. For x = 7 and
			// strText CONTINUOUS_TORQUE: FromUnit comes from UserUnit7 and ToUnit from combo 7's
			// new index; each of CONTINUOUS_TORQUE1 to 4 goes through combo 7's
			// UnitData.ConvertUnit, and UserUnit7 then takes the new index so the next change
			// starts from it.
			out_Renamed.println("      function PrefUnitComboChange(strText,x)");
			out_Renamed.println("      {");
			out_Renamed.println("            FromUnit=eval('UserUnit' + x);");
			out_Renamed.println("            var ToUnit = 0;");
			out_Renamed.println("            var CurrValue = 0;");
			out_Renamed.println("            var Value = 0;");
			out_Renamed.println("            ToUnit = eval('LoadObjCombo' + x +'.GetCurrentUnitIndex()');");

			// Unrolled in C#: each pass writes the four statements for one row with its number j
			// baked in, giving variables obj1 to obj4 in the emitted function.
			for(int j= 1; j<=4 ;j++)
			{
				out_Renamed.println("            CurrValue = eval('document.frmSelection.' + strText + '"+ j +".value');");
				out_Renamed.println("            Value = eval('LoadObjCombo'+x+'.UnitData.ConvertUnit(FromUnit,ToUnit,CurrValue)');");
				out_Renamed.println("            var obj" + j +"=eval('document.frmSelection.' + strText + '"+ j +"');");
				out_Renamed.println("            obj" + j + ".value=Value;");
			}
			out_Renamed.println("            FromUnit = eval('LoadObjCombo' + x +'.GetCurrentUnitIndex()');");
			out_Renamed.println("            if(x==7) UserUnit7=FromUnit;");
			out_Renamed.println("            if(x==8) UserUnit8=FromUnit;");
			out_Renamed.println("            if(x==9) UserUnit9=FromUnit;");
			out_Renamed.println("            if(x==10) UserUnit10=FromUnit;");
			out_Renamed.println("      }");
			out_Renamed.println("      </script>");
			out_Renamed.println("    </td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("</table>");


			// Second script block holding PopulateCombo and the cascade functions; the body's
			// onload calls PopulateCombo after the whole page, including these definitions, has
			// loaded.
			out_Renamed.println("<SCRIPT language=javascript>");
			// Fills the voltage, motor and drive selects from the global arrays named below,
			// indexed from 1 up to each count, then restores saved choices in dependency order:
			// drive series and size, voltage, the drive list for that voltage, and the motor list
			// for that drive.
			out_Renamed.println("    function PopulateCombo()");
			out_Renamed.println("    {");
			out_Renamed.println("for (i=1;i<=VoltageCount;i++){");
			out_Renamed.println("             oOption = new Option();");
			out_Renamed.println("             oOption.text =  JSArrayVoltageData[i];");
			out_Renamed.println("             oOption.value =  JSArrayVoltageDataValue[i];");
			out_Renamed.println("             document.frmSelection.elements['VOLTAGE'].options[document.frmSelection.elements['VOLTAGE'].options.length]=oOption;");
			out_Renamed.println("}");

			out_Renamed.println("for (i=1;i<=MotorCount;i++){");
			out_Renamed.println("             oOption = new Option();");
			out_Renamed.println("             oOption.text =  JSArrayMotorData[i];");
			out_Renamed.println("             oOption.value =  JSArrayMotorDataValue[i];");
			out_Renamed.println("             document.frmSelection.elements['MOTOR_FILTER'].options[document.frmSelection.elements['MOTOR_FILTER'].options.length]=oOption;");
			out_Renamed.println("}");

			out_Renamed.println("for (i=1;i<=DriveCount;i++){");
			out_Renamed.println("             oOption = new Option();");
			out_Renamed.println("             oOption.text =  JSArrayDriveData[i];");
			out_Renamed.println("             oOption.value =  JSArrayDriveDataValue[i];");
			out_Renamed.println("             document.frmSelection.elements['DRIVE_FILTER'].options[document.frmSelection.elements['DRIVE_FILTER'].options.length]=oOption;");
			out_Renamed.println("}");

			// Adds a series only when it differs from the next entry, so a run of equal adjacent
			// entries yields one option, while equal entries that are not adjacent each appear.
			out_Renamed.println("for (i=1;i<=DriveSeriesCount;i++){");
			out_Renamed.println("			if(JSArrayDriveSeries[i]!=JSArrayDriveSeries[i+1])");
			out_Renamed.println("			{");
			out_Renamed.println("             oOption = new Option();");
			out_Renamed.println("             oOption.text =  JSArrayDriveSeries[i];");
			out_Renamed.println("             oOption.value =  JSArrayDriveSeries[i];");
			out_Renamed.println("             document.frmSelection.elements['DRIVE_NAME'].options[document.frmSelection.elements['DRIVE_NAME'].options.length]=oOption;");
			out_Renamed.println("			}");
			out_Renamed.println("}");

			// This first pass fills DRIVE_SIZE for whichever DRIVE_NAME option is selected by
			// default; the stored series is applied further down, followed by another
			// ChangeDriveSize call.
			out_Renamed.println("		ChangeDriveSize(document.all.tags('SELECT').item('DRIVE_NAME').options(document.all.tags('SELECT').item('DRIVE_NAME').selectedIndex).value);");
			// Voltage is matched by option text, the drive and motor filters by option value.
			out_Renamed.println("SetComboText('VOLTAGE','" + jsString(strVoltage) + "');");
			// ChangeDrive rebuilds DRIVE_FILTER for the voltage now selected, reselects the saved
			// drive and calls ChangeMotor, so the next two lines repeat its last steps with the
			// same saved values.
			out_Renamed.println("    ChangeDrive(document.all.tags('SELECT').item('VOLTAGE').options(document.all.tags('SELECT').item('VOLTAGE').selectedIndex).value);");
			out_Renamed.println("SetCombo('DRIVE_FILTER','" + jsString(strDriveFilter) + "');");
			out_Renamed.println("    ChangeMotor(document.all.tags('SELECT').item('DRIVE_FILTER').options(document.all.tags('SELECT').item('DRIVE_FILTER').selectedIndex).value);");
			out_Renamed.println("SetCombo('MOTOR_FILTER','" + jsString(strMotorFilter) + "');");
			// Only the exact string "1" checks the brake box; any other value clears it.
			if(strWithBrake.Equals("1"))
				out_Renamed.println("document.all.tags('INPUT').item('WITH_BRAKE').checked=true");
			else
				out_Renamed.println("document.all.tags('INPUT').item('WITH_BRAKE').checked=false");
			// The stored drive series and size are applied in order: select the series, rebuild
			// its sizes, select the size, then copy that model's currents into combos 5 and 6.
			out_Renamed.println("SetCombo('DRIVE_NAME','" + jsString(m_objUserPref.getParameter("DRIVE_NAME").StringValue) + "');");
			out_Renamed.println("ChangeDriveSize(document.all.tags('SELECT').item('DRIVE_NAME').options(document.all.tags('SELECT').item('DRIVE_NAME').selectedIndex).value);");
			out_Renamed.println("SetCombo('DRIVE_SIZE','" + jsString(m_objUserPref.getParameter("DRIVE_SIZE").StringValue) + "');");
			out_Renamed.println("ChangeDriveType(document.all.tags('SELECT').item('DRIVE_SIZE').options(document.all.tags('SELECT').item('DRIVE_SIZE').selectedIndex).value);");

			// Drive currents are made read-only because ChangeDriveType fills them from the
			// selected drive model.
			out_Renamed.println("LoadObjCombo5.SetReadOnlyEditBox('true');");
			out_Renamed.println("LoadObjCombo6.SetReadOnlyEditBox('true');");
			out_Renamed.println("    }");
			// Empties DRIVE_SIZE, adds every size whose series entry equals x, then runs
			// ChangeDriveType for the size now selected so the current combos follow.
			out_Renamed.println("    function ChangeDriveSize(x)");
			out_Renamed.println("    {");
			out_Renamed.println("		ClearComboValues();");
			out_Renamed.println("		for (i=1;i<=JSArrayDriveSeries.length; i++)");
			out_Renamed.println("		{");
			out_Renamed.println("			if(JSArrayDriveSeries[i]==x)");
			out_Renamed.println("			{");
			out_Renamed.println("				oOption = new Option();");
			out_Renamed.println("				oOption.text =  JSArrayDriveSize[i];");
			out_Renamed.println("				oOption.value =  JSArrayDriveSize[i];");
			out_Renamed.println("				document.frmSelection.elements['DRIVE_SIZE'].options[document.frmSelection.elements['DRIVE_SIZE'].options.length]=oOption;");
			out_Renamed.println("			}");
			out_Renamed.println("		}");
			out_Renamed.println("		ChangeDriveType(document.all.tags('SELECT').item('DRIVE_SIZE').options(document.all.tags('SELECT').item('DRIVE_SIZE').selectedIndex).value)");
			out_Renamed.println("    }");
			// Checks every model entry against x and writes the continuous and peak current of
			// each match into combos 5 and 6; if several entries match, the last one's values
			// remain.
			out_Renamed.println("    function ChangeDriveType(x)");
			out_Renamed.println("    {");
			out_Renamed.println("		for (i=1;i<=JSArrayDriveModel.length; i++)");
			out_Renamed.println("		{");
			out_Renamed.println("			if(JSArrayDriveModel[i]==x)");
			out_Renamed.println("			{");
			out_Renamed.println("					LoadObjCombo5.SetEditValue(JSArrayContCurrent[i]);");
			out_Renamed.println("					LoadObjCombo6.SetEditValue(JSArrayPeakCurrent[i]);");
			out_Renamed.println("			}");
			out_Renamed.println("		}");
			out_Renamed.println("    }");
			// Removes options from last to first, so each removal leaves the indexes still to
			// visit unchanged; ClearDriveCombo and ClearMotorCombo below work the same way.
			out_Renamed.println("    function ClearComboValues()");
			out_Renamed.println("    {");
			out_Renamed.println("     for(var j=document.frmSelection.elements['DRIVE_SIZE'].options.length-1; j>=0; --j)");
			out_Renamed.println("     {");
			out_Renamed.println("         document.frmSelection.elements['DRIVE_SIZE'].options[j]=null;");
			out_Renamed.println("     }");
			out_Renamed.println("    }");


			// Rebuilds DRIVE_FILTER for voltage x. Pass one copies JSArrayCombDrive[i] into
			// TempSeries[i] for each index whose voltage matches; pass two keeps an entry only
			// when it differs from the next slot; pass three adds the JSArrayDriveData option for
			// each kept value. Example: voltages [_,230,230,400] and drives [_,D1,D1,D2] with x =
			// 230 give TempSeries [_,D1,D1], then DriveSeries [_,D1], so one D1 option.
			out_Renamed.println("    function ChangeDrive(x)");
			out_Renamed.println("    {");
			out_Renamed.println("		ClearDriveCombo();");
			out_Renamed.println("		var aindex = 1;");
			out_Renamed.println("		var VoltSeries = new Array();");
			out_Renamed.println("		var TempSeries = new Array();");
			out_Renamed.println("		var DriveSeries = new Array();");
			out_Renamed.println("		for (i=1;i<=JSArrayCombVoltage.length; i++){");
			out_Renamed.println("			if(x==JSArrayCombVoltage[i])");
			out_Renamed.println("			{");
			out_Renamed.println("				VoltSeries[aindex] = i;");
			out_Renamed.println("				TempSeries[i] = JSArrayCombDrive[VoltSeries[aindex]];");
			out_Renamed.println("				aindex=aindex+1;");
			out_Renamed.println("			}");
			out_Renamed.println("		}");
			out_Renamed.println("		var counter = 1;");
			out_Renamed.println("		for (i=1;i<=TempSeries.length; i++){");
			out_Renamed.println("			if(TempSeries[i]!=TempSeries[i+1])");
			out_Renamed.println("			{");
			out_Renamed.println("					DriveSeries[counter] = TempSeries[i];");
			out_Renamed.println("					counter = counter + 1;");
			out_Renamed.println("			}");
			out_Renamed.println("		}");
			out_Renamed.println("		for (i=1;i<=DriveSeries.length-1; i++){");
			out_Renamed.println("			for (k=1;k<=JSArrayDriveDataValue.length-1; k++){");
			out_Renamed.println("				if((DriveSeries[i]==JSArrayDriveDataValue[k]))");
			out_Renamed.println("				{");
			out_Renamed.println("					oOption = new Option();");
			out_Renamed.println("					oOption.text =  JSArrayDriveData[k];");
			out_Renamed.println("					oOption.value =  JSArrayDriveDataValue[k];");
			out_Renamed.println("					document.frmSelection.elements['DRIVE_FILTER'].options[document.frmSelection.elements['DRIVE_FILTER'].options.length]=oOption;");
			out_Renamed.println("				}");
			out_Renamed.println("			}");
			out_Renamed.println("		}");
			// After each rebuild the saved drive preference is reselected if the new list holds
			// it, and the motor list follows the drive now selected.
			out_Renamed.println("		SetCombo('DRIVE_FILTER','" + jsString(strDriveFilter) + "')");
			out_Renamed.println("		ChangeMotor(document.all.tags('SELECT').item('DRIVE_FILTER').options(document.all.tags('SELECT').item('DRIVE_FILTER').selectedIndex).value)");
			out_Renamed.println("    }");
			out_Renamed.println("    function ClearDriveCombo()");
			out_Renamed.println("    {");
			out_Renamed.println("     for(var j=document.frmSelection.elements['DRIVE_FILTER'].options.length-1; j>=0; --j)");
			out_Renamed.println("     {");
			out_Renamed.println("         document.frmSelection.elements['DRIVE_FILTER'].options[j]=null;");
			out_Renamed.println("     }");
			out_Renamed.println("    }");
			// Rebuilds MOTOR_FILTER for the selected voltage and drive x: for each combination
			// index with that voltage and drive, every JSArrayMotorDataValue equal to its motor
			// adds an option.
			out_Renamed.println("    function ChangeMotor(x)");
			out_Renamed.println("    {");
			out_Renamed.println("		ClearMotorCombo();");
			out_Renamed.println("		var aindex = 1;");
			out_Renamed.println("		var VoltSeries = new Array();");
			out_Renamed.println("		var TempSeries = new Array();");
			out_Renamed.println("		var DriveSeries = new Array();");
			out_Renamed.println("		for (i=1;i<=JSArrayCombVoltage.length; i++){");
			out_Renamed.println("			if(document.all.tags('SELECT').item('VOLTAGE').options(document.all.tags('SELECT').item('VOLTAGE').selectedIndex).value==JSArrayCombVoltage[i])");
			out_Renamed.println("			{");
			out_Renamed.println("				VoltSeries[aindex] = i;");
			out_Renamed.println("				TempSeries[i] = JSArrayCombMotor[VoltSeries[aindex]];");
			out_Renamed.println("				DriveSeries[i] = JSArrayCombDrive[VoltSeries[aindex]];");
			out_Renamed.println("				aindex=aindex+1;");
			out_Renamed.println("			}");
			out_Renamed.println("		}");
			out_Renamed.println("		for (i=1;i<=TempSeries.length; i++){");
			out_Renamed.println("			if(x==DriveSeries[i])");
			out_Renamed.println("			{");
			out_Renamed.println("					for (k=1;k<=JSArrayMotorDataValue.length-1; k++){");
			out_Renamed.println("						if((TempSeries[i]==JSArrayMotorDataValue[k]))");
			out_Renamed.println("						{");
			out_Renamed.println("							oOption = new Option();");
			out_Renamed.println("							oOption.text =  JSArrayMotorData[k];");
			out_Renamed.println("							oOption.value =  JSArrayMotorDataValue[k];");
			out_Renamed.println("							document.frmSelection.elements['MOTOR_FILTER'].options[document.frmSelection.elements['MOTOR_FILTER'].options.length]=oOption;");
			out_Renamed.println("						}");
			out_Renamed.println("					}");
			out_Renamed.println("			}");
			out_Renamed.println("		}");
			// The saved motor preference is reselected if the new list contains it.
			out_Renamed.println("		SetCombo('MOTOR_FILTER','" + jsString(strMotorFilter) + "')");
			out_Renamed.println("    }");
			out_Renamed.println("    function ClearMotorCombo()");
			out_Renamed.println("    {");
			out_Renamed.println("     for(var j=document.frmSelection.elements['MOTOR_FILTER'].options.length-1; j>=0; --j)");
			out_Renamed.println("     {");
			out_Renamed.println("         document.frmSelection.elements['MOTOR_FILTER'].options[j]=null;");
			out_Renamed.println("     }");
			out_Renamed.println("    }");

			// Reports the mode of the checked radio to the host as UpdateAppSelection;
			// ReturnToApplication below sends ChangePreftoApp the same way.
			out_Renamed.println("    function ApplySelection()");
			out_Renamed.println("    {");
			out_Renamed.println("	  if (document.frmSelection.MotorPref.item(0).checked==true)");
			out_Renamed.println("         {");
			out_Renamed.println("                 document.location.href='WebCDBroker:UpdateAppSelection(DATABASE)';");
			out_Renamed.println("         }");
			out_Renamed.println("	  if (document.frmSelection.MotorPref.item(1).checked==true)");
			out_Renamed.println("         {");
			out_Renamed.println("                 document.location.href='WebCDBroker:UpdateAppSelection(USERDEFINED)';");
			out_Renamed.println("         }");
			out_Renamed.println("    }");
			out_Renamed.println("    function ReturnToApplication()");
			out_Renamed.println("    {");
			out_Renamed.println("         document.location.href='WebCDBroker:ChangePreftoApp()';");
			out_Renamed.println("    }");

			out_Renamed.println("</SCRIPT>");
		}

		private void populateArrays()
		{

		}

		/// <summary>
		/// Decodes percent escapes using the escape table. It finds the first '%', keeps the text
		/// before it as strPrefix, and grows strTemp one character at a time until it equals a
		/// table key. Example with strPrevValue empty: "A%20B" builds "%", "%2", then "%20", which
		/// maps to a space, giving "A B". For "%0D%0A" the key matches only after six characters.
		/// Text without '%' is returned unchanged; if no key ever matches, strPrevValue followed by
		/// the whole input is returned.
		/// </summary>
		public virtual string unescape(string s)
		{
			strPrefix ="";
			strTemp ="";
			strSuffix ="";
			int i, j;
			int index = s.IndexOf("%");
			if(index > -1)
			{
				strPrefix = s.Substring(0, index);
				for(i=index;i<s.Length;i++)
				{
     
					strTemp = strTemp + s[i];
 
					for(j=0;j<escape.Length;j++)
					{
						if(escape[j][0].Equals(strTemp))
						{
							strPrefix = strPrefix + escape[j][1];
							strSuffix = s.Substring(i+1, s.Length-(i+1));
							// When the rest still holds a '%', the decoded prefix is appended to
							// strPrevValue and the method recurses on the rest; the recursion
							// resets and reuses the same instance fields, so the lines after it
							// combine whatever values it left there.
							index = strSuffix.IndexOf("%");
							if(index > -1)
							{
								strPrevValue = strPrevValue + strPrefix;
								unescape(strSuffix);
							}
                             
							strTemp ="";
							strTemp = strPrefix + strSuffix;
							strTemp = strPrevValue + strTemp;
 
							return strTemp;
						}
					}
				}
				strPrefix = s;
				strTemp = strPrevValue + s;
			}
			else 
			{
				strTemp = s;
			}
       
			return strTemp;
		}

		private static string jsString(string s)
		{
			if(s == null)
				return "";
			System.Text.StringBuilder sb = new System.Text.StringBuilder(s.Length);
			foreach(char c in s)
			{
				if(c < 0x20 || c == '"' || c == '\'' || c == '\\' || c == '<' || c == '>' || c == '&' || c == '\u2028' || c == '\u2029')
					sb.Append("\\u").Append(((int)c).ToString("x4"));
				else
					sb.Append(c);
			}
			return sb.ToString();
		}
		/// <summary>
		/// Unloads the page
		/// </summary>
		public override void uninitializePage()
		{
			// Drops the parsed objects; painting again requires a new setPageData, since the
			// preset script dereferences m_objUserPref.
			m_objPref			= null;
			m_objUnitEntity		= null;
			m_objUserPref		= null;
		}

		/// <summary>
		/// Runs the entry thread as a single-threaded COM apartment.
		/// </summary>
		[STAThread]
		public static void Main(string[] args)
		{
			// Drives one full generation in the required order: initializePage, setPageData with a
			// sample sizing string, generateHTML from the base class, then uninitializePage.
			SelectionPage objUnitPage = new SelectionPage();
			objUnitPage.initializePage();
			// Sample preferences section, closed by the '#$@#!!#' marker; SELECTION_TYPE
			// USERDEFINED here makes the page open in user-defined mode.
			string Param = "CmpSizeSelectorParameters=DATA0='sellaro.sizing.MSPreferences<>" +
				"VOLTAGE=1~230~0~0~0~true<>" +
				"MOTOR_TYPE=1~SERVO~0~0~0~true<>" +
				"REDUCER1_TYPE=1~NONE~0~0~0~true<>" +
				"REDUCER2_TYPE=1~NONE~0~0~0~true<>" +
				"REDUCER3_TYPE=1~NONE~0~0~0~true<>" +
				"LOAD_TYPE=1~LEADSCREW~0~0~0~true<>" +
				"PROFILE_TYPE=1~INDEXING~0~0~0~true<>" +
				"APPLICATION_TYPE=1~LINEAR~0~0~0~true<>" +
				"SHOW_IN_APPLICATION=1~HIDE~0~0~0~true<>" +
				"SELECTION_TYPE=1~USERDEFINED~0~0~0~true<>" +
				"MOTOR_FILTER=1~004~0~0~0~true<>" +
				"DRIVE_FILTER=1~017~0~0~0~true<>" +
				"SAFEMARG_PEAK_TORQUE=1~15~0~0~0~true<>" +
				"SAFEMARG_CONT_TORQUE=1~15~0~0~0~true<>" +
				"SAFEMARG_SPEED=1~15~0~0~0~true<>" +
				"SAFEMARG_RATIO=1~10000~0~0~0~true<>'#$@#!!#";
			// The user-defined section is appended directly after the preferences section; its
			// DRIVE_NAME and DRIVE_SIZE are the values PopulateCombo tries to reselect, and its
			// MOTOR_NAME is the text passed through unescape and jsString.
			Param = Param + "CmpSizeUserDefinedApp=DATA0='sellaro.sizing.PriraTorUserDefinedApp<>" +
				"MOTOR_NAME=1~USER_DEFINED~~1~1~true<>" +
				"DRIVE_NAME=1~E-Series~~1~1~true<>" +
				"DRIVE_SIZE=1~Eb/i-202~~1~1~true<>" +
				"CONTINUOUS_TORQUE1=2~~0.0~0~10~true<>" +
				"CONTINUOUS_SPEED1=2~~0.0~0~4~true<>" +
				"PEAK_TORQUE1=2~~0.0~0~10~true<>" +
				"PEAK_SPEED1=2~~0.0~0~4~true<>" +
				"CONTINUOUS_TORQUE2=2~~0.0~0~10~true<>" +
				"CONTINUOUS_SPEED2=2~~0.0~0~4~true<>" +
				"PEAK_TORQUE2=2~~0.0~0~10~true<>" +
				"PEAK_SPEED2=2~~0.0~0~4~true<>" +
				"CONTINUOUS_TORQUE3=2~~0.0~0~10~true<>" +
				"CONTINUOUS_SPEED3=2~~0.0~0~4~true<>" +
				"PEAK_TORQUE3=2~~0.0~0~10~true<>" +
				"PEAK_SPEED3=2~~0.0~0~4~true<>" +
				"CONTINUOUS_TORQUE4=2~~0.0~0~10~true<>" +
				"CONTINUOUS_SPEED4=2~~0.0~0~4~true<>" +
				"PEAK_TORQUE4=2~~0.0~0~10~true<>" +
				"PEAK_SPEED4=2~~0.0~0~4~true<>" +
				"MOTOR_CONTINUOUS_CURRENT=2~~0~1~19~true<>" +
				"MAX_SPEED=2~~0~1~4~true<>" +
				"MOTOR_PEAK_CURRENT=2~~0~1~19~true<>" +
				"MOTOR_INERTIA=2~~0~1~11~true<>" +
				"DRIVE_CONTINUOUS_CURRENT=2~~0~1~19~true<>" +
				"DRIVE_PEAK_CURRENT=2~~0~1~19~true'#$@#!!#";
			objUnitPage.setPageData(Param);
			objUnitPage.generateHTML();
			objUnitPage.uninitializePage();
		}
	}
}
