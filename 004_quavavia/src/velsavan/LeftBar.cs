/*
 * Writes the application's left navigation bar as an HTML fragment to leftbar.htm under the
 * presentation path. setPageData must run before generateHTML. It parses the sizing string, loads
 * preferences (falling back to defaults on any error) and keeps the application name that
 * generateBody prints above the links. generateHTML opens a file writer, lets generateBody print
 * fixed table markup, then closes the file. The links call WebCDBroker: actions for app info,
 * preferences, save, save as, new, open and help. Main runs that sequence once with a built-in
 * sizing string.
 */
using System;
using sellaro.webcd;
using sellaro.sizing;
using quavavia;
using quavavia.accessories;

namespace quavavia.velsavan
{
	
	
	/// <summary> 
	/// Writes the left navigation bar of the application pages.
	/// </summary>
	public class LeftBar:NordaZaTemplate
	{
		
		/// <summary>
		/// Preferences loaded by setPageData. This class only reads APPLICATION_NAME from them.
		/// </summary>
		MSPreferences m_objPref;
		
		/// <summary>
		/// Application name printed at the top of the link list. It stays null until setPageData
		/// runs.
		/// </summary>
		string strFileName;
		
		public LeftBar():base()
		{
		}
		
		/// <summary>
		/// Returns a fixed path under PresentationPath with backslash separators, so every page
		/// generated by this class targets the same file.
		/// </summary>
		public override string getOutputFileName()
		{
			return PresentationPath + "\\SystemSizing\\template\\leftbar.htm";
		}
		
		/// <summary>
		/// initializePage, generateBodyTag and uninitializePage do nothing here; the bar is written
		/// without a body tag.
		/// </summary>
		public override void  initializePage()
		{
		}
		
		public override void  generateBodyTag()
		{
		}
		
		public override void  generateBody()
		{
			// All output goes through out_Renamed. generateHTML points it at the output file
			// before calling this method, so calling generateBody on its own writes to whatever
			// writer is current.
			out_Renamed.println("<table width=95% border=0 cellspacing=0 cellpadding=0 bgcolor=#007B52>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("      <td>");
			out_Renamed.println("          <table width=100% border=0 cellspacing=0 cellpadding=0>");
			out_Renamed.println("           <tr>");
			out_Renamed.println("             <td width=3>&nbsp;</td>");
			out_Renamed.println("               <td>");
			out_Renamed.println("                 <table width=80 border=0 bgcolor=#FFFFFF height=15 cellpadding=0 cellspacing=0>");
			out_Renamed.println("                   <tr valign=middle>");
			out_Renamed.println("                    <td>");
			out_Renamed.println("                     <div align=center><font face='Arial, Helvetica, sans-serif' size=1 color=#007B52><b>");
			out_Renamed.println("                         </b></font></div>");
			out_Renamed.println("               </td>");
			out_Renamed.println("           </tr>");
			out_Renamed.println("           </table>");
			out_Renamed.println("      </td>");
			out_Renamed.println("   </tr>");
			out_Renamed.println("</table>");
			out_Renamed.println("<table width=98% border=0>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("    <td bgcolor=#007B52><b><font face='Verdana, Arial, Helvetica, sans-serif, Tahoma'><b><font size=1 color=#FFFFFF></b></font></b></font></td>");
			out_Renamed.println("   </tr>");
			out_Renamed.println("</table>");
			out_Renamed.println("    <p></p>");
			out_Renamed.println("<table width=95% border=0 cellspacing=0 cellpadding=0>");
			out_Renamed.println("  <tr>");
			// The name is HTML-encoded because it comes from preference data. A null name, as
			// before setPageData, encodes to null and prints as an empty cell.
			out_Renamed.println("    <td align=left><span class=submenu><font color=#FFFFFF>" + System.Net.WebUtility.HtmlEncode(strFileName) + "</font></a></span></td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("   <td height=8 align=left></td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr>");
			// These hrefs are not web URLs; each names a WebCDBroker: action such as AppInfo().
			// The empty rows with height 8 only space the links apart.
			out_Renamed.println("    <td align=left><span class=submenu><a href='WebCDBroker:AppInfo()'><font color=#FFFFFF>Application Title Page</font></a></span></td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("   <td height=8 align=left></td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("    <td align=left><span class=submenu><a href='WebCDBroker:AppPreferences()'><font color=#FFFFFF>Preferences</font></a></span></td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("    <td height=8 align=left></td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("    <td align=left><span class=submenu><a href='WebCDBroker:AppSave()'><font color=#FFFFFF>Save Application</font></a></span></td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("    <td height=8 align=left></td>");
			out_Renamed.println("   </tr>");
			out_Renamed.println("   <tr>");
			out_Renamed.println("     <td align=left><span class=submenu><a href='WebCDBroker:AppSaveas()'><font color=#FFFFFF>Save Application As</font></a></span></td>");
			out_Renamed.println("   </tr>");
			out_Renamed.println("   <tr>");
			out_Renamed.println("     <td align=left height=8></td>");
			out_Renamed.println("   </tr>");
			out_Renamed.println("   <tr>");
			out_Renamed.println("     <td align=left><span class=submenu><a href='WebCDBroker:AppNew()'><font color=#FFFFFF>New Application</font></a></span></td>");
			out_Renamed.println("   </tr>");
			out_Renamed.println("</table>");
			out_Renamed.println("<p></p>");
			out_Renamed.println("<table width=95% border=0 cellspacing=0 cellpadding=0>");
			out_Renamed.println("  <tr>");
			out_Renamed.println("    <td align=left><span class=submenu><a href='WebCDBroker:AppOpen()'><font color=#FFFFFF>Open Existing Application</font></a></span></td>");
			out_Renamed.println("   </tr>");
			out_Renamed.println("   <tr>");
			out_Renamed.println("     <td height=8 align=left></td>");
			out_Renamed.println("    </tr>");
			out_Renamed.println("    <tr>");
			out_Renamed.println("       <td align=left><span class=submenu><a href='WebCDBroker:AppHelp()'><font color=#FFFFFF>Help</font></a></span></td>");
			out_Renamed.println("    </tr>");
			out_Renamed.println("    <tr>");
			out_Renamed.println("       <td height=8 align=left></td>");
			out_Renamed.println("    </tr>");
			out_Renamed.println("    <tr>");
			out_Renamed.println("       <td align=left><span class=submenu></span></td>");
			out_Renamed.println("    </tr>");
			out_Renamed.println("    <tr>");
			out_Renamed.println("       <td height=8></td>");
			out_Renamed.println("    </tr>");
			out_Renamed.println("    <tr>");
			out_Renamed.println("       <td></td>");
			out_Renamed.println("    </tr>");
			out_Renamed.println("</table>");
			out_Renamed.println("<p><br>");
			out_Renamed.println("</p>");
			out_Renamed.println("</td></tr></table>");
		}
		
		
		public override void  generateHTML()
		{
			// The writer is created first, then out_Renamed is cast to CmpFileOutputWriter, so
			// out_Renamed must hold that type at this point. openFile must come before
			// generateBody and closeFile after it.
			OutputWriter = new CmpFileOutputWriter(getOutputFileName());
			((CmpFileOutputWriter) out_Renamed).openFile();
			generateBody();
			((CmpFileOutputWriter) out_Renamed).closeFile();
		}
		
		/// <summary>
		/// Any exception while parsing the string or casting the result is caught and replaced by a
		/// default MSPreferences, so a malformed string still produces a page.
		/// </summary>
		public override void  setPageData(string LoadPageSizingString)
		{
			SizingStringFactory LoadPageContainer = new SizingStringFactory(LoadPageSizingString, "");
			
			try
			{
				m_objPref = (MSPreferences) LoadPageContainer.loadPreferences(1);
			}
			catch (System.Exception)
			{
				m_objPref = new MSPreferences();
			}
			
			// Read after the fallback, so the name comes from either the loaded or the default
			// preferences.
			strFileName = m_objPref.getParameter("APPLICATION_NAME").StringValue;
			
			// Also echoes the name to standard output.
			System.Console.Out.WriteLine(strFileName);
		}
		
		public override void  uninitializePage()
		{
		}
		
		/// <summary>
		/// STAThread runs the main thread in a single-threaded COM apartment.
		/// </summary>
		[STAThread]
		public static void  Main(string[] args)
		{
			LeftBar myLeftBar = new LeftBar();
			// Sizing string handed to setPageData in the format SizingStringFactory parses;
			// APPLICATION_NAME inside it supplies the printed name.
			string LoadPageSizingString = "CmpSizeSelectorParameters=DATA0='sellaro.sizing.MSPreferences<>APPLICATION_NAME=1~" + "Harp.siz~0~0~0~true<>VOLTAGE=1~230~0~0~0~true<>MOTOR_TYPE=1~SERVO~0~0~0~true" + "<>REDUCER1_TYPE=1~NONE~0~0~0~true<>REDUCER2_TYPE=1~NONE~0~0~0~true<>REDUCER3_TYPE=" + "1~NONE~0~0~0~true<>LOAD_TYPE=1~CONVEYOR~0~0~0~true<>PROFILE_TYPE=1~INDEXING~0~0~" + "0~true<>APPLICATION_TYPE=1~LINEAR~0~0~0~true<>SHOW_IN_APPLICATION=1~HIDE~0~0~0~" + "true<>SELECTION_TYPE=1~DATABASE~0~0~0~true<>MOTOR_FILTER=1~ALL~0~0~0~true<>" + "DRIVE_FILTER=1~ALL~0~0~0~true<>SAFEMARG_PEAK_TORQUE=1~~0~0~0~true<>SAFEMARG_CONT_TORQUE=1~~0~0~0~true" + "<>SAFEMARG_SPEED=1~~0~0~0~true<>SAFEMARG_RATIO=1~~0~0~0~true<>'#$@#!!#";
			
			// Calls the page steps in the order the class needs: setup, data, output, cleanup.
			myLeftBar.initializePage();
			myLeftBar.setPageData(LoadPageSizingString);
			myLeftBar.generateHTML();
			myLeftBar.uninitializePage();
		}
	}
}
