/*
 * Builds an HTML print page of sizing results; the part shown turns the inertia section of a
 * sizing string into printed tables. getInertiaData cuts the string at its "$$$INC" markers,
 * rebuilds each field's components through objString, and stores their values as strings in
 * hshInertiaDataToPrint, keyed first by field name and then by component index. doInertia later
 * walks that table and writes one HTML table per field through out_Renamed, handing each component
 * row to a shape helper such as doInertiaSolidCylinder for its parameter cells. getInertiaData has
 * to run before doInertia, which only reads what getInertiaData left behind. The class is exposed
 * to COM under the ProgId in its attribute, and its output goes to Printpage.htm under the
 * presentation path.
 */
using System;
using sellaro.webcd;
using sellaro.sizing;
using sellaro.units;
using sellaro.motionprofile;

namespace quavavia.velsavan
{
    [System.Runtime.InteropServices.ProgId("Sizing_Engine.PrintPage")]
    [System.Runtime.InteropServices.ComVisible(true)]
    public partial class PrintPage : ResultsPage
    {
        private const int RATIOENTITYID_ROTARY = 29;
        private const int RATIOENTITYID_LINEAR = 30;
        private string strLoad = "";

        private float fMaxAccelTor;
        private float fTotalInertia;
        private float fThrustTorque;
        private float fLoadLossTorque;
        private float fTotalTorque;
        private float fMaxVel;

        private string strAppName;
        private string strAppType;
        private string strReducer1;
        private string strReducer2;
        private string strReducer1_EntryType;
        private string strReducer2_EntryType;

        /// <summary>
        /// Rebuilds InertiaOfField objects from component text in getInertiaData; it has no
        /// initializer in this declaration, so it must be assigned before getInertiaData runs.
        /// </summary>
        private sellaro.sizing.SizingStringFactory objString;
        private sellaro.sizing.MechanicalComponent m_omechcomp;
        private sellaro.sizing.LinearLoad m_oLinearLoad;
        private string strProfType = "";
        private string strAppTitle = "";
        /// <summary>
        /// The new modifier hides an inherited member of the same name, and being static the value
        /// is shared by every PrintPage instance.
        /// </summary>
        public static new string strPrevValue;
        /// <summary>
        /// Scratch unit ID shared by all unit-name lookups; each lookup overwrites it, so its value
        /// carries no meaning between calls.
        /// </summary>
        private int intUnitID;
        private quavavia.sizing.MSUserInfo objUserInfo = new quavavia.sizing.MSUserInfo();
        /// <summary>
        /// Holds one unit category at a time, which is why every getUnitItem call below is preceded
        /// by loadData with the same category number.
        /// </summary>
        private sellaro.units.UnitEntity m_objUnitEntity = new sellaro.units.UnitEntity();
        private IndexingProfile m_objIndexing;
        private quavavia.motionProfile.AutomaticCam m_objAutoCam;
        private MotionSegment m_objSegment;
        private quavavia.motionProfile.MotionCamSegment m_objCamSegment;
        private quavavia.motionProfile.LiftCam m_objLiftCam;
        private ProfilePage objProfilePage = new ProfilePage();
        private static string[][] escape;

        private string strTemp = "";
        private string strPrefix = "";
        private string strSuffix = "";

        private int nReducer = 0;
        private string strSizingString;
        /// <summary>
        /// Filled by getInertiaData and read by doInertia: field name maps to a Hashtable keyed by
        /// int component index, whose values are Hashtables of string keys such as "INERTIA",
        /// "MASS_UNIT" and "COMP_NAME".
        /// </summary>
        private System.Collections.Hashtable hshInertiaDataToPrint = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable());
        private quavavia.feedback.Feedback m_objFeedback = new quavavia.feedback.Feedback();
        /// <summary>
        /// Stays empty until initializePage assigns the separator markup.
        /// </summary>
        protected string strLine = "";

        private static string m_strMasterDistName;
        private static string m_strSlaveDistName;
        private bool bPrintMaxVel = false;
        private string m_strSlaveDistanceUnitName = "";
        private string m_strCamMasterDistanceUnitName = "";
        private string m_strCycleMasterDistanceUnitName = "";

        private string m_strRatioUnit = "";
        private string m_strRatioUnitName = "";

        /// <summary>
        /// Initializes a new instance of the PrintPage class.
        /// </summary>
        public PrintPage()
            : base()
        {
        }

        /// <summary>
        /// Returns the file name to create to present the page
        /// </summary>
        public override string getOutputFileName()
        {
            // Backslash separators make this a Windows-style path under the presentation folder.
            return this.PresentationPath + @"\SystemSizing\" + "Printpage.htm";
        }

        /// <summary>
        /// Sets the template and inits the line separator
        /// </summary>
        public override void initializePage()
        {
            // Setting the template
            this.TemplateAttribute = 14;

            // The separator is a one-pixel-high image stretched to the full page width.
            this.strLine = "<img src='images/blackdot.gif' width='100%' height='1' border='0' align='top'>";
        }

        /// <summary>
        /// Gets the inertia data from a sizing string
        /// </summary>
        /// <param name="CompleteSizingString">The sizing string</param>
        private void getInertiaData(string CompleteSizingString)
        {
            // Works on a local copy; the cuts below rebuild this string and never touch the
            // caller's value.
            string strReducer = CompleteSizingString;
            string strTempInertia = "";
            string strTempInertia1 = "";
            // Cleared first so fields from an earlier sizing string do not reappear; on the early
            // return below the table stays empty and doInertia prints no inertia tables.
            this.hshInertiaDataToPrint.Clear();

            if (strReducer.IndexOf("$$$INC") == -1)
                return;

            // Each pass cuts one block that starts at "0$$$". The cut runs from the first "0$$$"
            // up to, but not including, the character just before the next "$$$INC". If there is
            // no later marker, the cut runs to the end of the string. The loop repeats until no
            // "0$$$" remains at index 4 or later.
            do
            {
                // Same test as the loop condition; the first pass needs no length guard because
                // the string still holds "$$$INC" and so has at least six characters.
                if (strReducer.IndexOf("0$$$", 4) != -1)
                {
                    // This search starts at index 0, so the cut begins at the very first "0$$$",
                    // even one lying before index 4.
                    int nTempInertia_First = strReducer.IndexOf("0$$$");
                    int nTempInertia_Last = strReducer.IndexOf("$$$INC", (strReducer.IndexOf("0$$$") + 4));
                    // With no later marker, the cut runs to the end and only the final character
                    // survives in string_End.
                    if (nTempInertia_Last == -1)
                        nTempInertia_Last = strReducer.Length;

                    string string_Front = strReducer.Substring(0, nTempInertia_First);
                    // string_End starts one character before the marker, keeping that character.
                    // Example: "ABCD0$$$xy7$$$INCz" has "0$$$" at 4 and the marker at 11, so the
                    // front is "ABCD", the end is "7$$$INCz", and the result is "ABCD7$$$INCz".
                    string string_End = strReducer.Substring((nTempInertia_Last - 1), (strReducer.Length - (nTempInertia_Last - 1)));

                    strReducer = string_Front + string_End;
                }
            }
            while (strReducer.Length >= 4 && strReducer.IndexOf("0$$$", 4) != -1);

            // Only the length of this head is used next; continuing the example, "ABCD7$$$INCz"
            // gives the head "ABCD7".
            strTempInertia = strReducer.Substring(0, strReducer.IndexOf("$$$INC"));
            // The remainder starts one character before the first marker, so the example leaves
            // "7$$$INCz", with the marker at index 1.
            strTempInertia1 = strReducer.Substring((strTempInertia.Length - 1), (strReducer.Length - (strTempInertia.Length - 1)));

            int nTemp = 0;
            string strTestString = "";
            System.Collections.Hashtable hshInertia = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable());

            // Stores an inertia fields individually in a hashtable object
            while (true)
            {
                // nTemp counts the pieces, and each piece is stored under its 1-based count as a
                // string key.
                nTemp++;
                // Searching from index 6 skips the marker that sits at index 1 of the current
                // remainder, so only a following marker counts.
                if (strTempInertia1.IndexOf("$$$INC", 6) != -1)
                {
                    // A piece ends one character before the next marker, leaving that character to
                    // lead the next piece. Example: "1$$$INCab2$$$INCcd" finds the second marker
                    // at 10 and yields "1$$$INCab", leaving "2$$$INCcd".
                    strTestString = strTempInertia1.Substring(0, strTempInertia1.IndexOf("$$$INC", 6) - 1);
                    // The remainder still begins with a character and a marker, so the loop goes
                    // on until the else branch takes the last piece.
                    strTempInertia1 = strTempInertia1.Substring(strTestString.Length, strTempInertia1.Length - strTestString.Length);
                    hshInertia[Convert.ToString(nTemp)] = strTestString;
                }
                else
                {
                    hshInertia[Convert.ToString(nTemp)] = strTempInertia1;
                    strTempInertia1 = "";
                }
                // Exits once the last piece has been taken and the remainder is empty; in the
                // example nTemp ends at 2.
                if (strTempInertia1.IndexOf("$$$INC") == -1)
                    break;
            }

            // Processing the inertia string (continaing the field object fields)
            for (int nCounter = 0; nCounter < nTemp; nCounter++)
            {
                int nCount = 0;
                int nType = 0;
                string strName = "";
                string strComponent = "";
                string strEntryType = "";
                // Pieces were stored under "1".."n", hence the +1 on the zero-based counter.
                strTempInertia = hshInertia[Convert.ToString(nCounter + 1)].ToString();
                int nInertiaFieldName = strTempInertia.IndexOf("IN_FIELD_NAME~1~");
                int nEndOfName = strTempInertia.IndexOf("~", nInertiaFieldName + 16);

                // The field name is the text after "IN_FIELD_NAME~1~" up to the next "~";
                // "IN_FIELD_NAME~1~Table~" gives "Table".
                strName = strTempInertia.Substring(nInertiaFieldName + 16, nEndOfName - (nInertiaFieldName + 16));

                // Keeps everything after the first "@@@" in the piece.
                strTempInertia1 = strTempInertia.Substring(strTempInertia.IndexOf("@@@") + "@@@".Length, strTempInertia.Length - (strTempInertia.IndexOf("@@@") + "@@@".Length));

                string strTempInertia2 = "TYPE~2~~";
                string strTempValue = "";
                // The length term reduces to 1, so exactly one character after "TYPE~2~~" is read;
                // "TYPE~2~~3" gives "3", which limits type codes to a single digit.
                strTempValue = strTempInertia1.Substring(strTempInertia1.IndexOf(strTempInertia2) + strTempInertia2.Length, (strTempInertia1.IndexOf(strTempInertia2) + strTempInertia2.Length + 1) - (strTempInertia1.IndexOf(strTempInertia2) + strTempInertia2.Length));
                // This value is replaced inside the component loop before use, but int.Parse still
                // throws a FormatException here if that character is not a digit.
                nType = int.Parse(strTempValue);

                sellaro.sizing.InertiaOfField tempInertiaOfField = new sellaro.sizing.InertiaOfField();
                // The instance created on the line above is discarded and replaced by the one
                // loaded from the piece text.
                tempInertiaOfField = objString.loadInertiaOfFieldFromString(1, strTempInertia);

                // The parsed component count drives the inner loop, so the piece must contain an
                // "INCn=" key for every index from 0 to count minus 1.
                nCount = tempInertiaOfField.ComponentCount;

                System.Collections.Hashtable hshInertiaFeildData = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable());
                for (int nInertiaType = 0; nInertiaType < nCount; nInertiaType++)
                {
                    System.Collections.Hashtable hshInertiaTypeData = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable());
                    string strActualTypeKey = "INC" + nInertiaType + "=";
                    int intActualType = strTempInertia.IndexOf(strActualTypeKey);
                    // Skipping 5 characters matches the length of "INC", one digit and "=", so it
                    // lands right after the key for indexes 0 to 9.
                    strTempInertia2 = strTempInertia.Substring(intActualType + 5, strTempInertia.Length - (intActualType + 5));
                    int nTypetemp = strTempInertia2.IndexOf("TYPE~2~~");
                    strTempValue = "";
                    // Reads the single type digit after the first "TYPE~2~~" that follows this
                    // component's key.
                    strTempValue = strTempInertia2.Substring(nTypetemp + 8, (nTypetemp + 9) - (nTypetemp + 8));

                    nType = int.Parse(strTempValue);
                    // Codes 0 to 5 map to the six shape names that doInertia tests for icons and
                    // helpers; each case copies that shape's fields into the component table.
                    switch (nType)
                    {
                        // Unit IDs are stored as returned by getUnitID, and doInertia and the
                        // shape helpers cast them back with (int), so they must come back as int.
                        case 0:
                            strComponent = "Solid Cylinder";
                            InertiaSolidCylinder tempSolidCyl = new InertiaSolidCylinder();
                            tempSolidCyl = (InertiaSolidCylinder)tempInertiaOfField.getComponent(nInertiaType);
                            // Values are stored as their ToString text; doInertia and the helpers
                            // compare ENTRY_TYPE and EFFECT_ON_NET against "1.0" and "0.0", so
                            // that text decides their branches.
                            hshInertiaTypeData["TYPE"] = tempSolidCyl.getValue("TYPE").ToString();
                            hshInertiaTypeData["DESCRIPTION"] = tempSolidCyl.getStringValue("DESCRIPTION");
                            hshInertiaTypeData["INERTIA"] = tempSolidCyl.getValue("INERTIA").ToString();
                            hshInertiaTypeData["INERTIA_UNIT"] = tempSolidCyl.getUnitID("INERTIA");
                            hshInertiaTypeData["MASS"] = tempSolidCyl.getValue("MASS").ToString();
                            hshInertiaTypeData["MASS_UNIT"] = tempSolidCyl.getUnitID("MASS");
                            hshInertiaTypeData["MATERIAL_ID"] = tempSolidCyl.getValue("MATERIAL_ID").ToString();
                            hshInertiaTypeData["DENSITY"] = tempSolidCyl.getValue("DENSITY").ToString();
                            hshInertiaTypeData["DENSITY_UNIT"] = tempSolidCyl.getUnitID("DENSITY");
                            hshInertiaTypeData["ENTRY_TYPE"] = tempSolidCyl.getValue("ENTRY_TYPE").ToString();
                            hshInertiaTypeData["EFFECT_ON_NET"] = tempSolidCyl.getValue("EFFECT_ON_NET").ToString();
                            hshInertiaTypeData["OUTER_DIA"] = tempSolidCyl.getValue("OUTER_DIA").ToString();
                            hshInertiaTypeData["OUTER_DIA_UNIT"] = tempSolidCyl.getUnitID("OUTER_DIA");
                            hshInertiaTypeData["LENGTH"] = tempSolidCyl.getValue("LENGTH").ToString();
                            hshInertiaTypeData["LENGTH_UNIT"] = tempSolidCyl.getUnitID("LENGTH");
                            break;

                        case 1:
                            // Stores the solid-cylinder fields plus INNER_DIA and its unit.
                            strComponent = "Hollow Cylinder";
                            InertiaHollowCylinder tempHollowCyl = new InertiaHollowCylinder();
                            tempHollowCyl = (InertiaHollowCylinder)tempInertiaOfField.getComponent(nInertiaType);
                            hshInertiaTypeData["TYPE"] = tempHollowCyl.getValue("TYPE").ToString();
                            hshInertiaTypeData["DESCRIPTION"] = tempHollowCyl.getStringValue("DESCRIPTION");
                            hshInertiaTypeData["INERTIA"] = tempHollowCyl.getValue("INERTIA").ToString();
                            hshInertiaTypeData["INERTIA_UNIT"] = tempHollowCyl.getUnitID("INERTIA");
                            hshInertiaTypeData["MASS"] = tempHollowCyl.getValue("MASS").ToString();
                            hshInertiaTypeData["MASS_UNIT"] = tempHollowCyl.getUnitID("MASS");
                            hshInertiaTypeData["MATERIAL_ID"] = tempHollowCyl.getValue("MATERIAL_ID").ToString();
                            hshInertiaTypeData["DENSITY"] = tempHollowCyl.getValue("DENSITY").ToString();
                            hshInertiaTypeData["DENSITY_UNIT"] = tempHollowCyl.getUnitID("DENSITY");
                            hshInertiaTypeData["ENTRY_TYPE"] = tempHollowCyl.getValue("ENTRY_TYPE").ToString();
                            hshInertiaTypeData["EFFECT_ON_NET"] = tempHollowCyl.getValue("EFFECT_ON_NET").ToString();
                            hshInertiaTypeData["OUTER_DIA"] = tempHollowCyl.getValue("OUTER_DIA").ToString();
                            hshInertiaTypeData["OUTER_DIA_UNIT"] = tempHollowCyl.getUnitID("OUTER_DIA");
                            hshInertiaTypeData["LENGTH"] = tempHollowCyl.getValue("LENGTH").ToString();
                            hshInertiaTypeData["LENGTH_UNIT"] = tempHollowCyl.getUnitID("LENGTH");
                            hshInertiaTypeData["INNER_DIA"] = tempHollowCyl.getValue("INNER_DIA").ToString();
                            hshInertiaTypeData["INNER_DIA_UNIT"] = tempHollowCyl.getUnitID("INNER_DIA");
                            break;

                        case 2:
                            // A sphere stores only an outer diameter among its dimensions, with no
                            // length.
                            strComponent = "Sphere";
                            InertiaSphere tempSphere = new InertiaSphere();
                            tempSphere = (InertiaSphere)tempInertiaOfField.getComponent(nInertiaType);
                            hshInertiaTypeData["TYPE"] = tempSphere.getValue("TYPE").ToString();
                            hshInertiaTypeData["DESCRIPTION"] = tempSphere.getStringValue("DESCRIPTION");
                            hshInertiaTypeData["INERTIA"] = tempSphere.getValue("INERTIA").ToString();
                            hshInertiaTypeData["INERTIA_UNIT"] = tempSphere.getUnitID("INERTIA");
                            hshInertiaTypeData["MASS"] = tempSphere.getValue("MASS").ToString();
                            hshInertiaTypeData["MASS_UNIT"] = tempSphere.getUnitID("MASS");
                            hshInertiaTypeData["MATERIAL_ID"] = tempSphere.getValue("MATERIAL_ID").ToString();
                            hshInertiaTypeData["DENSITY"] = tempSphere.getValue("DENSITY").ToString();
                            hshInertiaTypeData["DENSITY_UNIT"] = tempSphere.getUnitID("DENSITY");
                            hshInertiaTypeData["ENTRY_TYPE"] = tempSphere.getValue("ENTRY_TYPE").ToString();
                            hshInertiaTypeData["EFFECT_ON_NET"] = tempSphere.getValue("EFFECT_ON_NET").ToString();
                            hshInertiaTypeData["OUTER_DIA"] = tempSphere.getValue("OUTER_DIA").ToString();
                            hshInertiaTypeData["OUTER_DIA_UNIT"] = tempSphere.getUnitID("OUTER_DIA");
                            break;

                        case 3:
                            // A rectangle has no diameter; its size comes from length, width and
                            // height.
                            strComponent = "Solid Rectangle";
                            InertiaSolidRectangle tempRect = new InertiaSolidRectangle();
                            tempRect = (InertiaSolidRectangle)tempInertiaOfField.getComponent(nInertiaType);
                            hshInertiaTypeData["TYPE"] = tempRect.getValue("TYPE").ToString();
                            hshInertiaTypeData["DESCRIPTION"] = tempRect.getStringValue("DESCRIPTION");
                            hshInertiaTypeData["INERTIA"] = tempRect.getValue("INERTIA").ToString();
                            hshInertiaTypeData["INERTIA_UNIT"] = tempRect.getUnitID("INERTIA");
                            hshInertiaTypeData["MASS"] = tempRect.getValue("MASS").ToString();
                            hshInertiaTypeData["MASS_UNIT"] = tempRect.getUnitID("MASS");
                            hshInertiaTypeData["MATERIAL_ID"] = tempRect.getValue("MATERIAL_ID").ToString();
                            hshInertiaTypeData["DENSITY"] = tempRect.getValue("DENSITY").ToString();
                            hshInertiaTypeData["DENSITY_UNIT"] = tempRect.getUnitID("DENSITY");
                            hshInertiaTypeData["ENTRY_TYPE"] = tempRect.getValue("ENTRY_TYPE").ToString();
                            hshInertiaTypeData["EFFECT_ON_NET"] = tempRect.getValue("EFFECT_ON_NET").ToString();
                            hshInertiaTypeData["LENGTH"] = tempRect.getValue("LENGTH").ToString();
                            hshInertiaTypeData["LENGTH_UNIT"] = tempRect.getUnitID("LENGTH");
                            hshInertiaTypeData["WIDTH"] = tempRect.getValue("WIDTH").ToString();
                            hshInertiaTypeData["WIDTH_UNIT"] = tempRect.getUnitID("WIDTH");
                            hshInertiaTypeData["HEIGHT"] = tempRect.getValue("HEIGHT").ToString();
                            hshInertiaTypeData["HEIGHT_UNIT"] = tempRect.getUnitID("HEIGHT");
                            break;

                        case 4:
                            // A cone is sized by base radius and height instead of diameters.
                            strComponent = "Cone";
                            InertiaCone tempCone = new InertiaCone();
                            tempCone = (InertiaCone)tempInertiaOfField.getComponent(nInertiaType);
                            hshInertiaTypeData["TYPE"] = tempCone.getValue("TYPE").ToString();
                            hshInertiaTypeData["DESCRIPTION"] = tempCone.getStringValue("DESCRIPTION");
                            hshInertiaTypeData["INERTIA"] = tempCone.getValue("INERTIA").ToString();
                            hshInertiaTypeData["INERTIA_UNIT"] = tempCone.getUnitID("INERTIA");
                            hshInertiaTypeData["MASS"] = tempCone.getValue("MASS").ToString();
                            hshInertiaTypeData["MASS_UNIT"] = tempCone.getUnitID("MASS");
                            hshInertiaTypeData["MATERIAL_ID"] = tempCone.getValue("MATERIAL_ID").ToString();
                            hshInertiaTypeData["DENSITY"] = tempCone.getValue("DENSITY").ToString();
                            hshInertiaTypeData["DENSITY_UNIT"] = tempCone.getUnitID("DENSITY");
                            hshInertiaTypeData["ENTRY_TYPE"] = tempCone.getValue("ENTRY_TYPE").ToString();
                            hshInertiaTypeData["EFFECT_ON_NET"] = tempCone.getValue("EFFECT_ON_NET").ToString();
                            hshInertiaTypeData["BASE_RADIUS"] = tempCone.getValue("BASE_RADIUS").ToString();
                            hshInertiaTypeData["BASE_RADIUS_UNIT"] = tempCone.getUnitID("BASE_RADIUS");
                            hshInertiaTypeData["HEIGHT"] = tempCone.getValue("HEIGHT").ToString();
                            hshInertiaTypeData["HEIGHT_UNIT"] = tempCone.getUnitID("HEIGHT");
                            break;

                        case 5:
                            // Like the cone, with TOP_RADIUS added for the cut top.
                            strComponent = "Frustum of Cone";
                            InertiaFrustumOfCone tempFrus = new InertiaFrustumOfCone();
                            tempFrus = (InertiaFrustumOfCone)tempInertiaOfField.getComponent(nInertiaType);
                            hshInertiaTypeData["TYPE"] = tempFrus.getValue("TYPE").ToString();
                            hshInertiaTypeData["DESCRIPTION"] = tempFrus.getStringValue("DESCRIPTION");
                            hshInertiaTypeData["INERTIA"] = tempFrus.getValue("INERTIA").ToString();
                            hshInertiaTypeData["INERTIA_UNIT"] = tempFrus.getUnitID("INERTIA");
                            hshInertiaTypeData["MASS"] = tempFrus.getValue("MASS").ToString();
                            hshInertiaTypeData["MASS_UNIT"] = tempFrus.getUnitID("MASS");
                            hshInertiaTypeData["MATERIAL_ID"] = tempFrus.getValue("MATERIAL_ID").ToString();
                            hshInertiaTypeData["DENSITY"] = tempFrus.getValue("DENSITY").ToString();
                            hshInertiaTypeData["DENSITY_UNIT"] = tempFrus.getUnitID("DENSITY");
                            hshInertiaTypeData["ENTRY_TYPE"] = tempFrus.getValue("ENTRY_TYPE").ToString();
                            hshInertiaTypeData["EFFECT_ON_NET"] = tempFrus.getValue("EFFECT_ON_NET").ToString();
                            hshInertiaTypeData["BASE_RADIUS"] = tempFrus.getValue("BASE_RADIUS").ToString();
                            hshInertiaTypeData["BASE_RADIUS_UNIT"] = tempFrus.getUnitID("BASE_RADIUS");
                            hshInertiaTypeData["TOP_RADIUS"] = tempFrus.getValue("TOP_RADIUS").ToString();
                            hshInertiaTypeData["TOP_RADIUS_UNIT"] = tempFrus.getUnitID("TOP_RADIUS");
                            hshInertiaTypeData["HEIGHT"] = tempFrus.getValue("HEIGHT").ToString();
                            hshInertiaTypeData["HEIGHT_UNIT"] = tempFrus.getUnitID("HEIGHT");
                            break;
                    }

                    // Storing ...
                    hshInertiaTypeData["COMP_NAME"] = strComponent;
                    // Keyed by the int index, which doInertia casts back to int when it enumerates
                    // the keys.
                    hshInertiaFeildData[nInertiaType] = hshInertiaTypeData;
                }
                // Keyed by field name, so a later field with the same name replaces the earlier
                // one's data.
                this.hshInertiaDataToPrint[strName] = hshInertiaFeildData;
            }
        }

        /// <summary>
        /// Shows the inertia data in a table (post processing)
        /// </summary>
        private void doInertia()
        {
            int nTypeCount = 0;
            nTypeCount = this.hshInertiaDataToPrint.Count;
            // Hashtable enumeration follows no insertion order, so fields may print in any order.
            foreach (string strFieldName in this.hshInertiaDataToPrint.Keys)
            {
                // Reset for each field, so every table gets its own total.
                float fFieldTotalInertia = 0f;

                GenerateTitle(strFieldName, "images/load_cal.gif");
                #region Inertia Table Structure
                // Two header rows: Parameters spans the three Name, Value and Unit columns that
                // the shape helpers fill.
                out_Renamed.println("<table width = '95%' border='1' cellspacing= '0' cellpadding = '3' align='center' bordercolor='#DDDDDD'>");
                out_Renamed.println("<tr bgcolor='#CCCCCC'> ");
                out_Renamed.println("      <td rowspan='2' class='printTableHead'> <div align='center'>Object </div></td>");
                out_Renamed.println("      <td rowspan='2' class='printTableHead'> <div align='center'>Description</div></td>");
                out_Renamed.println("      <td colspan='3' class='printTableHead'><div align='center'>Parameters<br>");
                out_Renamed.println("      </div></td>");
                out_Renamed.println("      <td rowspan='2' class='printTableHead'> <div align='center'>Object Inertia<br>");

                // The header shows the default unit of the category that rows below pair with
                // INERTIA, the same unit each row is converted into.
                this.m_objUnitEntity.loadData(11);
                this.intUnitID = sellaro.units.UnitSelection.getDefaultUnitID(11);
                out_Renamed.println(this.m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName + "</div></td>");
                out_Renamed.println("  </tr>");
                out_Renamed.println("   <tr bgcolor='#CCCCCC'> ");
                out_Renamed.println("  <td class='printTableHead'>Name</td>");
                out_Renamed.println("<td class='printTableHead'>Value</td>");
                out_Renamed.println(" <td class='printTableHead'>Unit</td>");
                out_Renamed.println(" </tr>");
                #endregion
                System.Collections.Hashtable hshTempInertiaField = (System.Collections.Hashtable)this.hshInertiaDataToPrint[strFieldName];
                // Components also come out in hashtable order rather than by index.
                foreach (int nTypeCounter in hshTempInertiaField.Keys)
                {
                    System.Collections.Hashtable hshTempInertiaComp = (System.Collections.Hashtable)hshTempInertiaField[nTypeCounter];
                    out_Renamed.println("<tr> ");

                    // The icon cell is picked by COMP_NAME; a name outside the six shapes gets no
                    // icon cell.
                    if (hshTempInertiaComp["COMP_NAME"].Equals("Solid Cylinder"))
                        out_Renamed.println(" <td class='printNormal' width='60' align = 'center'><img src='images/solid_cylinder_ico.gif' width='50' height='53'></td>");
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Hollow Cylinder"))
                        out_Renamed.println(" <td class='printNormal' width='60' align = 'center'><img src='images/hollow_cylinder_ico.gif' width='50' height='53'></td>");
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Sphere"))
                        out_Renamed.println(" <td class='printNormal' width='60' align = 'center'><img src='images/sphere_ico.gif' width='50' height='53'></td>");
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Solid Rectangle"))
                        out_Renamed.println(" <td class='printNormal' width='60' align = 'center'><img src='images/solid_rectangle_ico.gif' width='50' height='53'></td>");
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Cone"))
                        out_Renamed.println(" <td class='printNormal' width='60' align = 'center'><img src='images/cone_ico.gif' width='50' height='53'></td>");
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Frustum of Cone"))
                        out_Renamed.println(" <td class='printNormal' width='60' align = 'center'><img src='images/frustum_cone_ico.gif'  width='50' height='53'></td>");

                    // HtmlEncode makes markup characters in the user's description print as text
                    // instead of being read as HTML.
                    out_Renamed.println(" <td class='printNormal' width = '18%'>" + System.Net.WebUtility.HtmlEncode(Convert.ToString(hshTempInertiaComp["DESCRIPTION"])) + "</td>");

                    // Each helper writes the three parameter cells (labels, values, units) for its
                    // shape.
                    if (hshTempInertiaComp["COMP_NAME"].Equals("Solid Cylinder"))
                        doInertiaSolidCylinder(hshTempInertiaComp);
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Hollow Cylinder"))
                        doInertiaHollowCylinder(hshTempInertiaComp);
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Sphere"))
                        doInertiaSphere(hshTempInertiaComp);
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Solid Rectangle"))
                        doInertiaSolidRectangle(hshTempInertiaComp);
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Cone"))
                        doInertiaCone(hshTempInertiaComp);
                    else if (hshTempInertiaComp["COMP_NAME"].Equals("Frustum of Cone"))
                        doInertiaFrustumOfCone(hshTempInertiaComp);

                    // Reloads the inertia category before the lookups below, since the helpers
                    // just loaded other categories into the shared unit entity.
                    this.m_objUnitEntity.loadData(11);
                    int nInertiaUnitID = (int)hshTempInertiaComp["INERTIA_UNIT"];
                    float fTempInertia = (float)float.Parse(hshTempInertiaComp["INERTIA"].ToString());

                    this.intUnitID = sellaro.units.UnitSelection.getDefaultUnitID(11);

                    sellaro.units.UnitConverter objUnitConverter = new sellaro.units.UnitConverter();
                    float fInertiaValue = 0;
                    // Converts from the component's stored inertia unit into the default unit, so
                    // all rows and the total share one unit.
                    fInertiaValue = objUnitConverter.ConvertUnit(fTempInertia, 11, nInertiaUnitID, 11, this.intUnitID);
                    // The float goes through text here and is parsed back when printed.
                    string strInertiaValue = ((float)fInertiaValue).ToString();
                    // An EFFECT_ON_NET of "0.0" prints with a leading minus sign; "1.0" and any
                    // other value print unsigned.
                    if (hshTempInertiaComp["EFFECT_ON_NET"].Equals("1.0"))
                    {
                        out_Renamed.println(" <td class='printNormal'>" + this.GetFormattedString(((float)float.Parse(strInertiaValue)), 0) + "</td>");
                    }
                    else if (hshTempInertiaComp["EFFECT_ON_NET"].Equals("0.0"))
                    {
                        out_Renamed.println(" <td class='printNormal'>-" + this.GetFormattedString(((float)float.Parse(strInertiaValue)), 0) + "</td>");
                    }
                    else
                    {
                        out_Renamed.println(" <td class='printNormal'>" + this.GetFormattedString(((float)float.Parse(strInertiaValue)), 0) + "</td>");
                    }
                    out_Renamed.println("</tr>");

                    // The total follows the printed sign: components of 2.0 with "1.0" and 0.5
                    // with "0.0" give a field total of 1.5 in the default unit.
                    if (hshTempInertiaComp["EFFECT_ON_NET"].Equals("1.0"))
                        fFieldTotalInertia = fFieldTotalInertia + fInertiaValue;
                    else if (hshTempInertiaComp["EFFECT_ON_NET"].Equals("0.0"))
                        fFieldTotalInertia = fFieldTotalInertia - fInertiaValue;
                    else
                        fFieldTotalInertia = fFieldTotalInertia + fInertiaValue;

                }
                // Closes the component table; the total goes in a separate right-aligned table
                // beneath it.
                out_Renamed.println("</table>");
                out_Renamed.println("<table width='95%' cellpadding='0' cellspacing='0' align='center'>");
                out_Renamed.println("  <tr> ");
                out_Renamed.println("  <td class='printNormal'><div align='right'> ");

                // Reloaded because the row loop left another category in the unit entity.
                this.m_objUnitEntity.loadData(11);
                this.intUnitID = sellaro.units.UnitSelection.getDefaultUnitID(11);
                out_Renamed.println("  <p><strong>Total Inertia = " + this.GetFormattedString(fFieldTotalInertia, 0) + " " + this.m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName + "</strong></p>");
                out_Renamed.println("  </div></td>");
                out_Renamed.println("  </tr>");
                out_Renamed.println("</table>");
                out_Renamed.println("<br>");
            }
        }

        /// <summary>
        /// Does the inertia of a "solid cylinder"
        /// </summary>
        private void doInertiaSolidCylinder(System.Collections.Hashtable hshTempInertiaComp)
        {
            // Opens the labels cell; the values and units cells below list their lines in the same
            // order, joined by <br>, so the rows line up.
            out_Renamed.println(" <td class='printNormal'>Outer Diameter <br>");

            // ENTRY_TYPE "1.0" lists outer diameter and mass, while "2.0" lists outer diameter,
            // length, material and density.
            if (hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
            {
                out_Renamed.println("Mass </td>");
            }
            else if (hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
            {
                out_Renamed.println("Length <br>");
                out_Renamed.println("Material <br>");
                out_Renamed.println("Density <br> </td>");
            }

            out_Renamed.println(" <td class='printNormal'>" + ConvertObjectToFormattedString(hshTempInertiaComp["OUTER_DIA"]) + "<br>");

            if (hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
            {
                out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["MASS"]) + "</td>");
            }
            else if (hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
            {
                // Length is printed before the material line to keep the order of the labels cell.
                out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["LENGTH"]) + "<br>");

                //Need to have material name not material_id
                int nMaterialid = 0;
                // The id is stored as float text, so it is parsed as Single and truncated; "3.0"
                // becomes 3.
                nMaterialid = (int)System.Single.Parse((string)hshTempInertiaComp["MATERIAL_ID"]);
                // The material line of the values cell is left to inertia_PrintMaterialName, which
                // receives the parsed id.
                this.inertia_PrintMaterialName(nMaterialid);
                out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["DENSITY"]) + "<br></td>");
            }
            // Category 1 is the one the code pairs with diameter and length units.
            this.m_objUnitEntity.loadData(1);
            this.intUnitID = (int)hshTempInertiaComp["OUTER_DIA_UNIT"];
            out_Renamed.println(" <td class='printNormal'>" + this.m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");

            if (hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
            {
                // Category 8 is the one paired with the mass unit.
                this.m_objUnitEntity.loadData(8);
                this.intUnitID = (int)hshTempInertiaComp["MASS_UNIT"];
                out_Renamed.println(this.m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName + "</td>");
            }
            else if (hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
            {
                this.m_objUnitEntity.loadData(1);
                this.intUnitID = (int)hshTempInertiaComp["LENGTH_UNIT"];
                out_Renamed.println(this.m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");

                // Material has no unit, so an empty line holds its place and keeps the density
                // unit level with the density value.
                out_Renamed.println("<br>");
                // Category 23 is the one paired with the density unit.
                this.m_objUnitEntity.loadData(23);
                this.intUnitID = (int)hshTempInertiaComp["DENSITY_UNIT"];
                out_Renamed.println(this.m_objUnitEntity.getUnitItem(intUnitID, 23).UnitName + "<br></td>");
            }
        }
    }
}
