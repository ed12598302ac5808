/*
 * Produces the HTML for a safety-margin settings page: a form with peak torque, continuous torque,
 * speed and inertia-ratio inputs, plus inline JavaScript for key handling and for WebCDBroker:
 * navigation. setPageData parses a sizing string into preferences held in m_objPref, and
 * PaintSafetyMarginPage later reads four SAFEMARG_ parameters from it to emit calls that fill the
 * inputs. Main follows the order initializePage, setPageData, generateHTML, uninitializePage;
 * painting before setPageData, or after uninitializePage clears m_objPref, dereferences a null
 * field. All markup goes out through out_Renamed.println, one string per call.
 */
namespace quavavia.velsavan
{
	using System;
	using System.Web;
	using System.Web.SessionState;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;

	using sellaro.sizing;
	using quavavia.accessories;

	/// <summary>
	/// The ProgId is given explicitly, so COM callers keep finding the class under this name even
	/// if the class itself is renamed.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.Runtime.InteropServices.ProgId("Sizing_Engine.SafetyMarginPage")]
	public class SafetyMarginPage : NordaZaTemplate
	{
		/// <summary>
		/// Preferences loaded by setPageData; PaintSafetyMarginPage reads from it without a null
		/// check, and uninitializePage clears it.
		/// </summary>
		private MSPreferences m_objPref;
		/// <summary>
		/// Taken from the APPLICATION_NAME preference, or from getAppName() when loading fails.
		/// </summary>
		private	string	m_strAppName;
		
		public SafetyMarginPage()
		{
		}

		/// <summary>
		/// Backslash separators are built into the string, so the result is a Windows-style path
		/// under PresentationPath.
		/// </summary>
		public override String getOutputFileName()
		{
			return PresentationPath + "\\SystemSizing\\SafetyMarginPage.htm";
		}

		public override void  initializePage()
		{
			TemplateAttribute = 8;
		}

		/// <summary>
		/// The body's onkeydown sends every key press to AppPageKeyPress, which generateBody
		/// defines in its inline script.
		/// </summary>
		public override void  generateBodyTag()
		{
			out_Renamed.println("<BODY onkeydown=javascript:AppPageKeyPress() bgColor=#ffffff text='#000000' marginwidth='0' marginheight='0' topMargin=0 leftmargin=0>");
		}

		/// <summary>
		/// Emits, in order, the script includes, the two inline handlers, then the form whose
		/// contents PaintSafetyMarginPage writes; the trailing inline calls come after the form
		/// fields, so those fields already exist when the calls run as the page parses.
		/// </summary>
		public override void  generateBody()
		{
			out_Renamed.println("<script language=JavaScript src='webcdintf.js'></script>");
			out_Renamed.println("<script language=JavaScript src='safetymargin.js'></script>");
			out_Renamed.println("<SCRIPT language=javascript>");
			out_Renamed.println("function AppPageKeyPress()");
			out_Renamed.println("{");
			// Key code 8 is zeroed on every press, with no returnValue change, before any modifier
			// check.
			out_Renamed.println("\tvar key = window.event.keyCode;");
			out_Renamed.println("\tif(key == 8)");
			out_Renamed.println("\t{");
			out_Renamed.println("\t\twindow.event.keyCode = 0;");
			out_Renamed.println("\t}");
			// With Ctrl held, codes 65, 78, 79, 83 and 80 each cancel the default action and
			// navigate to a WebCDBroker: pseudo-URL naming a file command; the checks are separate
			// ifs, not else-if.
			out_Renamed.println("\tif(event.ctrlKey)");
			out_Renamed.println("\t{");
			out_Renamed.println("\t\tif(event.keyCode == 65)");
			out_Renamed.println("\t\t{");
			out_Renamed.println("\t\t\twindow.event.keyCode = 0;");
			out_Renamed.println("\t\t\twindow.event.returnValue = false;");
			out_Renamed.println("\t\t\tdocument.location.href='WebCDBroker:CallFileAbout()';");
			out_Renamed.println("\t\t}");
			out_Renamed.println("\t\tif(event.keyCode == 78)");
			out_Renamed.println("\t\t{");
			out_Renamed.println("\t\t\twindow.event.keyCode = 0;");
			out_Renamed.println("\t\t\twindow.event.returnValue = false;");
			out_Renamed.println("\t\t\tdocument.location.href='WebCDBroker:CallFileNew()';");
			out_Renamed.println("\t\t}");
			out_Renamed.println("\t\tif(event.keyCode == 79)");
			out_Renamed.println("\t\t{");
			out_Renamed.println("\t\t\twindow.event.keyCode = 0;");
			out_Renamed.println("\t\t\twindow.event.returnValue = false;");
			out_Renamed.println("\t\t\tdocument.location.href='WebCDBroker:CallFileOpen()';");
			out_Renamed.println("\t\t}");
			out_Renamed.println("\t\tif(event.keyCode == 83)");
			out_Renamed.println("\t\t{");
			out_Renamed.println("\t\t\twindow.event.keyCode = 0;");
			out_Renamed.println("\t\t\twindow.event.returnValue = false;");
			out_Renamed.println("\t\t\tdocument.location.href='WebCDBroker:CallFileSave()';");
			out_Renamed.println("\t\t}");
			out_Renamed.println("\t\tif(event.keyCode == 80)");
			out_Renamed.println("\t\t{");
			out_Renamed.println("\t\t\twindow.event.keyCode = 0;");
			out_Renamed.println("\t\t\twindow.event.returnValue = false;");
			out_Renamed.println("\t\t\tdocument.location.href='WebCDBroker:CallFilePrint()';");
			out_Renamed.println("\t\t}");
			out_Renamed.println("\t }");
			// Alt with code 65 maps to CallFileSaveAs, while Ctrl with the same code maps to
			// CallFileAbout, so the modifier decides which command runs.
			out_Renamed.println("\tif(event.altKey)");
			out_Renamed.println("\t{");
			out_Renamed.println("\t\tif(event.keyCode == 65)");
			out_Renamed.println("\t\t{");
			out_Renamed.println("\t\t\twindow.event.keyCode = 0;");
			out_Renamed.println("\t\t\twindow.event.returnValue = false;");
			out_Renamed.println("\t\t\tdocument.location.href='WebCDBroker:CallFileSaveAs()';");
			out_Renamed.println("\t\t}");
			out_Renamed.println("\t }");
			out_Renamed.println("}");
			// Keypress filter for the numeric inputs: codes 48 through 57 pass, and so do 46 and 9
			// through the empty branch; any other code is cancelled. For example 52 lies inside
			// the range and passes, while 45 is below 48 and is neither 46 nor 9, so it is
			// dropped.
			out_Renamed.println("function CheckIsValid()");
			out_Renamed.println("{");
			out_Renamed.println("\tvar key = window.event.keyCode;");
			out_Renamed.println("if( (key<48) || (key>57))");
			out_Renamed.println("{");
			out_Renamed.println("\tif ((key == 46)|| (key == 9))");
			out_Renamed.println("\t{");
			out_Renamed.println("\t}");
			out_Renamed.println("\telse");
			out_Renamed.println("\t{");
			out_Renamed.println("\t\twindow.event.keyCode = 0;");
			out_Renamed.println("\t\twindow.event.returnValue = false;");
			out_Renamed.println("\t}");
			out_Renamed.println("}");
			out_Renamed.println("}");
			out_Renamed.println("</SCRIPT>");
			out_Renamed.println("<form name='frmSM'>");
			out_Renamed.println("<CENTER>");
			PaintSafetyMarginPage();
			out_Renamed.println("<script>");
			out_Renamed.println("   CreateWebCDIntfHandle();");
			out_Renamed.println("   OverrideMakeString(GetSystemComboValues);");
			out_Renamed.println("</script>");
			out_Renamed.println("</CENTER>");
			out_Renamed.println("</form>");
		}

		/// <summary>
		/// Turns the incoming sizing string into the preferences that PaintSafetyMarginPage reads.
		/// </summary>
		public override void  setPageData(String LoadPageSizingString)
		{
			SizingStringFactory objFactoryData = new SizingStringFactory(LoadPageSizingString, "");
			// Any exception in this block, whether from loading, the cast to MSPreferences or
			// reading APPLICATION_NAME, leads to the defaults below, so a malformed string still
			// yields a page.
			try
			{
				m_objPref = (MSPreferences)(objFactoryData.loadPreferences(1));
				m_strAppName = m_objPref.getParameter("APPLICATION_NAME").StringValue;
			}
			catch(System.Exception)
			{
				// The fallback preferences are freshly constructed, so the SAFEMARG_ values
				// emitted later are whatever a new MSPreferences returns for those keys.
				m_objPref = new MSPreferences();
				m_strAppName = getAppName();
			}

			objFactoryData=null;
		}

		public override void  setPageParam(String Param)
		{
		}

		/// <summary>
		/// Writes the layout table, then a script block. The inputs carry fixed values 80, 80, 80
		/// and 100 in the markup, and the script that follows passes each stored preference to
		/// SetSingleParameter under the same field name, so the input names and the preference keys
		/// must match exactly.
		/// </summary>
		private void PaintSafetyMarginPage()
		{
			out_Renamed.println("<table width='95%' border='0' cellspacing='0' cellpadding='0' align='center'>");
			out_Renamed.println("  <tr valign='top'> ");
			out_Renamed.println("    <td colspan='6'> ");
			out_Renamed.println("    <br> ");
			out_Renamed.println("      <table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td colspan='5'><font face='Arial, Helvetica, sans-serif' size='2' color='#000000'><b>Safety Margins </b></font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td colspan='5'>&nbsp;</td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td colspan='5'><b><font color='#000000' face='Verdana, Arial, Helvetica, sans-serif' size='1'>Safety Limits</font></b></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='23%'><font face='Arial, Helvetica, sans-serif' size='1'>Peak Torque:</font></td>");
			// Each numeric input runs CheckIsValid on keypress and shows a % suffix; size=3 sets
			// only the visible width, not a length limit.
			out_Renamed.println("                 <td width='20%'><input class=textboxstyle type=text name='SAFEMARG_PEAK_TORQUE' value=80 size=3 onKeyPress=javascript:CheckIsValid()><font face='Arial, Helvetica, sans-serif' size='1' color='#CC0000'>%</font></td>");
			out_Renamed.println("          <td width='2%'>&nbsp;</td>");
			out_Renamed.println("          <td width='23%'><font face='Arial, Helvetica, sans-serif' size='1'>Continuous Torque:</font></td>");
			out_Renamed.println("                 <td width='32%'><input class=textboxstyle type=text name='SAFEMARG_CONT_TORQUE' value=80 size=3 onKeyPress=javascript:CheckIsValid()><font face='Arial, Helvetica, sans-serif' size='1' color='#CC0000'>%</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='23%'><font face='Arial, Helvetica, sans-serif' size='1'>Max Speed: </font></td>");
			out_Renamed.println("          <td colspan='4'><input class=textboxstyle type=text name='SAFEMARG_SPEED' value=80 size=3 onKeyPress=javascript:CheckIsValid()><font face='Arial, Helvetica, sans-serif' size='1' color='#CC0000'>%</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("      </table>");
			out_Renamed.println("      <br>");
			out_Renamed.println("      <table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td colspan='2'><b><font color='#000000' face='Verdana, Arial, Helvetica, sans-serif' size='1'>Inertia Ratio</font></b></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='35%'><font face='Arial, Helvetica, sans-serif' size='1'>Load:Motor Inertia Mismatch:</font></td>");
			// The ratio field is followed by a ': 1' suffix, so the entered number is shown as the
			// first term of a ratio against 1.
			out_Renamed.println("                 <td width='65%'><input class=textboxstyle type=text name='SAFEMARG_RATIO' value=100 size=3 onKeyPress=javascript:CheckIsValid()><font face='Arial, Helvetica, sans-serif' size='1' color='#CC0000'>: 1</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='23%'>&nbsp;</td>");
			out_Renamed.println("          <td width='77%'>&nbsp;</td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td colspan='2'> ");
			out_Renamed.println("                    <table width='95%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("                      <tr>");
			// Apply and Cancel call functions that are defined in the script block emitted after
			// this table; this works because the links run them only when clicked.
			out_Renamed.println("                           <td align=right><b><font size='2' face='Arial, Helvetica, sans-serif'><a href=javascript:ApplySafetyMargin();>Apply</a></font></b></td>");
			out_Renamed.println("                           <td align=right width='12%'><b><a href=javascript:ReturnToApplication();><font face='Arial, Helvetica, sans-serif' size='2'>Cancel</font></a></b></td>");
			out_Renamed.println("                      </tr>");
			out_Renamed.println("                      <tr>");
			out_Renamed.println("                        <td height=7></td>");
			out_Renamed.println("                        <td></td>");
			out_Renamed.println("                      </tr>");
			out_Renamed.println("                    </table>");
			out_Renamed.println("          </td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td colspan='2'>&nbsp;</td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("      </table>");
			out_Renamed.println("    </td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("</table>");

			// These calls run inline as the page parses, after the inputs above exist, and each
			// calls getParameter on m_objPref, so setPageData must have run first.
			out_Renamed.println("<script>");
			out_Renamed.println("SetSingleParameter('SAFEMARG_PEAK_TORQUE','" + m_objPref.getParameter("SAFEMARG_PEAK_TORQUE").StringValue + "');");
			out_Renamed.println("SetSingleParameter('SAFEMARG_CONT_TORQUE','" + m_objPref.getParameter("SAFEMARG_CONT_TORQUE").StringValue + "');");
			out_Renamed.println("SetSingleParameter('SAFEMARG_SPEED','" + m_objPref.getParameter("SAFEMARG_SPEED").StringValue + "');");
			out_Renamed.println("SetSingleParameter('SAFEMARG_RATIO','" + m_objPref.getParameter("SAFEMARG_RATIO").StringValue + "');");

			// ApplySafetyMargin and ReturnToApplication hand control back to the host by
			// navigating to WebCDBroker: pseudo-URLs, the first naming UpdateAppSafetyMargin and
			// the second ChangePreftoApp.
			out_Renamed.println("    function ApplySafetyMargin()");
			out_Renamed.println("    {");
			out_Renamed.println("         document.location.href='WebCDBroker:UpdateAppSafetyMargin()';");
			out_Renamed.println("    }");
			out_Renamed.println("    function ReturnToApplication()");
			out_Renamed.println("    {");
			out_Renamed.println("         document.location.href='WebCDBroker:ChangePreftoApp()';");
			out_Renamed.println("    }");
			out_Renamed.println("</script>");
		}

		/// <summary>
		/// After this, generating the page again needs a fresh setPageData call.
		/// </summary>
		public override void  uninitializePage()
		{
			m_objPref= null;
		}

		/// <summary>
		/// STAThread runs Main in a single-threaded COM apartment; Main drives one full page cycle
		/// with an inline sizing string.
		/// </summary>
		[STAThread]
		public static void Main(String[] args)
		{
			SafetyMarginPage objPage = new SafetyMarginPage();
			objPage.initializePage();
			// The string holds an MSPreferences record whose parameters are separated by <>, each
			// written as NAME= followed by fields split by ~; the SAFEMARG_ entries and
			// APPLICATION_NAME are the ones this page reads.
			String strInput = "CmpSizeSelectorParameters=DATA0='sellaro.sizing.MSPreferences<>VOLTAGE=1~230~0~0~0~true<>MOTOR_TYPE=1~SERVO~0~0~0~true<>REDUCER1_TYPE=1~NONE~0~0~0~true<>REDUCER2_TYPE=1~NONE~0~0~0~true<>REDUCER3_TYPE=1~NONE~0~0~0~true<>LOAD_TYPE=1~LEADSCREW~0~0~0~true<>PROFILE_TYPE=1~INDEXING~0~0~0~true<>APPLICATION_TYPE=1~LINEAR~0~0~0~true<>SHOW_IN_APPLICATION=1~HIDE~0~0~0~true<>SELECTION_TYPE=1~DATABASE~0~0~0~true<>MOTOR_FILTER=1~001~0~1~1~true<>DRIVE_FILTER=1~010~0~1~1~true<>SAFEMARG_PEAK_TORQUE=1~15~0~0~0~true<>SAFEMARG_CONT_TORQUE=1~15~0~0~0~true<>SAFEMARG_SPEED=1~15~0~0~0~true<>SAFEMARG_RATIO=1~10000~0~0~0~true<>APPLICATION_NAME=1~x.siz~0~0~0~true<>MOTOR_PARTNO=1~~0~0~0~true<>DRIVE_PARTNO=1~~0~0~0~true<>'#$@#!!#";
			objPage.setPageData(strInput);
			objPage.generateHTML();
			objPage.uninitializePage();
		}
	}
}
