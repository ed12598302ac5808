/*
 * Builds the application preferences page, Pref_App.htm. It copies the tab script, tab bar and
 * body from template files, then appends a script that fills five safety-margin fields from the
 * loaded preferences. setPageData must run before generateBody, because populateData reads
 * m_objPref. Every value passes through jsString before it enters the JavaScript. The class is
 * exposed to COM under a fixed ProgId, and a flag chooses which left navigation bar the base class
 * writes.
 */
using System;
using sellaro.webcd;
using sellaro.sizing;
using quavavia.accessories;

namespace quavavia.velsavan
{
	
	
	[System.Runtime.InteropServices.ComVisible(true), System.Runtime.InteropServices.ProgId("Sizing_Engine.PreferencesAppPage")]
	public class PreferencesAppPage : quavavia.velsavan.NordaZaTemplate
	{
		/// <summary>
		/// Reused by each generate method, so it holds only the last template read.
		/// </summary>
		private SMFileReader smf;
		private MSPreferences m_objPref;
		private string m_strAppName;
		
		public override string getOutputFileName()
		{
			return PresentationPath + "\\SystemSizing\\Pref_App.htm";
		}
		
		
		public override void initializePage()
		{
			TemplateAttribute = 8;
		}
		
		/// <summary>
		/// On any exception, including a failed APPLICATION_NAME lookup, both values fall back
		/// together: the preferences to a default MSPreferences and the name to the base class's
		/// application name.
		/// </summary>
		public override void setPageData(string LoadPageSizingString)
		{
			SizingStringFactory LoadPageContainer = new SizingStringFactory(LoadPageSizingString, "");
			
			try
			{
				m_objPref = (MSPreferences) LoadPageContainer.loadPreferences(1);
				m_strAppName = m_objPref.getParameter("APPLICATION_NAME").StringValue;
			}
			catch (System.Exception)
			{
				m_objPref = new MSPreferences();
				m_strAppName = base.getAppName();
			}
			LoadPageContainer = null;
		}
		
		public override void uninitializePage()
		{
		}
		
		public override void  generateTabScript()
		{
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\Pref_AppTabScript.htm");
			out_Renamed.println(smf.FileString);
		}
		
		public override void  generateBody()
		{
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\Pref_AppPage.htm");
			out_Renamed.println(smf.FileString);
			
			// The field-filling script is printed after the template body, so it appears later in
			// the page than the template markup.
			populateData();
		}
		
		public override void  generateTabBar()
		{
			smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\Pref_AppTabBar.htm");
			out_Renamed.println(smf.FileString);
		}
		
		public override void  generateBodyTag()
		{
			out_Renamed.println("<body bgcolor='#FFFFFF' text='#000000' topmargin=0 leftmargin=0 " + "onLoad=MM_preloadImages('images/siz_resultscia.gif','images/siz_systemcia.gif') " + "marginwidth=0 marginheight=0>");
		}
		
		/// <summary>
		/// Each value is placed inside a single-quoted JavaScript literal, which is why every one
		/// goes through jsString.
		/// </summary>
		public virtual void  populateData()
		{
			out_Renamed.println("<script>");
			out_Renamed.println("SetSingleParameter('SAFEMARG_PEAK_TORQUE','" + jsString(m_objPref.getParameter("SAFEMARG_PEAK_TORQUE").StringValue) + "');");
			out_Renamed.println("SetSingleParameter('SAFEMARG_CONT_TORQUE','" + jsString(m_objPref.getParameter("SAFEMARG_CONT_TORQUE").StringValue) + "');");
			out_Renamed.println("SetSingleParameter('SAFEMARG_SPEED','" + jsString(m_objPref.getParameter("SAFEMARG_SPEED").StringValue) + "');");
			out_Renamed.println("SetSingleParameter('SAFEMARG_RATIO','" + jsString(m_objPref.getParameter("SAFEMARG_RATIO").StringValue) + "');");
			out_Renamed.println("SetSingleParameter('SAFEMARG_SHUNT','" + jsString(m_objPref.getParameter("SAFEMARG_SHUNT").StringValue) + "');");
			out_Renamed.println("CreateWebCDIntfHandle();");
			out_Renamed.println("OverrideMakeString(GetSystemComboValues);");
			out_Renamed.println("</script>");
		}
		
		private static string jsString(string value)
		{
			if (value == null)
				return "";
			System.Text.StringBuilder sb = new System.Text.StringBuilder(value.Length);
			foreach (char c in value)
			{
				if (c == '\\' || c == '\'' || c == '"' || c == '<' || c == '>' || c == '&' || c < ' ' || c == '\u2028' || c == '\u2029')
					sb.Append("\\u").Append(((int) c).ToString("x4"));
				else
					sb.Append(c);
			}
			return sb.ToString();
		}
		
		public override void  generateLeftNavBar()
		{
			// The flag is set and cleared by the two methods below. When set, it selects the base
			// class's preferences-specific bar instead of the normal one.
			if (bComingToPreferencesFromHomePage)
				base.generateLeftNavBarForPreferences();
			else
				base.generateLeftNavBar();
		}
		
		public virtual void  setPrefLastPageFlag()
		{
			bComingToPreferencesFromHomePage = true;
		}
		
		public virtual void  resetPrefLastPageFlag()
		{
			bComingToPreferencesFromHomePage = false;
		}
	}
}
