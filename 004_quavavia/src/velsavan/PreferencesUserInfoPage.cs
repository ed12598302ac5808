/*
 * Renders the user-information preferences page. Three HTML templates are copied to the page
 * writer for the tab script, the tab bar and the body, and the body is followed by a script that
 * fills each field from an MSUserInfo. setPageData must run before generateBody because
 * populateData reads that object. A sizing string that fails to load yields a new MSUserInfo
 * instead. A flag switched by setPrefLastPageFlag and resetPrefLastPageFlag picks which left
 * navigation bar the base class draws.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

using sellaro;
using sellaro.sizing;
using sellaro.webcd;

using quavavia.sizing;

namespace quavavia.velsavan
{
    [ComVisible(true)]
    [ProgId("Sizing_Engine.PreferencesUserInfoPage")]
    public class PreferencesUserInfoPage : quavavia.velsavan.NordaZaTemplate
    {
    #region	Data Members

        /// <summary>
        /// Reused reader: each generate method replaces it with the template it needs and prints
        /// the whole file text.
        /// </summary>
        private SMFileReader smf;
        /// <summary>
        /// Set by setPageData and read field by field in populateData.
        /// </summary>
        private MSUserInfo objUserInfo;

    #endregion	Data Members

    #region	Methods

        public override string getOutputFileName()
        {
            return this.PresentationPath + "\\SystemSizing\\Pref_User.htm";
        }

        public override void initializePage()
        {
            this.TemplateAttribute = 10;
        }

        public override void uninitializePage()
        {
        }

        public override void generateTabScript()
        {
            smf = new SMFileReader(this.PresentationPath + "\\SystemSizing\\template\\Pref_UserTabScript.htm");
            this.out_Renamed.println(smf.FileString);
        }

        public override void generateBody()
        {
            smf = new SMFileReader(this.PresentationPath + "\\SystemSizing\\template\\Pref_UserPage.htm");
            this.out_Renamed.println(smf.FileString);
            // populateData runs right after the body template, so its script follows the markup it
            // fills.
            populateData();
        }


        public override void generateTabBar()
        {
            smf = new SMFileReader(this.PresentationPath + "\\SystemSizing\\template\\Pref_UserTabBar.htm");
            this.out_Renamed.println(smf.FileString);
        }

        public override void generateBodyTag()
        {
            out_Renamed.println("<body bgcolor='#FFFFFF' text='#000000' topmargin=0 leftmargin=0 onLoad=MM_preloadImages('images/siz_resultscia.gif','images/siz_systemcia.gif') marginwidth=0 marginheight=0>");
        }


        public override void setPageData(string UserInfoPageString)
        {
            SizingStringFactory objSizingStringFactory = new SizingStringFactory(UserInfoPageString, "");
            try
            {
                this.objUserInfo = (MSUserInfo)objSizingStringFactory.loadUserInfo(1);
            }
            catch (Exception)
            {
                // Any load or cast failure falls back to a new MSUserInfo, so populateData still
                // has an object to read.
                objUserInfo = new MSUserInfo();
            }
        }

        public virtual void populateData()
        {
            this.out_Renamed.println("<script language='JavaScript'>");

            String sapplName = objUserInfo.getStringVal("APPLNAME");

            this.out_Renamed.println("SetSingleParameter('APPLNAME',unescape('" + escapeScriptString(sapplName) + "'));");
            this.out_Renamed.println("SetSingleParameter('COMPANYNAME',unescape('" + escapeScriptString(objUserInfo.getStringVal("COMPANYNAME")) + "'));");
            this.out_Renamed.println("SetSingleParameter('CONTACTNAME',unescape('" + escapeScriptString(objUserInfo.getStringVal("CONTACTNAME")) + "'));");
            this.out_Renamed.println("SetSingleParameter('PHONE',unescape('" + escapeScriptString(objUserInfo.getStringVal("PHONE")) + "'));");
            this.out_Renamed.println("SetSingleParameter('FAX',unescape('" + escapeScriptString(objUserInfo.getStringVal("FAX")) + "'));");
            this.out_Renamed.println("SetSingleParameter('ADDRESS',unescape('" + escapeScriptString(objUserInfo.getStringVal("ADDRESS")) + "'));");
            this.out_Renamed.println("SetSingleParameter('CUSTEMAIL',unescape('" + escapeScriptString(objUserInfo.getStringVal("CUSTEMAIL")) + "'));");
            this.out_Renamed.println("SetSingleParameter('REP',unescape('" + escapeScriptString(objUserInfo.getStringVal("REP")) + "'));");
            this.out_Renamed.println("SetSingleParameter('PREPFROM',unescape('" + escapeScriptString(objUserInfo.getStringVal("PREPFROM")) + "'));");
            this.out_Renamed.println("SetSingleParameter('PREPPHONE',unescape('" + escapeScriptString(objUserInfo.getStringVal("PREPPHONE")) + "'));");
            this.out_Renamed.println("SetSingleParameter('PREPEMAIL',unescape('" + escapeScriptString(objUserInfo.getStringVal("PREPEMAIL")) + "'));");
            this.out_Renamed.println("SetSingleParameter('NOTES',unescape('" + escapeScriptString(objUserInfo.getStringVal("NOTES")) + "'));");

            this.out_Renamed.println("</script>");
        }

        private static string escapeScriptString(string value)
        {
            if (value == null)
                return "";
            StringBuilder sb = new StringBuilder(value.Length);
            foreach (char c in value)
            {
                if (c == '\\' || c == '\'' || c == '"' || c == '<' || c == '>' || c == '&'
                    || c < 0x20 || c == '\u2028' || c == '\u2029')
                    sb.Append("\\u").Append(((int)c).ToString("x4"));
                else
                    sb.Append(c);
            }
            return sb.ToString();
        }

        public override void generateLeftNavBar()
        {
            // After setPrefLastPageFlag, the preferences variant of the navigation bar is drawn;
            // otherwise the standard one is.
            if (this.bComingToPreferencesFromHomePage == true)
                base.generateLeftNavBarForPreferences();
            else
                base.generateLeftNavBar();
        }

        public virtual void setPrefLastPageFlag()
        {
            this.bComingToPreferencesFromHomePage = true;
        }

        public virtual void resetPrefLastPageFlag()
        {
            this.bComingToPreferencesFromHomePage = false;
        }

    #endregion	Methods
    }
}
