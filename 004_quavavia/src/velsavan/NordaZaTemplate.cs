/*
 * Builds the HTML pages of a sizing application by writing markup line by line through
 * out_Renamed, which it inherits from WebCDPage. generateHTML is the only method that drives a
 * whole page: it opens the file named by getOutputFileName, writes the head, top bar, config bar
 * and left navigation, lets subclasses fill in tabs and body, then adds the bottom border and
 * bottom bar, and finally writes a component script before it closes the file. Nearly every
 * generator branches on TemplatePage, so a page must set TemplateAttribute before generation.
 * TemplatePage decides which entry is highlighted and which icons and scripts are emitted. The
 * presentation path, application name, load type, branding strings and bottom links are static, so
 * every page instance shares them.
 */
using System;
using sellaro.webcd;
using SMFileReader = quavavia.velsavan.SMFileReader;
using System.Windows.Forms;
namespace quavavia.velsavan
{
    public  abstract class NordaZaTemplate : WebCDPage
    {
        protected bool bComingToPreferencesFromHomePage = false;
        /// <summary>
        /// Page identifiers. TemplateAttribute stores one of them in TemplatePage, and the
        /// generators compare against them to choose highlighting, icons and scripts.
        /// </summary>
        public const int SYSTEMPAGE = 1;
        public const int REDUCTIONPAGE = 2;
        public const int LOADPAGE = 3;
        public const int PROFILEPAGE = 4;
        public const int RESULTPAGE = 5;
        public const int UNITSPAGE = 6;
        public const int SELECTIONPAGE = 7;
        public const int SAFETYMARGINPAGE = 8;
        public const int INERTIAPAGE = 9;
        public const int USERINFOPAGE = 10;
        public const int HOMEPAGE = 11;

        public const int SOLUTIONLISTPAGE = 13;
        public const int PRINTPAGE = 14;
        public const int EXPORTTOWORDPAGE = 15;
        public const int PROFILECAMPAGE =16;
        /// <summary>Template of the home page.</summary>
        public enum htmlGenerationOption { HOME = HOMEPAGE }
        /// <summary>Template of the reduction input page.</summary>
        public enum PageAttributes { INPUT_PAGE = REDUCTIONPAGE }
        /// <summary>Templates of the profile page: the velocity profile or the cam profile.</summary>
        public enum TemplateAttr { ALL_PRODUCTS = PROFILEPAGE, CURRENT_PROD_SERIES = PROFILECAMPAGE }
        /// <summary>Templates a printed page is written for: print (PDF) or Word.</summary>
        public enum FILETYPE { PDF1 = PRINTPAGE, DOC1 = EXPORTTOWORDPAGE }
        /// <summary>
        /// Values of a profile group's CURVE_ID and GROUP_ID; an indexing profile starts at 1 for
        /// both, a linear curve in a linear indexing group.
        /// </summary>
        public enum mprofileValueType
        {
            /// <summary>
            /// CURVE_LINEAR and GROUP_LINEAR_INDEXING share the value 1, as do CURVE_S and
            /// GROUP_LINEAR_SEGMENT with 2. Members with the same number compare equal, so a value
            /// of this enum can't tell a curve constant from a group constant.
            /// </summary>
            CURVE_LINEAR = 1, CURVE_S = 2,
            GROUP_LINEAR_INDEXING = 1, GROUP_LINEAR_SEGMENT = 2, GROUP_S_INDEXING = 3, GROUP_S_SEGMENT = 4
        }
        /// <summary>Value of a lift cam's CAM_TYPE when its thrust is given against distance.</summary>
        public enum liftCamType { THRUST_VS_DISTANCE = 1 }
        /// <summary>
        /// These are static strings, not constants, so they can be reassigned. m_strAppLoadType
        /// starts out equal to SIZINGLOAD.
        /// </summary>
        public static string SIZINGLOAD = "SIZINGLOAD";
        public static string PRODUCTSETLOAD = "PRODUCTSETLOAD";
        /// <summary>
        /// Branding values shared by all pages. strDriveIcon and strMotorIcon go straight into img
        /// src attributes on the system page's configuration bar, so while they are still empty
        /// those images have an empty src.
        /// </summary>
        public static string strBackgroundColor = "";
        public static string strMotorIcon = "";
        public static string strDriveIcon = "";		
        public static string strTopLeftLogo = "";
        public static string strTopRightLogo = "";
        public static string strTopMiddleLogo = "";
        public static string strTopLeftLogoLink = "";
        public static string strTopRightLogoLink = "";
        public static string strTopMiddleLogoLink = "";
        /// <summary>
        /// generateLinkBar reads slots 1 through intRecCount of these arrays and never reads slot
        /// 0. The arrays are fixed at 15 entries, so intRecCount must stay at 14 or below, or the
        /// loop throws IndexOutOfRangeException. strBottomLink becomes the href and
        /// strBottomLinkURL becomes the visible text.
        /// </summary>
        public static string[] strBottomLink = new string[15];
        public static string[] strBottomLinkURL = new string[15];
        /// <summary>
        /// This field is static, so setAppLoadType on any page changes the value that every other
        /// page reads.
        /// </summary>
        public static string m_strAppLoadType = SIZINGLOAD;
        /// <summary>
        /// Holds one of the page constants. Its default of 0 matches none of them, so until
        /// TemplateAttribute is set, no navigation entry is highlighted and every page gets the
        /// non-highlighted images.
        /// </summary>
        public int TemplatePage;
        /// <summary>
        /// Number of bottom links that generateLinkBar writes. It is shared by all pages and must
        /// agree with how many slots of strBottomLink and strBottomLinkURL have been filled.
        /// </summary>
        public static int intRecCount = 0;
        public string strHomePage = null;
        /// <summary>
        /// generateComponentBar reads strTempLoad, strTempReducer1 and strTempReducer2 to decide
        /// which component entries go into its script. An empty string, or NONE for a reducer,
        /// leaves that entry out.
        /// </summary>
        public string strTempLoad = "";
        public string strTempReducer1 = "";
        public string strTempReducer2 = "";
        public string strTempDrive = "";
        public string strTempMotor = "";
        public string strTempMotion = "";
        public string strReducer1_ET = "";
        public string strReducer2_ET = "";
        /// <summary>
        /// A single reader field that generateTopBar, generateConfigBar and generateBottomBorder
        /// each overwrite with a new SMFileReader before they print its FileString.
        /// </summary>
        SMFileReader smf;
        /// <summary>
        /// Static, so setAppName on any instance changes the name that later pages write into their
        /// scripts.
        /// </summary>
        private static string m_strApplicationName = "Untitled Application";
        //Get presentation layer
        private static string m_strPresentationPath;

        public NordaZaTemplate()
        {

        }

        /// <summary>
        /// generateHTML passes this name to CmpFileOutputWriter, so each concrete page decides
        /// which file it writes to.
        /// </summary>
        public abstract string getOutputFileName();
        /// <summary>
        /// The property is virtual, but its backing field is static, so setting it through one page
        /// changes the path for every page unless a subclass overrides the property.
        /// </summary>
        public virtual string PresentationPath
        {
            get
            {
                return m_strPresentationPath; 
            }
            set
            {
                m_strPresentationPath = value; 
            }
        }
        /// <summary>
        /// Returns the shared static name. generateHTML writes it into the v_AppName script
        /// variable, and generateMouseRightClickTrap writes it into the broker commands it emits.
        /// </summary>
        public virtual string getAppName()
        {
            return m_strApplicationName;
        }
        /// <summary>
        /// The new name only reaches pages generated after this call, because the name is copied
        /// into the markup as text at generation time.
        /// </summary>
        public virtual void setAppName(String strName)
        {
            m_strApplicationName = strName; 
        }
        /// <summary>
        /// Returns the shared load type, SIZINGLOAD unless setAppLoadType has changed it.
        /// </summary>
        public string getAppLoadType()
        {
            return m_strAppLoadType;
        }
        public void setAppLoadType(String strName)
        {
            m_strAppLoadType = strName; 
        }
        /// <summary>
        /// Write-only. This is the way a page records which page it is. It has to run before
        /// generateHTML, because the navigation, configuration bar, bottom bar, scripts and
        /// component bar all branch on TemplatePage.
        /// </summary>
        public virtual int TemplateAttribute
        {
            set
            {
                TemplatePage = value;
            }
        }
        /// <summary>
        /// Empty hook. generateHTML calls it inside the head, after the global-variables script is
        /// included, so an override can write tab-related script there.
        /// </summary>
        public virtual void generateTabScript()
        {
        }
        /// <summary>
        /// Copies TopBar.htm from the template folder into the output unchanged. Unlike
        /// generateBottomBar it does not go through ReadHTML, so SMFileReader decides what happens
        /// when the file is missing.
        /// </summary>
        public virtual void generateTopBar()
        {
            smf = new SMFileReader(PresentationPath + "\\SystemSizing\\Template\\TopBar.htm");
            out_Renamed.println(smf.FileString);
        }
        /// <summary>
        /// Copies ConfigBar.htm from the template folder into the output unchanged. generateHTML
        /// calls it right after the top bar.
        /// </summary>
        public virtual void generateConfigBar()
        {
             smf = new SMFileReader (PresentationPath + "\\SystemSizing\\Template\\ConfigBar.htm");
             out_Renamed.println (smf.FileString);
        }

        /// <summary>
        /// Overridable hook; its body in this class is empty.
        /// </summary>
        public virtual void getSettingsfromDatabase()
        {
        }

        public virtual void generateHomePageLeftBar()
        {
        }

        /// <summary>
        /// Writes the main left navigation as three tables: a top spacer with an image, a grey menu
        /// table, and a bottom image row. A workflow entry that matches TemplatePage is written as
        /// red text with no link, and every other entry links to its page. For example, with
        /// TemplatePage equal to LOADPAGE, Load is red while System, Reduction, Motion and Results
        /// are links.
        /// </summary>
        public virtual void generateLeftNavBar()
        {
            out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0'>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td align='right' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td align='right' height='30'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td><img src='images/siz_top.gif' width='107' height='6'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("</table>");

            out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0' bgcolor='DDDDDD'>");
            out_Renamed.println("<tr>");
            // This first cell spans the menu's rows and draws the vertical rule beside the
            // entries. Adding or removing menu rows changes how far it reaches.
            out_Renamed.println("<td rowspan='31' bgcolor='736981' valign='top' align='right'><img src='images/leftline.gif' width='1' height='100%'></td>");
            out_Renamed.println("<td colspan='2'>&nbsp;</td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            if (TemplatePage == SYSTEMPAGE)
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#FF0000'>System</font></td>");
            else
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='system.htm' class='noUnderline'>System</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            if (TemplatePage == REDUCTIONPAGE)
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#FF0000'>Reduction</font></td>");
            else
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='Reduction.htm' class='noUnderline'>Reduction</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            if (TemplatePage == LOADPAGE)
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#FF0000'>Load</font></td>");
            else
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='Load.htm' class='noUnderline'>Load</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            if (TemplatePage == PROFILEPAGE)
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#FF0000'>Motion</font></td>");
            else
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='MultiSegmentMotion.htm' class='noUnderline'>Motion</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            // The solution-list page counts as part of Results, so Results is highlighted on
            // either of these two pages.
            if (TemplatePage == RESULTPAGE || TemplatePage == SOLUTIONLISTPAGE)
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#FF0000'>Results</font></td>");
            else
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='Results.htm' class='noUnderline'>Results</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='25'></td>");
            out_Renamed.println("</tr>");
            //save project
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            // Save Project and Save as use WebCDBroker: hrefs instead of page links, so clicking
            // them runs a broker command instead of loading an htm file.
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='WebCDBroker:ProjSave(\"\")' class='noUnderline'>Save");
            out_Renamed.println("Project</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='WebCDBroker:ProjSaveAs(\"\")' class='noUnderline'>Save");
            out_Renamed.println("as </a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            // Print is highlighted only on the print page. Everywhere else it calls openPrintpage
            // from script instead of linking to a page.
            if (TemplatePage == PRINTPAGE)
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#FF0000'>Print</font></td>");
            else
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='javascript:openPrintpage();' class='noUnderline'>Print</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='Webcdbroker:ExportToWord(\"\")' class='noUnderline'>Export");
            out_Renamed.println("to Word</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");

            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            // Export Profile is only active on RESULTPAGE. On every other page, including the
            // solution list, it shows as grey text with no link.
            if (TemplatePage == RESULTPAGE)
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='javascript:fnOpenExportProfileToCSVPopup()' class='noUnderline'>Export Profile</a></font></td>");
            else
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#666666'>Export Profile</font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");

            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            // The units, user info and safety margin pages all count as Preferences.
            // generateLeftNavBarForPreferences uses the same test.
            if (TemplatePage == UNITSPAGE || TemplatePage == USERINFOPAGE || TemplatePage == SAFETYMARGINPAGE)
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#FF0000'>Preferences</font></td>");
            else
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='Pref_Units.htm' class='noUnderline'>Preferences</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='WebCDBroker:AppHelp(\"\")' class='noUnderline'>Help</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");

            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            // The C# literal holds four backslashes, so the emitted href contains two backslashes
            // between the folder and the file name.
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href=javascript:LaunchPop2('Sizing%20Tutorial\\\\SizingTut.htm') class='noUnderline'>Tutorial</a></font></td>");
            out_Renamed.println("</tr>");

            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='25'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'>&nbsp;</td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='WebCDBroker:ExitAxis(\"\")' class='noUnderline'>Project");
            out_Renamed.println("View</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2'><img src='Images/siz_grph.gif' width='105' height='88'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("</table>");

            out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0'>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td align='left'><img src='Images/siz_bot.gif' width='107' height='6'></td>");
            // A hidden input named printing whose onClick calls openPrintpage, written next to the
            // bottom image.
            out_Renamed.println("<td><input type='hidden' name='printing' size='50' onClick='openPrintpage();'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("</table>");
        }
        /// <summary>
        /// Writes the left navigation used inside Preferences. System, Reduction, Load, Motion,
        /// Save Project, Save as, Print and Export to Word appear as grey text with no links. Only
        /// Preferences, Help, Tutorial and Exit Preferences are active, and Exit Preferences links
        /// back to Home.htm.
        /// </summary>
        public virtual void generateLeftNavBarForPreferences()
        {
            out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0'>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td align='right' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td align='right' height='30'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td><img src='Images/siz_top.gif' width='107' height='6'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("</table>");

            out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0' bgcolor='DDDDDD'>");
            out_Renamed.println("<tr>");
            // Spans 29 rows, where the main navigation uses 31, because this menu has fewer rows.
            out_Renamed.println("<td rowspan='29' bgcolor='736981' valign='top' align='right'><img src='Images/leftline.gif' width='1' height='100%'></td>");
            out_Renamed.println("<td colspan='2'>&nbsp;</td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#666666'>System</font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#666666'>Reduction</font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#666666'>Load</font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#666666'>Motion</font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            // This row holds only the narrow spacer cell. It is where the Results entry sits in
            // the main navigation.
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='25'></td>");
            out_Renamed.println("</tr>");
            //save project
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#666666'>Save Project</font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#666666'>Save as</font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");

            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#666666'>Print</font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#666666'>Export to Word</font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            // Preferences is red, with no link, while TemplatePage is one of the three preference
            // pages. On any other page it links to Pref_Units.htm.
            if (TemplatePage == UNITSPAGE || TemplatePage == USERINFOPAGE || TemplatePage == SAFETYMARGINPAGE)
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1' color='#FF0000'>Preferences</font></td>");
            else
                out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='Pref_Units.htm' class='noUnderline'>Preferences</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='WebCDBroker:AppHelp(\"\")' class='noUnderline'>Help</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            //Tutorial
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'></td>");
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href=javascript:LaunchPop2('Sizing%20Tutorial\\\\SizingTut.htm') class='noUnderline'>Tutorial</a></font></td>");
            out_Renamed.println("</tr>");

            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='25'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width='5'>&nbsp;</td>");
            // Exit Preferences goes to Home.htm, where the main navigation shows Project View as a
            // broker command instead.
            out_Renamed.println("<td><font face='Verdana, Arial, Helvetica, sans-serif' size='1'><a href='Home.htm' class='noUnderline'>Exit Preferences</a></font></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2' height='5'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2'><img src='Images/siz_grph.gif' width='105' height='88'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("</table>");
            out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0'>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td align='left'><img src='Images/siz_bot.gif' width='107' height='6'></td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("</table>");
        }
        /// <summary>
        /// Only HOMEPAGE gets the bottom bar that includes the Sellaro branding. All other pages
        /// use the plain variant. A missing file shows up as ReadHTML's not-found text.
        /// </summary>
        public virtual void generateBottomBar()
        {
            if (TemplatePage == HOMEPAGE)
                out_Renamed.println(ReadHTML(PresentationPath + "\\SystemSizing\\Template\\BottomBarWithSellaro.htm"));
            else
                out_Renamed.println(ReadHTML(PresentationPath + "\\SystemSizing\\Template\\BottomBarWithoutSellaro.htm"));
        }

        /// <summary>
        /// Maps a component name to its configuration-bar image for the current page. The component
        /// whose page is showing gets the dn image. For example, on LOADPAGE, LEADSCREW gives
        /// leadscrewdn.gif, while GEARBOX falls to the non-reduction branch and gives gearbox.gif.
        /// Each group of tests runs independently, so a name that matches no test returns an empty
        /// string. A null imageName throws NullReferenceException at the first Equals.
        /// </summary>
        public virtual string paintConfigbarImage(string imageName)
        {
            string strImageForConfigbar = "";
            // On REDUCTIONPAGE, NONE maps to reducer1_cia.gif. On every other page it maps to
            // reducer_cia.gif.
            if (TemplatePage == REDUCTIONPAGE)
            {
                if (imageName.Equals("NONE"))
                    strImageForConfigbar = "images/configbar/reducer1_cia.gif";
                if (imageName.Equals("GEARBOX"))
                    strImageForConfigbar = "images/configbar/gearboxdn.gif";
                if (imageName.Equals("SPURGEAR"))
                    strImageForConfigbar = "images/configbar/spurgeardn.gif";
                if (imageName.Equals("CHAINSPROCKET"))
                    strImageForConfigbar = "images/configbar/chain&spdn.gif";
                if (imageName.Equals("BELTPULLEY"))
                    strImageForConfigbar = "images/configbar/belt&pullydn.gif";
                if (imageName.Equals("USERGEARBOX"))
                    strImageForConfigbar = "images/configbar/userdefinedgboxdn.gif";
            }
            else
            {
                if (imageName.Equals("NONE"))
                    strImageForConfigbar = "images/configbar/reducer_cia.gif";
                if (imageName.Equals("GEARBOX"))
                    strImageForConfigbar = "images/configbar/gearbox.gif";
                if (imageName.Equals("SPURGEAR"))
                    strImageForConfigbar = "images/configbar/spurgear.gif";
                if (imageName.Equals("CHAINSPROCKET"))
                    strImageForConfigbar = "images/configbar/chain&sp.gif";
                if (imageName.Equals("BELTPULLEY"))
                    strImageForConfigbar = "images/configbar/belt&pully.gif";
                if (imageName.Equals("USERGEARBOX"))
                    strImageForConfigbar = "images/configbar/userdefinedgbox.gif";
            }
            if (TemplatePage == LOADPAGE)
            {
                if (imageName.Equals("LEADSCREW"))
                    strImageForConfigbar = "images/configbar/leadscrewdn.gif";
                if (imageName.Equals("RACKPINION"))
                    strImageForConfigbar = "images/configbar/rack&piniondn.gif";
                if (imageName.Equals("CONVEYOR"))
                    strImageForConfigbar = "images/configbar/conveyerdn.gif";
                if (imageName.Equals("CYLINDER"))
                    strImageForConfigbar = "images/configbar/cylinderdn.gif";
                if (imageName.Equals("FEEDROLL"))
                    strImageForConfigbar = "images/configbar/rollfeeddn.gif";
                if (imageName.Equals("USERDEFINED"))
                    strImageForConfigbar = "images/configbar/userdefineddn.gif";
            }
            else
            {
                if (imageName.Equals("LEADSCREW"))
                    strImageForConfigbar = "images/configbar/leadscrew.gif";
                if (imageName.Equals("RACKPINION"))
                    strImageForConfigbar = "images/configbar/rack&pinion.gif";
                if (imageName.Equals("CONVEYOR"))
                    strImageForConfigbar = "images/configbar/conveyer.gif";
                if (imageName.Equals("CYLINDER"))
                    strImageForConfigbar = "images/configbar/cylinder.gif";
                if (imageName.Equals("FEEDROLL"))
                    strImageForConfigbar = "images/configbar/rollfeed.gif";
                if (imageName.Equals("USERDEFINED"))
                    strImageForConfigbar = "images/configbar/userdefined.gif";
            }

            if (TemplatePage == PROFILEPAGE)
            {
                if (imageName.Equals("MOTION"))
                    strImageForConfigbar = "images/configbar/indexdn.gif";
            }
            else
            {
                if (imageName.Equals("MOTION"))
                    strImageForConfigbar = "images/configbar/index.gif";
            }
            // Drive and motor are reversed: DRIVE gets DriveIcon.gif on SELECTIONPAGE and
            // DriveIcon1.gif elsewhere, while MOTOR gets MotorIcon1.gif on RESULTPAGE and
            // MotorIcon.gif elsewhere.
            if (TemplatePage == SELECTIONPAGE)
            {
                if (imageName.Equals("DRIVE"))
                    strImageForConfigbar = "images/configbar/DriveIcon.gif";
            }
            else
            {
                if (imageName.Equals("DRIVE"))
                    strImageForConfigbar = "images/configbar/DriveIcon1.gif";
            }
            if (TemplatePage == RESULTPAGE)
            {
                if (imageName.Equals("MOTOR"))
                    strImageForConfigbar = "images/configbar/MotorIcon1.gif";
            }
            else
            {
                if (imageName.Equals("MOTOR"))
                    strImageForConfigbar = "images/configbar/MotorIcon.gif";
            }
            return strImageForConfigbar;
        }

        /// <summary>
        /// Writes the icon row under the top bar. The system page gets a fixed two-row layout with
        /// labels, the units and safety margin pages get nothing, and every other page gets a
        /// single row of images chosen by paintConfigbarImage.
        /// </summary>
        public virtual void generateConfigurationBar()
        {
            // The system page takes its drive and motor images from the static strDriveIcon and
            // strMotorIcon. The three reducers use the default reducer image, and the load and
            // motion images are fixed.
            if (TemplatePage == SYSTEMPAGE)
            {
                out_Renamed.println("            <table width='100%' border='0' cellspacing='0' cellpadding='0'>");
                out_Renamed.println("              <tr> ");
                out_Renamed.println("                <td align='left' colspan='13' height='5'></td>");
                out_Renamed.println("              </tr>");
                out_Renamed.println("              <tr> ");
                out_Renamed.println("                <td align='left' width='40' height='50'><img name='DRIVE' src='" + strDriveIcon + "' width='32' height='32'></td>");
                out_Renamed.println("                <td align='left' width='40' height='50'>&nbsp;</td>");
                out_Renamed.println("                <td align='left' width='40' height='50'><img name='MOTOR' src='" + strMotorIcon + "' width='32' height='32'></td>");
                out_Renamed.println("                <td align='left' width='40' height='50'>&nbsp;</td>");
                out_Renamed.println("                <td align='center' width='40' height='50'><img name='REDUCER1' src='images/configbar/reducer1_cia.gif' width='32' height='32'></td>");
                out_Renamed.println("                <td align='left' width='40' height='50'>&nbsp;</td>");
                out_Renamed.println("                <td align='center' width='40' height='50'><img name='REDUCER2' src='images/configbar/reducer1_cia.gif' width='32' height='32'></td>");
                out_Renamed.println("                <td align='left' width='40' height='50'>&nbsp;</td>");
                out_Renamed.println("                <td align='center' width='40' height='50'><img name='REDUCER3' src='images/configbar/reducer1_cia.gif' width='32' height='32'></td>");
                out_Renamed.println("                <td align='left' width='40' height='50'>&nbsp;</td>");
                out_Renamed.println("                <td align='left' width='40' height='50'><img name='LOAD' src='images/configbar/load2.gif' width='32' height='32'></td>");
                out_Renamed.println("                <td align='left' width='54' height='50'>&nbsp;</td>");
                out_Renamed.println("                <td height='50'><img src='images/configbar/index.gif' width='54' height='32'></td>");
                out_Renamed.println("              </tr>");
                out_Renamed.println("              <tr valign='middle'> ");
                out_Renamed.println("                <td><font size='1' face='Arial, Helvetica, sans-serif'>&nbsp;Drive</font></td>");
                out_Renamed.println("                <td>&nbsp;</td>");
                out_Renamed.println("                <td> <font size='1' face='Arial, Helvetica, sans-serif'>&nbsp;Motor</font></td>");
                out_Renamed.println("                <td>&nbsp;</td>");
                out_Renamed.println("                <td nowrap><font size='1' face='Arial, Helvetica, sans-serif'>Reducer 1 </font></td>");
                out_Renamed.println("                <td>&nbsp;</td>");
                out_Renamed.println("                <td nowrap><font size='1' face='Arial, Helvetica, sans-serif'>Reducer 2 </font></td>");
                out_Renamed.println("                <td>&nbsp;</td>");
                out_Renamed.println("                <td nowrap><font size='1' face='Arial, Helvetica, sans-serif'>Reducer 3 </font></td>");
                out_Renamed.println("                <td>&nbsp;</td>");
                out_Renamed.println("                <td> <font size='1' face='Arial, Helvetica, sans-serif'>&nbsp;&nbsp;Load</font></td>");
                out_Renamed.println("                <td align='center'>&nbsp;</td>");
                out_Renamed.println("                <td align='left'> <font face='Arial, Helvetica, sans-serif' size='1'>&nbsp;&nbsp;&nbsp;&nbsp;Motion</font></td>");
                out_Renamed.println("              </tr>");
                out_Renamed.println("            </table>");
            }
            else
            {
                // Returning here writes no configuration bar at all on these two pages. The user
                // info page, which also counts as Preferences, still gets the generic row.
                if (TemplatePage == UNITSPAGE || TemplatePage == SAFETYMARGINPAGE)
                {
                    return;
                }
                else
                {
                    out_Renamed.println("            <table width='100%' border='0' cellspacing='0' cellpadding='0' align='center'>");
                    out_Renamed.println("              <tr align='center'> ");

                    // The generic row runs in this order: load (component 4), motion, reducers 1
                    // to 3, drive, motor. Each img keeps a fixed name such as LOAD or REDUCER1.
                    out_Renamed.println("                <td colspan='2' align='center' width='15%' height='31'><img name='LOAD' src='" + paintConfigbarImage(getComponentName(4)) + "' width='32' height='32'></td>");
                    out_Renamed.println("                <td colspan='2' width='15%' height='50'><img name='MOTION' src='" + paintConfigbarImage("MOTION") + "' width='54' height='32'></td>");
                    // With the base getComponentName, components 1 to 3 are NONE. On REDUCTIONPAGE
                    // each reducer slot therefore shows reducer1_cia.gif, and on any other page
                    // reducer_cia.gif.
                    if (!getComponentName(1).Equals("NONE"))
                    {
                        out_Renamed.println("                <td colspan='2' align='center' width='12%' height='31'><img name='REDUCER1' src='" + paintConfigbarImage(getComponentName(1)) + "' width='32' height='32'></td>");
                    }
                    else
                    {
                        out_Renamed.println("                <td colspan='2' align='center' width='12%' height='31'><img name='REDUCER1' src='" + paintConfigbarImage(getComponentName(1)) + "' width='32' height='32'></td>");
                    }
                    if (!getComponentName(2).Equals("NONE"))
                    {
                        out_Renamed.println("                <td colspan='2' align='center' width='12%' height='31'><img name='REDUCER2' src='" + paintConfigbarImage(getComponentName(2)) + "' width='32' height='32'></td>");
                    }
                    else
                    {
                        out_Renamed.println("                <td colspan='2' align='center' width='12%' height='31'><img name='REDUCER2' src='" + paintConfigbarImage(getComponentName(2)) + "' width='32' height='32'></td>");
                    }
                    if (!getComponentName(3).Equals("NONE"))
                    {
                        out_Renamed.println("                <td colspan='2' align='center' width='12%' height='31'><img name='REDUCER3' src='" + paintConfigbarImage(getComponentName(3)) + "' width='32' height='32'></td>");
                    }
                    else
                    {
                        out_Renamed.println("                <td colspan='2' align='center' width='12%' height='31'><img name='REDUCER3' src='" + paintConfigbarImage(getComponentName(3)) + "' width='32' height='32'></td>");
                    }
                    out_Renamed.println("                <td colspan='2' align='center' width='17%' height='31'><img name='DRIVE' src='" + paintConfigbarImage("DRIVE") + "' width='32' height='32'></td>");
                    out_Renamed.println("                <td align='center' width='17%' height='50'><img name='MOTOR' src='" + paintConfigbarImage("MOTOR") + "' width='32' height='32'></td>");
                    out_Renamed.println("              </tr>");
                    out_Renamed.println("            </table>");
                }
            }
        }

      
        /// <summary>
        /// Returns fixed names: 1, 2 and 3 give NONE, 4 gives LEADSCREW, 5 gives MOTOR, 7 gives
        /// FALSE, and any other number, including 6, gives an empty string. The method is virtual,
        /// so subclasses can supply real values. generateConfigurationBar calls it with 1 to 4.
        /// </summary>
        public virtual string getComponentName(int CompNo)
        {
            if (CompNo == 1)
                return "NONE";
            else
                if (CompNo == 2)
                return "NONE";
            else
                    if (CompNo == 3)
                return "NONE";
            else
                        if (CompNo == 4)
                return "LEADSCREW";
            else
                            if (CompNo == 5)
                return "MOTOR";
            else
                                if (CompNo == 7)
                return "FALSE";
            else return "";
        }

        /// <summary>
        /// Copies bottomBorder.htm from the template folder. generateHTML writes it after the body
        /// and before the bottom bar.
        /// </summary>
        public virtual void generateBottomBorder()
        {
           smf = new SMFileReader(PresentationPath + "\\SystemSizing\\Template\\bottomBorder.htm");
           out_Renamed.println(smf.FileString); 
        }
        public virtual void generateTabBar()
        {
        }
      
        /// <summary>
        /// Writes one row of bottom links from the static arrays, starting at index 1, with a
        /// separator cell between neighbours. For example, when intRecCount is 3 it writes link 1,
        /// |, link 2, |, link 3, which is five cells. When intRecCount is 0 the row is empty.
        /// </summary>
        public virtual void generateLinkBar()
        {
            out_Renamed.println("      <table width='55%' border='0' cellspacing='0' cellpadding='0'>");
            out_Renamed.println("        <tr>");

            for (int intLink = 1; intLink <= intRecCount; intLink++)
            {
                out_Renamed.println("          <td align='center'><font face='Arial, Helvetica, sans-serif' size='2' color='#FFFFFF'><a href='" + strBottomLink[intLink] + "' target='_blank'><font color='#FFFFFF'>" + strBottomLinkURL[intLink] + "</font></a></font></td>");
                // The separator is skipped after the last link, so no trailing bar appears.
                if (intLink != intRecCount)
                {
                    out_Renamed.println("          <td align='center'><font face='Arial, Helvetica, sans-serif' size='2' color='#FFFFFF'><font face='Arial, Helvetica, sans-serif' size='2' color='#FFFFFF'>|</font></font></td>");
                }
            }
            out_Renamed.println("        </tr>");
            out_Renamed.println("      </table>");
        }

        /// <summary>
        /// Placeholder body: an empty white table 200 pixels high. generateHTML calls it between
        /// the tab bar and the bottom border, so page subclasses can override it to supply real
        /// content.
        /// </summary>
        public virtual void generateBody()
        {
            out_Renamed.println("<table width=100% height=200 bgcolor=#FFFFFF><tr><td></td></tr></table>");
        }
        /// <summary>
        /// Writes a single line break in this class.
        /// </summary>
        public virtual void generateNavigateBar()
        {
            out_Renamed.println("<br>");
        }

        /// <summary>
        /// Returns the whole file as a string, or the text path + " : File not found" when an
        /// IOException occurs. That text is then printed into the page where the fragment would
        /// have gone. Exceptions that are not IOException, such as UnauthorizedAccessException,
        /// propagate to the caller.
        /// </summary>
        public virtual string ReadHTML(string strHtmlName)
        {

            try
            {
                System.IO.FileStream fisHtmlFile = new System.IO.FileStream(strHtmlName, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                // The stream was just opened, so Position is 0 and this is the full file length.
                // The cast to int bounds the buffer by int.MaxValue bytes.
                long lenghtHtmlFile = fisHtmlFile.Length - fisHtmlFile.Position;
                sbyte[] bHtmlFile = new sbyte[ (int) lenghtHtmlFile];
                // Fills the sbyte buffer from the stream. The next line turns the bytes into
                // characters through SupportClass before it builds the string.
                SupportClass.ReadInput(fisHtmlFile, bHtmlFile, 0, bHtmlFile.Length);

                string dispLine = new string(SupportClass.ToCharArray(SupportClass.ToByteArray(bHtmlFile)));
                fisHtmlFile.Close();
                return dispLine;
            }
            catch (System.IO.IOException )
            {
                string err = new System.Text.StringBuilder(System.Convert.ToString(strHtmlName) + " : File not found").ToString();
                return err;
            }

        }

        /// <summary>
        /// Zero top and left margins let the centered layout tables start at the window edge.
        /// </summary>
        public virtual void generateBodyTag()
        {
            out_Renamed.println("<body bgcolor='#FFFFFF' topmargin=0 leftmargin=0>");
        }
        /// <summary>
        /// Links the shared stylesheet, then adds inline classes for text boxes, combo boxes, small
        /// text, disabled fields and MRU headers. Among the anchor rules, the later A:link and
        /// A:hover rules override the earlier ones of the same selector, so hovered links end up
        /// #0000CC and underlined.
        /// </summary>
        public virtual void generateStyleSheet()
        {
            out_Renamed.println("<link rel='stylesheet' href='Template/nordaZaStyleSheet.css' type='text/css'></link>");
            out_Renamed.println("<style type='text/css'>");
            out_Renamed.println(".textboxstyle {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt};");
            out_Renamed.println(".comboboxstyle {COLOR: #000000; FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt}");
            out_Renamed.println(".smalltxt {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt};");
            out_Renamed.println(".txtdisable {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt; background-color: #DDDDDD}");
            out_Renamed.println(".MruHeader {  font-family: Arial, Helvetica, sans-serif; font-size: 10pt; background-color:#999999; color:#FFFFFF;}");
            out_Renamed.println("A:link{text-decoration : none;}");
            out_Renamed.println("A:hover{color  : #FF7D7D;text-decoration : underline;}");
            out_Renamed.println("A:link { color: #0000CC; text-decoration: none}");
            out_Renamed.println("A:visited { color: #0000CC; text-decoration: none }");
            out_Renamed.println("A:active { color: #0000CC; text-decoration: none }");
            out_Renamed.println("A:hover { color: #0000CC; text-decoration: underline}");
            out_Renamed.println(".desc\t{");
            out_Renamed.println("FONT-SIZE: 70%; ");
            out_Renamed.println("COLOR: #000000; ");
            out_Renamed.println("LINE-HEIGHT: 18px; ");
            out_Renamed.println("FONT-FAMILY: 'Verdana', 'Arial', 'Helvetica', 'Sans-serif'; ");
            out_Renamed.println("TEXT-ALIGN: left");
            out_Renamed.println("} ");
            out_Renamed.println("</style>");
        }
        /// <summary>
        /// Writes a keydown handler into the head. When Ctrl is held and keyCode matches one of the
        /// listed values, it sets returnValue to false to cancel the default action and navigates
        /// to a WebCDBroker command instead. The method has no access modifier, so it is private to
        /// this class and only generateHTML calls it.
        /// </summary>
        void generateMouseRightClickTrap()
        {
	        out_Renamed.println("\t<script language='javascript'>");
	        out_Renamed.println("\tdocument.onkeydown = disableIEShortCutsEnableMainMenu; ");
	        out_Renamed.println("\tfunction disableIEShortCutsEnableMainMenu()");
	        out_Renamed.println("\t{");
	        out_Renamed.println("\tif(event.ctrlKey) {");
	        out_Renamed.println("\t\tif(event.keyCode == 78 ) {");
	        out_Renamed.println("\t\t\tevent.returnValue = false;");
	        // m_strApplicationName is copied into the script at generation time, so the AppNew and
	        // AppSave commands carry whatever name was set when this page was built.
	        out_Renamed.println("\t\t\tdocument.location.href('WebCDBroker:AppNew(" + m_strApplicationName + ")');");
	        out_Renamed.println("\t\t}");
	        out_Renamed.println("\t\tif(event.keyCode == 79 ) {");
	        out_Renamed.println("\t\t\tevent.returnValue = false;");
	        out_Renamed.println("\t\t\tdocument.location.href('WebCDBroker:AppOpen()')");
	        out_Renamed.println("\t\t}");
	        out_Renamed.println("\t\tif(event.keyCode == 65 ) {");
	        out_Renamed.println("\t\t\tevent.returnValue = false;");
	        out_Renamed.println("\t\t\tdocument.location.href('WebCDBroker:LaunchAbout(\"\")')");
	        out_Renamed.println("\t\t}");
	        out_Renamed.println("\t\tif(event.keyCode == 80 ) {");
	        out_Renamed.println("\t\t\tevent.keyCode = 0;");
	        out_Renamed.println("\t\t\tevent.returnValue = false;");
	        out_Renamed.println("\t\t\tdocument.location.href('WebCDBroker:AppInfo()')");
	        out_Renamed.println("\t\t}");
	        out_Renamed.println("\t\tif(event.keyCode == 83 ) {");
	        out_Renamed.println("\t\t\tevent.returnValue = false;");
	        out_Renamed.println("\t\t\tdocument.location.href('WebCDBroker:AppSave(" + m_strApplicationName + ")');");
	        out_Renamed.println("\t\t}");
	        out_Renamed.println("\t  }");
	        out_Renamed.println("\t }");
	        out_Renamed.println("\t</script>");
        }
        /// <summary>
        /// Produces one complete page file. The order matters: the writer is opened first, the head
        /// with styles, key handler, scripts and v_AppName comes next, then the body layout of top
        /// bar, config bar, left navigation, tabs, body, bottom border and bottom bar, and the
        /// component script is written last, just before the file is closed.
        /// </summary>
        public override void  generateHTML()
        {
            // out_Renamed is cast back to CmpFileOutputWriter on the next line, so it must be the
            // writer assigned here; any other type throws InvalidCastException.
            OutputWriter = new CmpFileOutputWriter(getOutputFileName());
            ((CmpFileOutputWriter) out_Renamed).openFile();
            out_Renamed.println("<html><head><title>NordaZa - System Sizing</title>");
	        generateStyleSheet();
	        generateMouseRightClickTrap();
	        // Result and solution-list pages load ShuntVariables.js in place of
	        // globalVariables.js. generateComponentBar makes the same distinction between these
	        // two pages.
	        if ( TemplatePage == RESULTPAGE || TemplatePage == SOLUTIONLISTPAGE)
	            out_Renamed.println("<script language='JavaScript' SRC='js/ShuntVariables.js'></script>");
	        else
	        	out_Renamed.println("<script language='JavaScript' SRC='js/globalVariables.js'></script>");
	        generateTabScript();
	        out_Renamed.println("<script language='JavaScript'>");
	        // The name is inserted between single quotes. A name that is the literal text null
	        // becomes an empty string in script, and a C# null name already concatenates as empty.
	        out_Renamed.println("var v_AppName = '" + getAppName() + "';");
	        out_Renamed.println("v_AppName = (v_AppName=='null' ? '' : v_AppName);" );
	        out_Renamed.println("</script>");
            out_Renamed.println("</head>");

            // globalFunctions.js is written after </head> but before the body tag.
            out_Renamed.println("<script language='JavaScript' SRC='js/globalFunctions.js'></script>");
            generateBodyTag();
            out_Renamed.println("<center>");

            // generating top bar and config bar
            generateTopBar();
            generateConfigBar();

            out_Renamed.println("<table width='98%' border='0' cellpadding = '0' cellspacing = '0'>");
            out_Renamed.println("<tr><td height='10' width='100%'></td></tr></table>");

            out_Renamed.println("<table width='98%' border='0' cellpadding = '0' cellspacing = '0'>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td colspan='2'>");
            out_Renamed.println("</td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("<tr>");
            out_Renamed.println("<td width = '105' valign = 'top'>");
            // The left navigation goes into a fixed 105-pixel column, and the remaining markup
            // fills the second cell of the same row.
            generateLeftNavBar();
            out_Renamed.println("</td>");
            out_Renamed.println("<td valign='top'>");

            // Generating tabs
            generateTabBar();

            // Generating body
            generateBody();
            generateBottomBorder();
            generateBottomBar();
            out_Renamed.println("</td>");
            out_Renamed.println("</tr>");
            out_Renamed.println("</table>");
            out_Renamed.println("</center></body></html>");
	        // Writes the component script after </html>, so it comes last in the file, after every
	        // element the page has produced.
	        generateComponentBar();
            // Closing file
            ((CmpFileOutputWriter)out_Renamed).closeFile();
        }

        /// <summary>
        /// Writes a script that fills arrComp with image and label pairs and passes them to
        /// fnPaintComponents. Drive and Motor always take indices 0 and 1, then come the optional
        /// reducers and load, and Motion is always last. For example, Reducer1 SPURGEAR, Reducer2
        /// empty and Load LEADSCREW give Drive 0, Motor 1, Reducer1 2, Load 3 and Motion 4.
        /// </summary>
        public virtual void generateComponentBar()
        {
	 	    out_Renamed.println("<script src='js/PaintComponents.js'></script>");
		    out_Renamed.println("<script language='JavaScript'>");
		    out_Renamed.println("var arrComp = new Array()");
		    int incCount = 0;
		    out_Renamed.println("arrComp[" + incCount + "] = new Array()");
		    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/drive.gif'");
		    out_Renamed.println("arrComp[" + incCount + "][1] = 'Drive'");
		    incCount ++;
		    out_Renamed.println("arrComp[" + incCount + "] = new Array()");
		    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/motor.gif'");
		    out_Renamed.println("arrComp[" + incCount + "][1] = 'Motor'");
		    incCount ++;
		    // A reducer entry is added only when its name is neither empty nor NONE. A name
		    // outside the four checked here still creates the entry and its label, but leaves the
		    // [0] image unset.
		    if (!strTempReducer1.Equals("") && !strTempReducer1.Equals("NONE"))
		    {
			    out_Renamed.println("arrComp[" + incCount + "] = new Array()");
			
			    if (strTempReducer1.Equals("BELTPULLEY"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/b&pully.gif'");
			    if (strTempReducer1.Equals("SPURGEAR"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/spur.gif'");
			    if (strTempReducer1.Equals("CHAINSPROCKET"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/Chain&SprocketSmall.gif'");
			    if (strTempReducer1.Equals("USERGEARBOX"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/userdefine_border.gif'");
			
			    out_Renamed.println("arrComp[" + incCount + "][1] = 'Reducer1'");
			    incCount ++;
		    }
		    if (!strTempReducer2.Equals("") && !strTempReducer2.Equals("NONE"))
		    {
			    out_Renamed.println("arrComp[" + incCount + "] = new Array()");
			    if (strTempReducer2.Equals("BELTPULLEY"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/b&pully.gif'");
			    if (strTempReducer2.Equals("SPURGEAR"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/spur.gif'");
			    if (strTempReducer2.Equals("CHAINSPROCKET"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/Chain&SprocketSmall.gif'");
			    if (strTempReducer2.Equals("USERGEARBOX"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/userdefine_border.gif'");
			    out_Renamed.println("arrComp[" + incCount + "][1] = 'Reducer2'");
			    incCount ++;
		    }
		    // The load entry is skipped only when strTempLoad is empty; NONE is not tested here.
		    // CONVEYOR reuses the belt and pulley image, and ROTARYTABLE and ROTARYINDEXER share
		    // one image.
		    if (!strTempLoad.Equals(""))
		    {
			    out_Renamed.println("arrComp[" + incCount + "] = new Array()");
			    if (strTempLoad.Equals("LEADSCREW"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/loadleadscrew.gif'");
			    if (strTempLoad.Equals("RACKPINION"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/rack&pinionSmall.gif'");
			    if (strTempLoad.Equals("CYLINDER"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/couplingSmall.gif'");
			    if (strTempLoad.Equals("CONVEYOR"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/b&pully.gif'");
			    if (strTempLoad.Equals("CHAINSPROCKET"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/Chain&SprocketSmall.gif'");
			     if (strTempLoad.Equals("FEEDROLL"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/rollfeedSmall.gif'");
			    if (strTempLoad.Equals("ROTARYTABLE"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/rotarytablesmall.gif'");
			    if (strTempLoad.Equals("ROTARYINDEXER"))
				    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/rotarytablesmall.gif'");
			    out_Renamed.println("arrComp[" + incCount + "][1] = 'Load'");
			    incCount ++;
		    }

		    // incCount now equals the number of entries written so far, so Motion always lands at
		    // the last index.
		    out_Renamed.println("arrComp[" + incCount + "] = new Array()");
		    out_Renamed.println("arrComp[" + incCount + "][0] = 'images/Index.gif'");
		    out_Renamed.println("arrComp[" + incCount + "][1] = 'Motion'");
		    incCount ++;

		    // The second argument tells fnPaintComponents which page it is on: ResultPage,
		    // SolutionListPage, or an empty string for every other page.
		    if (TemplatePage == RESULTPAGE)
			    out_Renamed.println("fnPaintComponents(arrComp, 'ResultPage')");
		    else if (TemplatePage == SOLUTIONLISTPAGE)
			    out_Renamed.println("fnPaintComponents(arrComp, 'SolutionListPage')");
		    else
			    out_Renamed.println("fnPaintComponents(arrComp, '')");
		    out_Renamed.println("</SCRIPT>");
        }
        /// <summary>
        /// Override with an empty body, so this class ignores any page parameter passed to it.
        /// </summary>
        public override void setPageParam(string Param)
        {

        }

        /// <summary>
        /// Loads the given unit entity and returns a comma-separated script fragment. For each item
        /// from 1 to Count it adds the id, name and conversion in quotes, and then appends the
        /// index of the SI, metric and imperial default items and the entity number. A default that
        /// no item claims stays 0, and if several items claim one, the last wins. For example,
        /// entity 5 with items 1, m, 1 (SI and metric default) and 2, mm, 0.001 (imperial default)
        /// gives '1', 'm', '1','2', 'mm', '0.001',1,1,2,5.
        /// </summary>
        public virtual string getUnitInfoString(sellaro.units.UnitEntity m_objUnitEntity, int intUnitEntity)
        {
            String strUnitInfo = "";
            int intDefaultSI = 0, intDefaultMetric = 0, intDefaultImperial = 0;
            // Data must be loaded before Count and getItem are read, because the loop below
            // depends on both.
            m_objUnitEntity.loadData(intUnitEntity);
            for (int intItem = 1; intItem <= m_objUnitEntity.Count; intItem++)
            {
                strUnitInfo = strUnitInfo + "'" + m_objUnitEntity.getItem(intItem).UnitID + "', '" + m_objUnitEntity.getItem(intItem).UnitName + "', '" + m_objUnitEntity.getItem(intItem).Conversion + "',";
                if (m_objUnitEntity.getItem(intItem).SI_Default == 1)
                    intDefaultSI = intItem;
                if (m_objUnitEntity.getItem(intItem).Metric_Default == 1)
                    intDefaultMetric = intItem;
                if (m_objUnitEntity.getItem(intItem).Imperial_Default == 1)
                    intDefaultImperial = intItem;
            }
            // With no items, only the four trailing numbers remain, for example 0,0,0,5 for entity
            // 5.
            strUnitInfo = strUnitInfo + intDefaultSI + "," + intDefaultMetric + "," + intDefaultImperial + "," + intUnitEntity;
            return strUnitInfo;
        }
	}
}
