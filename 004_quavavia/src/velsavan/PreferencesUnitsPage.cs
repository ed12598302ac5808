/*
 * Builds the unit-preferences HTML page by copying three template files from under
 * PresentationPath to out_Renamed and adding generated JavaScript around them. setPageData must
 * run before the generate methods: it creates m_objUnitEntity, which populateArrays reads, and
 * sets strUnitSystem, which HandleUnitSelection reads. generateTabScript writes three arrays of
 * default unit indices, one per unit system. generateBody defines UpdateUnitSystem, which pushes
 * one system's defaults into the sixteen LoadObjCombo controls, then writes a script that checks a
 * radio button and calls UpdateUnitSystem at once. That immediate call needs the arrays written
 * earlier in the page, so the order in which the base class calls these methods matters.
 */
using System;
using sellaro;
using sellaro.sizing;
using sellaro.units;
using quavavia.accessories;

namespace quavavia.velsavan
{
	/// <summary>
	/// Exposes the class to COM under this ProgId, so COM clients can create it by that name.
	/// </summary>
	[System.Runtime.InteropServices.ProgId("Sizing_Engine.PreferencesUnitsPage"), System.Runtime.InteropServices.ComVisible(true)]
	public class PreferencesUnitsPage: NordaZaTemplate
	{
		/// <summary>
		/// Reused by generateTabScript, generateBody and generateTabBar; each call replaces the
		/// reader, so only the last template read stays referenced.
		/// </summary>
		private SMFileReader smf;
		//Does not require a pPointer
		//Does not update from user
		//Used to get information about the available Unit Definitions.
		public static UnitSelection m_objUnit;
        /// <summary>
        /// Created in setPageData and reloaded by populateArrays before each ReturnUnitDefault
        /// scan; it is null before setPageData and after uninitializePage, and populateArrays
        /// cannot run then.
        /// </summary>
        private UnitEntity m_objUnitEntity;
        /// <summary>
        /// Taken from the static UnitSelection.DefaultUnitSystem, not from the selection loaded in
        /// setPageData; HandleUnitSelection compares it with METRIC, ENGLISH and CUSTOM.
        /// </summary>
        private string strUnitSystem;
        private string strInitialParamString;
        /// <summary>
        /// Filled in setPageData from the APPLICATION_NAME preference or, on the fallback path,
        /// from getAppName; uninitializePage does not clear it.
        /// </summary>
        private String m_strAppName;
        /// <summary>
        /// Stays null when loadPreferences fails, because the fallback in setPageData does not
        /// assign it.
        /// </summary>
        private MSPreferences m_objPref;
        
        /// <summary>
        /// Does no setup; all per-page state is filled in by setPageData.
        /// </summary>
        public PreferencesUnitsPage()
		{
		}

		public override string getOutputFileName()
		{
			// Joins with backslashes; for a PresentationPath of C:\P this gives
			// C:\P\SystemSizing\Pref_Units.htm.
			return PresentationPath+"\\SystemSizing\\Pref_Units.htm";
		}

		//Initial values of the controls on the page can be configured up here
		public override void initializePage()
		{			
			TemplateAttribute = 6;
		}

		public override void generateTabScript()
		{			
			// The template text is written verbatim and the generated arrays follow it in the same
			// output.
			smf = new SMFileReader(PresentationPath+"\\SystemSizing\\template\\Pref_UnitsTabScript.htm");	
			out_Renamed.println(smf.FileString);			
			populateArrays();								
		}

		public override void generateBody()
		{			
            // The template is written first so that the page's form and combo markup come before
            // the scripts that refer to them.
            smf = new SMFileReader(PresentationPath + "\\SystemSizing\\template\\Pref_UnitsPage.htm");
			out_Renamed.println(smf.FileString);			
			// The function definition must come before HandleUnitSelection's script, which calls
			// UpdateUnitSystem immediately; swapping these two calls would make that call fail in
			// the browser.
			setUnitComboData();
			HandleUnitSelection();
		}

		public override void generateTabBar()
		{
			smf = new SMFileReader(PresentationPath+"\\SystemSizing\\template\\Pref_UnitsTabBar.htm");	
			out_Renamed.println(smf.FileString);
		}

        public override void generateBodyTag()
        {
            // The onLoad handler calls MM_preloadImages, which must be defined somewhere in the
            // page for the body to load without a script error.
            out_Renamed.println("<body bgcolor='#FFFFFF' text='#000000' topmargin=0 leftmargin=0 onLoad=MM_preloadImages('images/siz_resultscia.gif','images/siz_systemcia.gif') marginwidth=0 marginheight=0>");
        }

		//Here is where any extra logic goes
        public override void setPageData(string LoadPageSizingString)
        {
            strInitialParamString = LoadPageSizingString;
            m_objUnitEntity = new UnitEntity();
            // The factory is used only inside this method and is dropped at the end; only the
            // objects it loads are kept.
            SizingStringFactory oStringFactory = new SizingStringFactory(LoadPageSizingString, "");
            try
            {
                // m_objUnit is static, so this assignment is shared by every instance of the page.
                // Any exception while loading either object or reading APPLICATION_NAME sends
                // control to the fallback below.
                m_objUnit = (UnitSelection)oStringFactory.loadUnitsSelection(1);
                m_objPref = (MSPreferences)oStringFactory.loadPreferences(1);
                m_strAppName = m_objPref.getParameter("APPLICATION_NAME").StringValue;
            }
            catch (Exception)
            {
            //we come here when the application is started for the first time. Since, the file may not be existing,
                //we need to load the values with default entries.
                try
                {
                    // Fallback used when the sizing string cannot be loaded: a new UnitSelection
                    // and the inherited getAppName(). Failures here are swallowed, leaving the
                    // fields as they were.
                    m_objUnit = new UnitSelection();
                    m_strAppName = getAppName();
                }
                catch (Exception)
                {
                }
            }
            // Runs on every path, including both failures, and always uses the static default
            // rather than anything read from the sizing string.
            strUnitSystem = UnitSelection.DefaultUnitSystem;
            oStringFactory = null;
        }

        //Called when page is unloaded
        //RECLAIM ANY MEMORY HERE!!!!!!!
		public override void uninitializePage()
		{
			// Because m_objUnit is static, this clears it for every instance; strUnitSystem and
			// the string fields are left as they are.
			m_objUnit = null;
			m_objUnitEntity = null;
            m_objPref = null;
		}

		//****PURPOSE: Populates the javascript arrays with default values for each unit system
                
		private void  populateArrays()
		{			
            // Each array is indexed by combo number: 1 to 4, 6, 7 and 10 to 19, leaving 5, 8 and 9
            // undefined. Each index is paired with the same unit code in all three blocks and in
            // the custom branch of setUnitComboData, so changing a code or an index means changing
            // it in all four places.
            out_Renamed.println("<SCRIPT Language='JavaScript'>");                    
            out_Renamed.println("var JSArrayMetric = new Array();");
            out_Renamed.println("var JSArrayEnglish = new Array();");
            out_Renamed.println("var JSArrayCustom = new Array();");
            
            
            // loadData must come before each ReturnUnitDefault call, since that method scans
            // whatever m_objUnitEntity currently holds. An element becomes -1 when no item is
            // flagged or the scan fails.
            m_objUnitEntity.loadData(5);
            out_Renamed.println("JSArrayMetric[1]=" + ReturnUnitDefault("METRIC") + ";");
			
            m_objUnitEntity.loadData(23);
            out_Renamed.println("JSArrayMetric[2]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(11);
            out_Renamed.println("JSArrayMetric[3]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(8);
            out_Renamed.println("JSArrayMetric[4]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(10);
            out_Renamed.println("JSArrayMetric[6]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(22);
            out_Renamed.println("JSArrayMetric[7]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(9);
            out_Renamed.println("JSArrayMetric[10]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(1);
            out_Renamed.println("JSArrayMetric[11]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(12);
            out_Renamed.println("JSArrayMetric[12]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(7);
            out_Renamed.println("JSArrayMetric[13]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(3);
            out_Renamed.println("JSArrayMetric[14]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(27);
            out_Renamed.println("JSArrayMetric[15]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(26);
            out_Renamed.println("JSArrayMetric[16]=" + ReturnUnitDefault("METRIC") + ";");
            
            m_objUnitEntity.loadData(2);
            out_Renamed.println("JSArrayMetric[17]=" + ReturnUnitDefault("METRIC") + ";");

            m_objUnitEntity.loadData(4);
            out_Renamed.println("JSArrayMetric[18]=" + ReturnUnitDefault("METRIC") + ";");

            m_objUnitEntity.loadData(6);
            out_Renamed.println("JSArrayMetric[19]=" + ReturnUnitDefault("METRIC") + ";");


            // Same codes in the same order as the metric block, scanned with the IMPERIAL key; the
            // page labels this system ENGLISH in its array and radio button.
            m_objUnitEntity.loadData(5);
            out_Renamed.println("JSArrayEnglish[1]=" + ReturnUnitDefault("IMPERIAL") + ";");

            m_objUnitEntity.loadData(23);
            out_Renamed.println("JSArrayEnglish[2]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(11);
            out_Renamed.println("JSArrayEnglish[3]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(8);
            out_Renamed.println("JSArrayEnglish[4]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(10);
            out_Renamed.println("JSArrayEnglish[6]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(22);
            out_Renamed.println("JSArrayEnglish[7]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(9);
            out_Renamed.println("JSArrayEnglish[10]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(1);
            out_Renamed.println("JSArrayEnglish[11]=" + ReturnUnitDefault("IMPERIAL") + ";");
            
            m_objUnitEntity.loadData(12);
            out_Renamed.println("JSArrayEnglish[12]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(7);
            out_Renamed.println("JSArrayEnglish[13]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(3);
            out_Renamed.println("JSArrayEnglish[14]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(27);
            out_Renamed.println("JSArrayEnglish[15]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(26);
            out_Renamed.println("JSArrayEnglish[16]=" + ReturnUnitDefault("IMPERIAL") + ";");
           
            m_objUnitEntity.loadData(2);
            out_Renamed.println("JSArrayEnglish[17]=" + ReturnUnitDefault("IMPERIAL") + ";");

            m_objUnitEntity.loadData(4);
            out_Renamed.println("JSArrayEnglish[18]=" + ReturnUnitDefault("IMPERIAL") + ";");

            m_objUnitEntity.loadData(6);
            out_Renamed.println("JSArrayEnglish[19]=" + ReturnUnitDefault("IMPERIAL") + ";");



            // Same codes again, scanned with the CUSTOM key, which reads the SI_Default flag.
            m_objUnitEntity.loadData(5);
            out_Renamed.println("JSArrayCustom[1]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(23);
            out_Renamed.println("JSArrayCustom[2]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(11);
            out_Renamed.println("JSArrayCustom[3]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(8);
            out_Renamed.println("JSArrayCustom[4]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(10);
            out_Renamed.println("JSArrayCustom[6]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(22);
            out_Renamed.println("JSArrayCustom[7]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(9);
            out_Renamed.println("JSArrayCustom[10]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(1);
            out_Renamed.println("JSArrayCustom[11]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(12);
            out_Renamed.println("JSArrayCustom[12]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(7);
            out_Renamed.println("JSArrayCustom[13]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(3);
            out_Renamed.println("JSArrayCustom[14]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(27);
            out_Renamed.println("JSArrayCustom[15]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(26);
            out_Renamed.println("JSArrayCustom[16]=" + ReturnUnitDefault("CUSTOM") + ";");
            
            m_objUnitEntity.loadData(2);
            out_Renamed.println("JSArrayCustom[17]=" + ReturnUnitDefault("CUSTOM") + ";");

            m_objUnitEntity.loadData(4);
            out_Renamed.println("JSArrayCustom[18]=" + ReturnUnitDefault("CUSTOM") + ";");

            m_objUnitEntity.loadData(6);
            out_Renamed.println("JSArrayCustom[19]=" + ReturnUnitDefault("CUSTOM") + ";");
            out_Renamed.println("</script>");
		}

		//****PURPOSE: Returns the index of the default unit for the given unit system
		//****PARAMS: String Name of Unit System
		//****NOTES : RETURNS -1 WHEN AN ERROR DETECTED
		private int ReturnUnitDefault(string UnitSystem)
		{
			// Stays -1 when the name matches none of the three keys or when no item carries the
			// flag.
			int DefaultUnitID = -1;
			int i = -1; 

			try
			{
				// Items are numbered from 1 up to Count inclusive, and the loop does not stop at a
				// match, so the last flagged item wins: with items 2 and 4 flagged, the result is
				// 4.
				if (UnitSystem.Equals("METRIC"))
				{					
					for (i = 1; i <= m_objUnitEntity.Count; i++)
					{						
						if (m_objUnitEntity.getItem(i).Metric_Default == 1)
							DefaultUnitID = i;
					}
				}
				
				// Keys are compared case-sensitively with Equals; a null UnitSystem throws inside
				// the try and yields -1.
				if (UnitSystem.Equals("IMPERIAL"))
				{					
					for (i = 1; i <= m_objUnitEntity.Count; i++)
					{						
						if (m_objUnitEntity.getItem(i).Imperial_Default == 1)
							DefaultUnitID = i;
					}
				}

				if (UnitSystem.Equals("CUSTOM"))
				{					
					for (i = 1; i <= m_objUnitEntity.Count; i++)
					{                        
                        // The CUSTOM key scans SI_Default, not a flag named after the key.
                        if (m_objUnitEntity.getItem(i).SI_Default == 1)      
                            DefaultUnitID = i;                    
					}                                        
				}
            }
			catch (System.Exception)
			{
				// Any exception, such as one from getItem, gives -1, and that value is written
				// into the JavaScript array unchanged.
				return - 1;
			}

			return DefaultUnitID;
		}

		// Handle radio button change across page refreshes
		private void  HandleUnitSelection()
		{
			// Radio items 0, 1 and 2 stand for METRIC, ENGLISH and CUSTOM. When strUnitSystem
			// matches none of them, only an empty script block is written and the combos are not
			// set. A null strUnitSystem would throw here.
			out_Renamed.println("<script>");

			if (strUnitSystem.Equals("METRIC"))
			{
				out_Renamed.println("document.frmUnit.UnitSystem.item(0).checked=true");
				out_Renamed.println("document.frmUnit.UNITSYSTEM.value='METRIC'");								
                // Calling UpdateUnitSystem right after checking the radio button loads that
                // system's defaults into the combos as soon as the page loads.
                out_Renamed.println("UpdateUnitSystem();");
			}
			if (strUnitSystem.Equals("ENGLISH"))
			{
				out_Renamed.println("document.frmUnit.UnitSystem.item(1).checked=true");
				out_Renamed.println("document.frmUnit.UnitSystem.value='ENGLISH'");								
                out_Renamed.println("UpdateUnitSystem();");
			}
			if (strUnitSystem.Equals("CUSTOM"))
			{
				out_Renamed.println("document.frmUnit.UnitSystem.item(2).checked=true");
				out_Renamed.println("document.frmUnit.UnitSystem.value='CUSTOM'");								
                out_Renamed.println("UpdateUnitSystem();");                
			}
            out_Renamed.println("</script>");
		}

		//****PURPOSE: Hide Show the dropboxes depending on user radio button choice
		//****PARAMS: NONE
		private void  setUnitComboData()
		{            
			// Only defines UpdateUnitSystem; the function runs in the browser and picks its branch
			// from whichever radio button is checked at that moment.
			out_Renamed.println("<script>");
			
			out_Renamed.println("    function UpdateUnitSystem()");
			out_Renamed.println("    {");
			// The metric and English branches read the arrays written by generateTabScript at run
			// time and then lock the combos with SetComboReadOnly(true).
			out_Renamed.println("        if(document.frmUnit.UnitSystem.item(0).checked==true)");
			out_Renamed.println("        {");
			out_Renamed.println("             LoadObjCombo1.SetCurrentUnitIndex(JSArrayMetric[1]);");
			out_Renamed.println("             LoadObjCombo2.SetCurrentUnitIndex(JSArrayMetric[2]);");
			out_Renamed.println("             LoadObjCombo3.SetCurrentUnitIndex(JSArrayMetric[3]);");
			out_Renamed.println("             LoadObjCombo4.SetCurrentUnitIndex(JSArrayMetric[4]);");
			out_Renamed.println("             LoadObjCombo6.SetCurrentUnitIndex(JSArrayMetric[6]);");
			out_Renamed.println("             LoadObjCombo7.SetCurrentUnitIndex(JSArrayMetric[7]);");
            out_Renamed.println("             LoadObjCombo10.SetCurrentUnitIndex(JSArrayMetric[10]);");
            out_Renamed.println("             LoadObjCombo11.SetCurrentUnitIndex(JSArrayMetric[11]);");
            out_Renamed.println("             LoadObjCombo12.SetCurrentUnitIndex(JSArrayMetric[12]);");
            out_Renamed.println("             LoadObjCombo13.SetCurrentUnitIndex(JSArrayMetric[13]);");
            out_Renamed.println("             LoadObjCombo14.SetCurrentUnitIndex(JSArrayMetric[14]);");
            out_Renamed.println("             LoadObjCombo15.SetCurrentUnitIndex(JSArrayMetric[15]);");
			out_Renamed.println("             LoadObjCombo16.SetCurrentUnitIndex(JSArrayMetric[16]);");
			out_Renamed.println("             LoadObjCombo17.SetCurrentUnitIndex(JSArrayMetric[17]);");
            out_Renamed.println("             LoadObjCombo18.SetCurrentUnitIndex(JSArrayMetric[18]);");
            out_Renamed.println("             LoadObjCombo19.SetCurrentUnitIndex(JSArrayMetric[19]);");
            out_Renamed.println("             SetComboReadOnly(true);");
			out_Renamed.println("        }");

			out_Renamed.println("        if(document.frmUnit.UnitSystem.item(1).checked==true)");
			out_Renamed.println("        {");
			out_Renamed.println("             LoadObjCombo1.SetCurrentUnitIndex(JSArrayEnglish[1]);");
			out_Renamed.println("             LoadObjCombo2.SetCurrentUnitIndex(JSArrayEnglish[2]);");
			out_Renamed.println("             LoadObjCombo3.SetCurrentUnitIndex(JSArrayEnglish[3]);");
			out_Renamed.println("             LoadObjCombo4.SetCurrentUnitIndex(JSArrayEnglish[4]);");
			out_Renamed.println("             LoadObjCombo6.SetCurrentUnitIndex(JSArrayEnglish[6]);");
			out_Renamed.println("             LoadObjCombo7.SetCurrentUnitIndex(JSArrayEnglish[7]);");
            out_Renamed.println("             LoadObjCombo10.SetCurrentUnitIndex(JSArrayEnglish[10]);");
            out_Renamed.println("             LoadObjCombo11.SetCurrentUnitIndex(JSArrayEnglish[11]);");
            out_Renamed.println("             LoadObjCombo12.SetCurrentUnitIndex(JSArrayEnglish[12]);");
            out_Renamed.println("             LoadObjCombo13.SetCurrentUnitIndex(JSArrayEnglish[13]);");
            out_Renamed.println("             LoadObjCombo14.SetCurrentUnitIndex(JSArrayEnglish[14]);");
            out_Renamed.println("             LoadObjCombo15.SetCurrentUnitIndex(JSArrayEnglish[15]);");
            out_Renamed.println("             LoadObjCombo16.SetCurrentUnitIndex(JSArrayEnglish[16]);");
            out_Renamed.println("             LoadObjCombo17.SetCurrentUnitIndex(JSArrayEnglish[17]);");
            out_Renamed.println("             LoadObjCombo18.SetCurrentUnitIndex(JSArrayEnglish[18]);");
            out_Renamed.println("             LoadObjCombo19.SetCurrentUnitIndex(JSArrayEnglish[19]);");
            out_Renamed.println("             SetComboReadOnly(true);");
            out_Renamed.println("        }");

			out_Renamed.println("        if(document.frmUnit.UnitSystem.item(2).checked==true)");
			out_Renamed.println("        {");

			// The custom branch reads no array: each index comes from
			// UnitSelection.getDefaultUnitID when the page is generated and is written into the
			// script as a literal, using the same code per combo as populateArrays.
			out_Renamed.println("             LoadObjCombo1.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(5) + ");");
			out_Renamed.println("             LoadObjCombo2.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(23) + ");");
			out_Renamed.println("             LoadObjCombo3.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(11) + ");");
			out_Renamed.println("             LoadObjCombo4.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(8) + ");");
			out_Renamed.println("             LoadObjCombo6.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(10) + ");");
			out_Renamed.println("             LoadObjCombo7.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(22) + ");");
            out_Renamed.println("             LoadObjCombo10.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(9) + ");");
            out_Renamed.println("             LoadObjCombo11.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(1) + ");");
            out_Renamed.println("             LoadObjCombo12.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(12) + ");");
            out_Renamed.println("             LoadObjCombo13.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(7) + ");");
            out_Renamed.println("             LoadObjCombo14.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(3) + ");");
            out_Renamed.println("             LoadObjCombo15.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(27) + ");");
            out_Renamed.println("             LoadObjCombo16.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(26) + ");");
            out_Renamed.println("             LoadObjCombo17.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(2) + ");");
            out_Renamed.println("             LoadObjCombo18.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(4) + ");");
            out_Renamed.println("             LoadObjCombo19.SetCurrentUnitIndex(" + UnitSelection.getDefaultUnitID(6) + ");");
            // Only this branch leaves the combos editable.
            out_Renamed.println("             SetComboReadOnly(false);");
			out_Renamed.println("        }");
            
			out_Renamed.println("    }");
			out_Renamed.println("</script>");
		}

		//Bug fix 48251.
		public override void generateLeftNavBar()
		{
			// bComingToPreferencesFromHomePage is an inherited flag set and cleared by the two
			// methods below; when it is set, the preferences variant of the left navigation bar is
			// drawn.
			if (bComingToPreferencesFromHomePage)
				base.generateLeftNavBarForPreferences();
			else
				base.generateLeftNavBar();
		}

		public virtual void setPrefLastPageFlag()
		{
			// Must be called before generateLeftNavBar to take effect; the flag stays set until
			// resetPrefLastPageFlag is called.
			bComingToPreferencesFromHomePage = true;
		}

		public virtual void resetPrefLastPageFlag()
		{
			bComingToPreferencesFromHomePage = false;
		}
	}
}
