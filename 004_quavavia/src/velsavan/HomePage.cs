/*
 * Renders the home page of the sizing presentation. It copies three template files under
 * PresentationPath (tab bar, body and left navigation) into out_Renamed and adds a script include
 * for the recent-files list. The body tag's onLoad calls createMruList and fnMyOnBodyLoad.
 * setPageData parses the sizing string and loads the user preferences, using a default
 * MSPreferences object when loading throws.
 */
using System;
using quavavia.sizing;
using sellaro.sizing;
using sellaro.exception;
using quavavia.accessories;

using sellaro.units;
namespace quavavia.velsavan {
    /// <summary>
    /// Exposed to COM under the ProgId "Sizing_Engine.HomePage", so COM clients can create it by
    /// that name.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true), System.Runtime.InteropServices.ProgId("Sizing_Engine.HomePage")]
    public class HomePage : NordaZaTemplate
    {
        public bool bFirstTimeLoad = false;

        private SMFileReader smf;
        private MSPreferences         m_objPref;
        private sellaro.sizing.SizingStringFactory m_objStringFactory;

		public HomePage() : base()
		{
		}

        public override void initializePage() {
            TemplateAttribute = (int)NordaZaTemplate.htmlGenerationOption.HOME;
        }

        public override void uninitializePage() {
        }

        public override void setPageData(string strSizingString) {
            m_objStringFactory = new sellaro.sizing.SizingStringFactory(strSizingString, "");
            // Any exception while loading or casting the preferences falls back to a default
            // MSPreferences, so m_objPref is not left null after this call.
            try {
                m_objPref = (MSPreferences)m_objStringFactory.loadPreferences((int)StringFactoryDefaults.ENT_USER_PREFERENCES);
            }
            catch (System.Exception) {
                m_objPref = new MSPreferences();
            }
        }

        public override string getOutputFileName() {
            // The page is written as Home.htm in the SystemSizing folder under PresentationPath,
            // the same root the templates are read from.
            return (PresentationPath + "\\SystemSizing\\" + "Home.htm");
        }

        public override void generateTabScript() {
            out_Renamed.println("<script language='javascript' src='JS/MRUList.js'></script>");
        }

        public override void generateTabBar() {
            smf = new SMFileReader(PresentationPath + "\\SystemSizing\\Template\\Home_TabBar.htm");
            out_Renamed.println(smf.FileString);
        }

        public override void generateBodyTag() {
            // createMruList comes from the MRUList.js script added in generateTabScript, so both
            // must be present in the page.
            out_Renamed.println("<body topmargin='0' leftmargin='0' onLoad='createMruList(); fnMyOnBodyLoad()'>");
        }

        public override void generateBody() {
            smf = new SMFileReader(PresentationPath + "\\SystemSizing\\Template\\HomePage.htm");
            out_Renamed.println(smf.FileString);
        }

        public override void generateConfigBar() {
            out_Renamed.println("");
        }

        public override void generateConfigurationBar() {
        }

        public override void generateLeftNavBar() {
            smf = new SMFileReader(PresentationPath + "\\SystemSizing\\Template\\Home_LeftNav.htm");
            out_Renamed.println(smf.FileString);
        }
    }
}
