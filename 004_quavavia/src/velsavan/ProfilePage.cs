/*
 * Builds the multi-segment motion profile editing page. It writes HTML copied from template files,
 * inline JavaScript that replays each stored motion group into the page's client functions, and
 * two JavaScript unit files. setPageData parses a sizing string into preferences, units and the
 * group collection, and picks the velocity or cam template. Every generate method reads that
 * state, so setPageData must run first. setUnit, isFileAvailable and ReadFromIni supply the unit
 * IDs that generateProfileUnit writes. The group emitters leave m_objIndexing, m_objSegment,
 * m_objLiftCam and m_objAutoCam pointing at the last group they handled, and generateParameter
 * later reads m_objIndexing.
 */
using System;
using quavavia.motionProfile;
using sellaro.units;
using sellaro.sizing;
using sellaro.motionprofile;
using sellaro.webcd;
using quavavia.accessories;

namespace quavavia.velsavan
{
    /// <summary>
    /// Exposed to COM under the ProgId Sizing_Engine.ProfilePage, so COM clients can create the
    /// page by that name and call its public methods. The output stream out_Renamed,
    /// PresentationPath and the template attributes used throughout come from the inherited
    /// NordaZaTemplate.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true), System.Runtime.InteropServices.ProgId("Sizing_Engine.ProfilePage")]
    public class ProfilePage : NordaZaTemplate
    {
        /// <summary>
        /// Parser built from the sizing string in setPageData. Units, preferences and the group
        /// profile are all loaded from this one parse.
        /// </summary>
        private SizingStringFactory m_objStringFactory = null;
        /// <summary>
        /// Application preferences. APPLICATION_TYPE ("LINEAR" or "ROTARY") decides which segment
        /// class, load class and unit family the emitters use. If loading fails, setPageData puts
        /// an empty MSPreferences here instead.
        /// </summary>
        private MSPreferences m_objPref = null;
        /// <summary>
        /// Indexing profile of the multi-segment group most recently visited by
        /// generateGroupParameter, or null. generateParameter reads it afterwards, so its output
        /// depends on that earlier call.
        /// </summary>
        private IndexingProfile m_objIndexing = null;
        /// <summary>
        /// Automatic cam of the group currently handled by generateCamGroupParameter. It is null
        /// for segment cam groups.
        /// </summary>
        private AutomaticCam m_objAutoCam = null;
        /// <summary>
        /// Segment cam of the current non-automatic group in generateCamGroupParameter. It is
        /// reassigned for every such group.
        /// </summary>
        private MotionCamSegment m_objCamSegment = null;
        /// <summary>
        /// Single segment of the current group in generateGroupParameter. When it is non-null, that
        /// method attaches lift cam data and passes the segment row, not the indexing summary, to
        /// setGroupData.
        /// </summary>
        private MotionSegment m_objSegment = null;
        /// <summary>
        /// Group collection loaded from the sizing string. It is public so callers can read or
        /// replace it. After setPageData it is never null, because a failed load installs an empty
        /// AdvancedMotionProfile.
        /// </summary>
        public AdvancedMotionProfile m_objGroupCollection = null;
        /// <summary>
        /// Lift cam analysis attached to the current group, read through getAnalysisProfilePointer
        /// while emitting single-segment groups.
        /// </summary>
        private LiftCam m_objLiftCam = null;
        /// <summary>
        /// Unit catalogue used to look up default unit IDs and the unit info strings for the
        /// JavaScript files. setPageData creates a fresh one on every call.
        /// </summary>
        private UnitEntity m_objUnitEntity = null;
        /// <summary>
        /// Reader for the current HTML template. Each generate method that copies a template
        /// replaces it.
        /// </summary>
        private SMFileReader smf;
        private UnitSelection m_objUnit;
        /// <summary>
        /// Unit IDs written into ProfileUnits.js and ProfileUnits_Cam.js. All start at 1. setUnit
        /// overwrites the ones named in its input, and generateProfileUnit also overwrites the cam
        /// IDs and some velocity-profile IDs from a loaded profile or from catalogue defaults.
        /// </summary>
        private int iniVelID_unit = 1, finVelID_unit = 1,
                    accelID_unit = 1, distID_unit = 1,
                    timeID_unit = 1, massID_unit = 1,
                    forceID_unit = 1, dwellTimeID_unit = 1,
                    accelTimeID_unit = 1, decelTimeID_unit = 1,
                    //For Cam Unit
                    mastDistID_unit = 1, slaveDistID_unit = 1,
                    mastVelID_unit = 1, totSlaveDistID_unit = 1,
                    camMastDistID_unit = 1, cycleMastDistID_unit = 1;
        /// <summary>
        /// Set by ReloadScript; holds the caller's script repaint choice.
        /// </summary>
        private bool bRepaintScript = true;
        /// <summary>
        /// Set by ReloadBody; holds the caller's body repaint choice.
        /// </summary>
        private bool bRepaintBody = true;
        /// <summary>
        /// When true, generateProfileUnit takes unit IDs from the loaded profile or from catalogue
        /// defaults. When false, it writes the values that setUnit parsed.
        /// </summary>
        public bool bFileAvailable = true;
        /// <summary>
        /// When true, generateProfileUnit ignores the loaded group collection for units and writes
        /// catalogue defaults instead.
        /// </summary>
        public bool bReadFromINI = true;
        /// <summary>
        /// Copy of the last bGrpNotRequired argument. When true, the emitted script skips
        /// RepaintRows after each group.
        /// </summary>
        private bool m_bGrpNotRequired = false;

        public static bool isValidated = false;

        public ProfilePage()
        {
        }

        /// <summary>
        /// The page lands in the SystemSizing folder. Relative script paths in generateBody such as
        /// 'js/ProfileUnits.js' therefore resolve to the files that generateProfileUnit writes
        /// under SystemSizing\js.
        /// </summary>
        public override string getOutputFileName()
        {
            return PresentationPath + "\\SystemSizing\\MultiSegmentMotion.htm";
        }

        /// <summary>
        /// Maps a domain type string onto the template attribute and, if a collection is loaded,
        /// onto the collection itself. Only the exact string "CAMPROFILE" selects the cam template.
        /// Any other string, including an empty one, selects the velocity template and stamps
        /// "VELOCITYPROFILE" on the collection. A null argument throws, because Equals is called on
        /// it.
        /// </summary>
        public virtual void setProfileDomainTypeTemplate(string strProfileDomainType)
        {
            if (strProfileDomainType.Equals("CAMPROFILE"))
            {
                TemplateAttribute = (int)TemplateAttr.CURRENT_PROD_SERIES;
				// With no collection loaded only the template attribute changes. The collection's
				// domain type is updated when one exists.
				if(m_objGroupCollection != null)
					m_objGroupCollection.ProfileDomainType = "CAMPROFILE";
            }
            else
            {
                TemplateAttribute = (int)TemplateAttr.ALL_PRODUCTS;
				if(m_objGroupCollection != null)
					m_objGroupCollection.ProfileDomainType = "VELOCITYPROFILE";
            }
        }

        /// <summary>
        /// Starts every page on the velocity template. setPageData switches to the cam template
        /// afterwards when the loaded collection's domain type is "CAMPROFILE".
        /// </summary>
        public override void initializePage()
        {
            TemplateAttribute = (int)TemplateAttr.ALL_PRODUCTS;

        }

        /// <summary>
        /// Maps component numbers onto preference entries: 1 to 3 give the three reducer types, 4
        /// the load type and 7 the show-in-application setting. Any other number returns an empty
        /// string. It reads m_objPref, so it must be called after setPageData.
        /// </summary>
        public override string getComponentName(int CompNo)
        {
            string retStr = "";
            if (CompNo == 1)
                retStr = m_objPref.getParameter("REDUCER1_TYPE").StringValue;

            if (CompNo == 2)
                retStr = m_objPref.getParameter("REDUCER2_TYPE").StringValue;

            if (CompNo == 3)
                retStr = m_objPref.getParameter("REDUCER3_TYPE").StringValue;

            if (CompNo == 4)
                retStr = m_objPref.getParameter("LOAD_TYPE").StringValue;

            if (CompNo == 7)
                retStr = m_objPref.getParameter("SHOW_IN_APPLICATION").StringValue;

            return retStr; 
        }

        /// <summary>
        /// Copies a tab-script template into the page. The cam variant is used when a collection
        /// exists and the cam template page is active; otherwise the velocity variant is used. With
        /// no collection, the velocity variant is chosen whatever the template page is.
        /// </summary>
        public override void generateTabScript()
        {
            if (m_objGroupCollection != null)
            {
                if (this.TemplatePage == (int)TemplateAttr.ALL_PRODUCTS)
                {
                    smf = new SMFileReader(PresentationPath +
                        "\\SystemSizing\\template\\MultiSegmentMotionTabScript.htm");
                }
                else if (this.TemplatePage == (int)TemplateAttr.CURRENT_PROD_SERIES)
                {
                    smf = new SMFileReader(PresentationPath +
                        "\\SystemSizing\\template\\MultiSegmentMotionTabScript_Cam.htm");
                }
            }
            else
            {
                smf = new SMFileReader(PresentationPath +
                        "\\SystemSizing\\template\\MultiSegmentMotionTabScript.htm");
            }

            // The template text is written unchanged. Nothing in it is substituted.
            out_Renamed.println(smf.FileString);
        }

        /// <summary>
        /// Emits a script that replays each segment of m_objIndexing as its own single-row group.
        /// m_objIndexing is only set by generateGroupParameter, so the output reflects the last
        /// indexing group that method visited. When there is none, the result is an empty string
        /// with no script tags. Thrust and Payload are always written as 0. An exception ends
        /// emission, and the text built up to that point is returned.
        /// </summary>
        public virtual string generateParameter()
        {
            string strRet = "<script language='JavaScript'>\n";
            int iMax, i;

            try
            {

                LinearSegment objSeg = null;

                if (m_objIndexing == null)
                    return "";

                iMax = m_objIndexing.Count;
                // The client's segment cursor is reset to -1 before the first segment is replayed.
                strRet += "vSegmentIndex = -1;\n";

                // Each pass starts fresh vSegmentData and vCollectedData arrays, so every segment
                // becomes a separate group on the page.
                for (i = 0; i < iMax; i++)
                {
                    strRet = strRet + "vSegmentData = new Array();\n";
                    strRet = strRet + "vCollectedData = new Array();\n";
                    objSeg = null;

                    objSeg = new LinearSegment();
                    // Profile segments are numbered from 1, so loop index i reads segment i + 1.
                    // For example, i = 0 reads segment 1.
                    objSeg = (LinearSegment)m_objIndexing.getSegment(i + 1);
                    // CURVE_TYPE and SHORTCUT_TYPE come from getValue, while the motion magnitudes
                    // come from getSIValue.
                    strRet = strRet + "vCollectedData[Curve_ID] = " + objSeg.getValue("CURVE_TYPE") + ";\n";
                    strRet = strRet + "vCollectedData[InitialVelocity] = " + objSeg.getSIValue("INITIAL_VELOCITY") + ";\n";
                    strRet = strRet + "vCollectedData[FinalVelocity] = " + objSeg.getSIValue("FINAL_VELOCITY") + ";\n";
                    strRet = strRet + "vCollectedData[Acceleration] = " + objSeg.getSIValue("ACCELERATION") + ";\n";
                    strRet = strRet + "vCollectedData[Distance] = " + objSeg.getSIValue("DISPLACEMENT") + ";\n";
                    strRet = strRet + "vCollectedData[Time] = " + objSeg.getSIValue("TIME") + ";\n";
                    strRet = strRet + "vCollectedData[Thrust] = 0;\n";
                    strRet = strRet + "vCollectedData[Payload] = 0;\n";
                    strRet = strRet + "vCollectedData[ShortCutTypeSelected] = " + objSeg.getValue("SHORTCUT_TYPE") + ";\n";

                    // Start_Index and End_Index are both i, so each segment covers exactly one
                    // row. vCurSelectedIndex is i - 1: -1 for the first segment, 0 for the second,
                    // and so on.
                    strRet = strRet + "vCollectedData[Start_Index] = " + i + ";";
                    strRet = strRet + "vCollectedData[End_Index] = " + i + ";";
                    strRet = strRet + "vCurSelectedIndex = " + (i - 1) + ";\n";

                    strRet = strRet + "vSegmentData.push(vCollectedData);\n";

                    // For each segment the client is put into 'New' mode, stores the group,
                    // refreshes the segment table and repaints the rows, in that order.
                    strRet = strRet + "vChildWindowMode = 'New';\n";
                    strRet = strRet + "setGroupData(vCollectedData, vSegmentData); \n";
                    strRet = strRet + "updateSegmentTable(); \n";
                    strRet = strRet + "RepaintRows(); \n";
                }

                // The graph is painted once, after all segments, and only when at least one
                // segment exists.
                if (iMax > 0)
                    strRet = strRet + "paintGraph(); \n";

                strRet = strRet + "</SCRIPT>";
            }
            catch (Exception)
            {
            }

            return strRet;

        }


        /// <summary>
        /// Writes the shared stylesheet link followed by inline rules for text boxes, combo boxes,
        /// links and descriptions. A:link and A:hover appear twice; under CSS precedence the later
        /// rules win, so links end up #0000CC and underline on hover.
        /// </summary>
        public override void generateStyleSheet()
        {
            out_Renamed.println("<link rel='stylesheet' href='template/nordaZaStyleSheet.css' type='text/css'></link>");
            out_Renamed.println("<style type='text/css'>");
            out_Renamed.println(".textboxstyle {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt};");
            out_Renamed.println(".comboboxstyle {COLOR: #000000; FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt}");
            out_Renamed.println(".smalltxt {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt};");
            out_Renamed.println("A:link{text-decoration : none;}");
            out_Renamed.println("A:hover{color  : #FF7D7D;text-decoration : underline;}");
            out_Renamed.println("A:link { color: #0000CC; text-decoration: none}");
            out_Renamed.println("A:visited { color: #0000CC; text-decoration: none }");
            out_Renamed.println("A:active { color: #0000CC; text-decoration: none }");
            out_Renamed.println("A:hover { color: #0000CC; text-decoration: underline}");
            out_Renamed.println(".desc\t{");
            out_Renamed.println("FONT-SIZE: 70%;");
            out_Renamed.println("COLOR: #000000; ");
            out_Renamed.println("LINE-HEIGHT: 18px; ");
            out_Renamed.println("FONT-FAMILY: 'Verdana', 'Arial', 'Helvetica', 'Sans-serif'; ");
            out_Renamed.println("TEXT-ALIGN: left");
            out_Renamed.println("}");
            out_Renamed.println("</style>");
        }

        public virtual string generateProfileDomainType()
        {
            return "";
        }

        /// <summary>
        /// Emits a script that rebuilds every velocity-profile group on the page. For each group it
        /// fills vSegmentData with one vIndexSegmentData row per segment. It then passes the group
        /// to setGroupData with either the indexing summary vIndexUIData or, for a single segment,
        /// that segment's row. Rows carry a running position shared across all groups, so the page
        /// sees one flat segment list. With no collection loaded it returns an empty string with no
        /// script tags. If an exception occurs, emission stops but the closing tag is still
        /// appended.
        /// </summary>
        public virtual string generateGroupParameter(bool bGrpNotRequired)
        {
            m_bGrpNotRequired = bGrpNotRequired;

            string strRet = "<script language='JavaScript'>\n";
            // bNoGroupReqd mirrors the argument into the page, alongside the RepaintRows choice
            // made on the C# side.
            strRet += "bNoGroupReqd = ";
            if (bGrpNotRequired)
                strRet += "true;\n";
            else
                strRet += "false;\n";

            // iInternalGroup counts emitted segment rows across all groups and supplies their
            // Start_Index and End_Index.
            int iMaxGroups, iMax, i, j, iInternalGroup = 0, k;

            int iStartIndex, iEndIndex;

            MotionGroup objGroup;

            try
            {
                if (m_objGroupCollection == null)
                    return "";

                // Groups are numbered from 1 in the collection. i and j advance together, so j
                // always equals i in this method.
                iMaxGroups = m_objGroupCollection.GroupCount;
                iMax = 1;

                strRet += "vSegmentIndex = -1;\n";

                for (i = 0, j = 0; i < iMaxGroups; ++i, j++)
                {
                    objGroup = m_objGroupCollection.getGroup(i + 1);

                    strRet += "vSegmentData = new Array();\n";

                    // These are cleared for every group so an earlier group's objects cannot leak
                    // into this one. For LINEAR and ROTARY applications, the branch below sets one
                    // of m_objIndexing or m_objSegment.
                    m_objIndexing = null;
                    m_objSegment = null;
                    m_objLiftCam = null;

                    //For indexing profile
                    strRet += "var vIndexUIData = new Array();";
                    // A group whose end index differs from its start index spans several segments
                    // and is read as an indexing profile. Equal indices mean a single segment
                    // stored directly in the group.
                    if (objGroup.vEndIndex != objGroup.vStartIndex)
                    {
                        m_objIndexing = (IndexingProfile)objGroup.objGroupPointer;
                        iMax = m_objIndexing.Count;
                        // Start and end are positions in the flat segment list. For example, if
                        // earlier groups produced 3 rows, iInternalGroup is 3, and a 4-segment
                        // indexing group gets Start_Index 3 and End_Index 3 + 4 - 1 = 6.
                        iStartIndex = iInternalGroup;
                        iEndIndex = iStartIndex + iMax - 1;

                        string strTemp = "";

                        strTemp = m_objIndexing.getParameter("NAME").StringValue;
                        // The name goes inside single quotes in the script. It passes through
                        // escapeScriptString so quotes or markup characters in it cannot end the
                        // literal or the script block.
                        strRet += "vIndexUIData[ProfileGroupName] = '" + escapeScriptString(strTemp) + "';\n";

                        // Move, dwell, ramp times and rates of the indexing summary are read with
                        // getSIValue. The profile's MAXIMUM_VELOCITY fills the FinalVelocity slot.
                        strRet += "vIndexUIData[Distance] = " + m_objIndexing.getSIValue("MOVE_DISPLACEMENT") + ";\n";
                        strRet += "vIndexUIData[Time] = " + m_objIndexing.getSIValue("MOVE_TIME") + ";\n";
                        strRet += "vIndexUIData[Dwell_Time] = " + m_objIndexing.getSIValue("DWELL_TIME") + ";\n";
                        strRet += "vIndexUIData[Acceleration_Time] = " + m_objIndexing.getSIValue("ACCELERATION_TIME") + ";\n";
                        strRet += "vIndexUIData[Deceleration_Time] = " + m_objIndexing.getSIValue("DECELERATION_TIME") + ";\n";
                        strRet += "vIndexUIData[Acceleration] = " + m_objIndexing.getSIValue("ACCELERATION") + ";\n";
                        strRet += "vIndexUIData[Deceleration] = " + m_objIndexing.getSIValue("DECELERATION") + ";\n";
                        strRet += "vIndexUIData[FinalVelocity] = " + m_objIndexing.getSIValue("MAXIMUM_VELOCITY") + ";\n";

                        strTemp = "";
                        // The numeric curve ID becomes the name of a client-side constant,
                        // LINEAR_CURVE or S_CURVE. It is written without quotes, so the page
                        // resolves it as a JavaScript identifier.
                        if (m_objIndexing.getValue("CURVE_ID") == (float)mprofileValueType.CURVE_LINEAR)
                            strTemp = "LINEAR_CURVE";
                        else if (m_objIndexing.getValue("CURVE_ID") == (float)mprofileValueType.CURVE_S)
                            strTemp = "S_CURVE";

                        strRet = strRet + "vIndexUIData[Curve_ID] =  " + strTemp + ";\n";
                        strTemp = "";

                        // The group type maps the same way: each of the four linear/S and
                        // indexing/segment kinds becomes the matching client constant name.
                        if (m_objIndexing.getValue("GROUP_ID") == (float)mprofileValueType.GROUP_LINEAR_INDEXING)
                            strTemp = "LINEAR_INDEX";
                        else if (m_objIndexing.getValue("GROUP_ID") == (float)mprofileValueType.GROUP_LINEAR_SEGMENT)
                            strTemp = "LINEAR_SEGMENT";
                        else if (m_objIndexing.getValue("GROUP_ID") == (float)mprofileValueType.GROUP_S_INDEXING)
                            strTemp = "S_INDEX";
                        else if (m_objIndexing.getValue("GROUP_ID") == (float)mprofileValueType.GROUP_S_SEGMENT)
                            strTemp = "S_SEGMENT";

                        strRet = strRet + "vIndexUIData[Group_ID] = " + strTemp + ";\n";
                        // Start and end positions computed above tell the page which rows of the
                        // flat list belong to this group.
                        strRet = strRet + "vIndexUIData[Start_Index] = " + iStartIndex + ";\n";
                        strRet = strRet + "vIndexUIData[End_Index] = " + iEndIndex + ";\n";
                        strRet += "vIndexUIData[JerkPercentage] = " + m_objIndexing.getValue("JERK_PERCENTAGE") + ";\n";
                        strRet += "vIndexUIData[Const_Vel_Time] = " + m_objIndexing.getSIValue("CONSTANT_TIME") + ";\n";
                        strRet += "vIndexUIData[Accel_Distance] = " + m_objIndexing.getSIValue("ACCELERATION_DISPLACEMENT") + ";\n";
                        strRet += "vIndexUIData[Decel_Distance] = " + m_objIndexing.getSIValue("DECELERATION_DISPLACEMENT") + ";\n";
                        strRet += "vIndexUIData[Const_Distance] = " + m_objIndexing.getSIValue("CONSTANT_DISPLACEMENT") + ";\n";
                        strRet += "vIndexUIData[ShortCutTypeSelected] = " + m_objIndexing.getValue("SHORTCUT_TYPE") + ";\n";

                    }
                    else
                    {

                        // For a single-segment group, the stored object is cast to the segment
                        // class that matches APPLICATION_TYPE. iMax becomes 1, so the inner loop
                        // runs once.
                        if (m_objPref.getParameter("APPLICATION_TYPE").StringValue.Equals("ROTARY"))
                        {
                            m_objSegment = (RotarySegment)objGroup.objGroupPointer;
                        }
                        else if (m_objPref.getParameter("APPLICATION_TYPE").StringValue.Equals("LINEAR"))
                        {
                            m_objSegment = (LinearSegment)objGroup.objGroupPointer;

                        }
                        iMax = 1;
                    }

                    // Runs once per segment of the indexing profile, or once for a single segment.
                    // Each pass pushes one row and advances iInternalGroup.
                    for (k = 0; k < iMax; k++)
                    {
                        strRet = strRet + "vIndexSegmentData = new Array();\n";

                        MotionSegment objSeg = null;

                        // For indexing groups the segment is fetched by its 1-based number. It is
                        // given the group's curve, shortcut, jerk and group IDs so its row carries
                        // the group's settings.
                        if (m_objIndexing != null)
                        {
                            if (m_objPref.getParameter("APPLICATION_TYPE").StringValue.Equals("ROTARY"))
                            {
                                objSeg = (RotarySegment)m_objIndexing.getSegment(k + 1);
                            }
                            else if (m_objPref.getParameter("APPLICATION_TYPE").StringValue.Equals("LINEAR"))
                            {
                                objSeg = (LinearSegment)m_objIndexing.getSegment(k + 1);
                            }
                            objSeg.setValue("CURVE_ID", m_objIndexing.getValue("CURVE_ID"));
                            objSeg.setValue("SHORTCUT_TYPE", m_objIndexing.getValue("SHORTCUT_TYPE"));
                            objSeg.setValue("JERK_PERCENTAGE", m_objIndexing.getValue("JERK_PERCENTAGE"));
                            objSeg.setValue("GROUP_ID", m_objIndexing.getValue("GROUP_ID"));
                        }
                        else
                        {
                            // For a single-segment group, the row is built directly from the
                            // group's own segment.
                            if (m_objSegment != null)
                                objSeg = m_objSegment;
                        }
                        string strTemp = "";
                        // The curve ID maps to a client constant name here as well, this time per
                        // segment.
                        if (objSeg.getValue("CURVE_ID") == (float)mprofileValueType.CURVE_LINEAR)
                            strTemp = "LINEAR_CURVE";
                        else if (objSeg.getValue("CURVE_ID") == (float)mprofileValueType.CURVE_S)
                            strTemp = "S_CURVE";

                        strRet = strRet + "vIndexSegmentData[Curve_ID] = " + strTemp + ";\n";

                        strRet = strRet + "vIndexSegmentData[InitialVelocity] = " + objSeg.getSIValue("INITIAL_VELOCITY") + ";\n";
                        strRet = strRet + "vIndexSegmentData[FinalVelocity] = " + objSeg.getSIValue("FINAL_VELOCITY") + ";\n";
                        strRet = strRet + "vIndexSegmentData[Acceleration] = " + objSeg.getSIValue("ACCELERATION") + ";\n";
                        strRet = strRet + "vIndexSegmentData[Distance] = " + objSeg.getSIValue("DISPLACEMENT") + ";\n";
                        strRet = strRet + "vIndexSegmentData[Time] = " + objSeg.getSIValue("TIME") + ";\n";

                        // Load values reuse the Thrust and Payload slots. Linear loads give
                        // SIThrust and SILoad; rotary loads give SITorque and SIInertia. A segment
                        // without a load writes 0 for both.
                        if (m_objPref.getParameter("APPLICATION_TYPE").StringValue.Equals("LINEAR"))
                        {
                            LinearLoadParameter objLoad = null;
                            objLoad = (LinearLoadParameter)objSeg.Load;
                            if (objLoad != null)
                            {
                                strRet = strRet + "vIndexSegmentData[Thrust] = " + objLoad.SIThrust + ";\n";
                                strRet = strRet + "vIndexSegmentData[Payload] = " + objLoad.SILoad + ";\n";
                            }
                            else
                            {
                                strRet = strRet + "vIndexSegmentData[Thrust] = 0 ;\n";
                                strRet = strRet + "vIndexSegmentData[Payload] = 0;\n";
                            }
                        }
                        else if (m_objPref.getParameter("APPLICATION_TYPE").StringValue.Equals("ROTARY"))
                        {
                            RotaryLoadParameter objLoad = null;
                            objLoad = (RotaryLoadParameter)objSeg.Load;
                            if (objLoad != null)
                            {
                                strRet = strRet + "vIndexSegmentData[Thrust] = " + objLoad.SITorque + ";\n";
                                strRet = strRet + "vIndexSegmentData[Payload] = " + objLoad.SIInertia + ";\n";
                            }
                            else
                            {
                                strRet = strRet + "vIndexSegmentData[Thrust] = 0 ;\n";
                                strRet = strRet + "vIndexSegmentData[Payload] = 0 ;\n";
                            }
                        }

                        strRet = strRet + "vIndexSegmentData[ShortCutTypeSelected] = " + objSeg.getValue("SHORTCUT_TYPE") + ";\n";
                        // Start_Index and End_Index are both the running counter, so each row
                        // names its own position in the flat list. For example, the third row
                        // overall gets 2 and 2.
                        strRet = strRet + "vIndexSegmentData[Start_Index] = " + iInternalGroup + ";";
                        strRet = strRet + "vIndexSegmentData[End_Index] = " + iInternalGroup + ";";
                        strRet = strRet + "vIndexSegmentData[JerkPercentage] = " + objSeg.getValue("JERK_PERCENTAGE") + ";\n";

                        string strIndexName = "";
                        strIndexName = objSeg.getParameter("NAME").StringValue;
                        // The segment name is quoted and escaped in the same way as the group
                        // name.
                        strRet = strRet + "vIndexSegmentData[ProfileGroupName] = '" + escapeScriptString(strIndexName) + "';\n";

                        strTemp = "";
                        // The group type maps to a client constant name again, using the value
                        // copied onto the segment for indexing groups.
                        if (objSeg.getValue("GROUP_ID") == (float)mprofileValueType.GROUP_LINEAR_INDEXING)
                            strTemp = "LINEAR_INDEX";
                        else if (objSeg.getValue("GROUP_ID") == (float)mprofileValueType.GROUP_LINEAR_SEGMENT)
                            strTemp = "LINEAR_SEGMENT";
                        else if (objSeg.getValue("GROUP_ID") == (float)mprofileValueType.GROUP_S_INDEXING)
                            strTemp = "S_INDEX";
                        else if (objSeg.getValue("GROUP_ID") == (float)mprofileValueType.GROUP_S_SEGMENT)
                            strTemp = "S_SEGMENT";

                        strRet = strRet + "vIndexSegmentData[Group_ID] = " + strTemp + ";\n";
                        strRet = strRet + "vSegmentData.push(vIndexSegmentData);\n";
                        // The counter advances once per emitted row, across all groups, which
                        // keeps later groups' Start_Index values consistent.
                        ++iInternalGroup;
                    }


                    strRet = strRet + "vChildWindowMode = 'New';\n";
                    // vCurSelectedIndex is j - 1: -1 for the first group, then 0, 1, and so on.
                    strRet = strRet + "vCurSelectedIndex = " + (j - 1) + ";\n";
                    // The group's analysis profile is taken as a lift cam. Its data is only
                    // emitted for single-segment groups.
                    m_objLiftCam = (LiftCam)objGroup.getAnalysisProfilePointer();
                    if (m_objSegment != null)
                    {
                        if (m_objLiftCam != null)
                        {
                            strRet = strRet + "vLiftCamData = new Array();\n";
                            // Cam settings come from getFloatValue, while the RMS and peak thrust
                            // results come from getSIValue.
                            strRet = strRet + "vLiftCamData[Cam_Type] = " + m_objLiftCam.getFloatValue("CAM_TYPE") + ";\n";
                            strRet = strRet + "vLiftCamData[No_Of_Points] = " + m_objLiftCam.getFloatValue("NO_OF_SEGMENTS") + ";\n";
                            strRet = strRet + "vLiftCamData[Cam_Start_Point] = " + m_objLiftCam.getFloatValue("CAM_START_SEGMENT") + ";\n";
                            strRet = strRet + "vLiftCamData[Cam_End_Point] = " + m_objLiftCam.getFloatValue("CAM_END_SEGMENT") + ";\n";
                            strRet = strRet + "vLiftCamData[Cam_Peak_Load] = " + m_objLiftCam.getFloatValue("CAM_PEAK_LOAD") + ";\n";
                            strRet = strRet + "vLiftCamData[Cam_RMS_Thrust] = " + m_objLiftCam.getSIValue("LIFT_RMS_THRUST") + ";\n";
                            strRet = strRet + "vLiftCamData[Cam_Peak_Thrust] = " + m_objLiftCam.getSIValue("LIFT_PEAK_THRUST") + ";\n"; ;
                            strRet = strRet + "vLiftCamData[Pos_Entry_Type] = " + m_objLiftCam.getFloatValue("POSITION_TYPE") + ";\n";
                            strRet = strRet + "vLiftCamData[Cam_View] = " + m_objLiftCam.getFloatValue("CAM_VIEW") + ";\n";
                            // For thrust-versus-distance cams, the point lists are emitted as
                            // escaped strings and split on commas in the page. They are then
                            // concatenated after vLiftCamData's existing elements: all thrust
                            // entries first, then all distance entries. For example, "1,2" and
                            // "0,5" append the strings "1", "2", "0" and "5".
                            if (m_objLiftCam.getFloatValue("CAM_TYPE") == (float)liftCamType.THRUST_VS_DISTANCE)
                            {
                                strRet = strRet + "strThrust = \"" + escapeScriptString(m_objLiftCam.getStringValue("THRUST_ARRAY")) + "\";\n";
                                strRet = strRet + "strDist = \"" + escapeScriptString(m_objLiftCam.getStringValue("DISTANCE_ARRAY")) + "\";\n";
                                strRet = strRet + "var arrThrust = new Array(); \n";
                                strRet = strRet + "var arrDist = new Array(); \n";
                                strRet = strRet + "arrThrust = strThrust.split(\",\");\n";
                                strRet = strRet + "arrDist = strDist.split(\",\");\n";
                                strRet = strRet + "vLiftCamData = vLiftCamData.concat(arrThrust);\n";
                                strRet = strRet + "vLiftCamData = vLiftCamData.concat(arrDist);\n";
                            }
                            // setDataforLiftCam is called before setGroupData, so the lift cam
                            // data reaches the page before the group itself.
                            strRet = strRet + "setDataforLiftCam(vLiftCamData);\n";
                        }
                        // Single-segment groups pass their only segment row as the group data.
                        // Indexing groups below pass the vIndexUIData summary instead.
                        strRet = strRet + "setGroupData(vIndexSegmentData, vSegmentData);\n";
                    }
                    else
                        strRet = strRet + "setGroupData(vIndexUIData, vSegmentData);\n";

                    strRet = strRet + "updateSegmentTable(); \n";
                    // RepaintRows is left out when groups are not required, so rows are only
                    // repainted per group in the normal mode.
                    if (!m_bGrpNotRequired)
                        strRet = strRet + "RepaintRows(); \n";

                }

                // GraphOptions is written once, after all groups, as an escaped single-quoted
                // string.
                strRet = strRet + "var GraphOptions = '" + escapeScriptString(m_objGroupCollection.GraphDisplayOption) + "';\n";

            }
            catch (Exception )
            {
            }

            strRet += "</SCRIPT>";

            return strRet;

        }

        /// <summary>
        /// Emits a script that rebuilds cam groups on the page. Each group is either an automatic
        /// cam, recognised by its stored class name, whose segments become ratio rows, or a segment
        /// cam emitted as a single row. Both kinds go through setGroupData and then
        /// convertCamToProfileDomain. With no collection loaded it returns an empty string. If an
        /// exception occurs, its message is appended into the script text before the closing tag.
        /// </summary>
        public virtual string generateCamGroupParameter(bool bGrpNotRequired)
        {
            m_bGrpNotRequired = bGrpNotRequired;

            string strRet = "<script language='JavaScript'>\n";
            strRet += "bNoGroupReqd = ";
            if (bGrpNotRequired)
                strRet += "true;\n";
            else
                strRet += "false;\n";

            int iMaxGroups, iMax, i, j, iInternalGroup = 0, k;

            int iStartIndex, iEndIndex;

            MotionGroup objGroup;

            try
            {
                if (m_objGroupCollection == null)
                    return "";

                //Capturing the Master vel here to update all manual cam ...
                //since not shared, shared param won't work here...
                float flMasterVel = m_objGroupCollection.MasterVel_SI;

                iMaxGroups = m_objGroupCollection.GroupCount;
                iMax = 1;

                strRet += "vSegmentIndex = -1;\n";

                // Reset before the loop and set again for every group, so a segment cam group
                // always sees null here.
                m_objAutoCam = null;

                for (i = 0, j = 0; i < iMaxGroups; ++i, j++)
                {
                    objGroup = m_objGroupCollection.getGroup(i + 1);

                    // The group kind is decided by the fully qualified class name stored on the
                    // group. Any other name is treated as a MotionCamSegment and cast to it.
                    if (objGroup.vClassName.Equals("quavavia.motionProfile.AutomaticCam"))
                        m_objAutoCam = (AutomaticCam)objGroup.objGroupPointer;
                    else
                        m_objAutoCam = null;

                    if (m_objAutoCam != null)
                    {
                        strRet += "vSegmentData = new Array();\n";
                        strRet += "vAutoCamUIData = new Array();\n";

                        m_objIndexing = null;
                        m_objSegment = null;
                        m_objLiftCam = null;

                        // The automatic cam's row count comes from TotalSegmentsCount. For
                        // example, with iInternalGroup at 0 and 5 segments, Start_Index is 0 and
                        // End_Index is 4.
                        iMax = m_objAutoCam.TotalSegmentsCount;

                        iStartIndex = iInternalGroup;
                        iEndIndex = iStartIndex + iMax - 1;

                        string strAutoCamTemp = "", strAutoCamTempType = "";
                        string strAutoCamShapeName = "";

                        string strTemp = "";
                        strAutoCamTemp = m_objAutoCam.getParameter("CAM_SHAPE").StringValue;
                        strAutoCamTempType = m_objAutoCam.getParameter("CAM_TYPE").StringValue;
                        strAutoCamShapeName = "";
                        strTemp = m_objAutoCam.getParameter("NAME").StringValue;

                        // Shape codes "0" to "4" map to display names. Any other code leaves the
                        // name empty, while the raw code is still written to AutoCam_Shape.
                        if (strAutoCamTemp.Equals("0"))
                            strAutoCamShapeName = "Triangular";
                        else if (strAutoCamTemp.Equals("1"))
                            strAutoCamShapeName = "Sinusoidal";
                        else if (strAutoCamTemp.Equals("2"))
                            strAutoCamShapeName = "Mod-Trap";
                        else if (strAutoCamTemp.Equals("3"))
                            strAutoCamShapeName = "Mod-Sine";
                        else if (strAutoCamTemp.Equals("4"))
                            strAutoCamShapeName = "Trap";

                        // Type, shape and segment count are written as raw parameter strings
                        // without quotes, so the page reads them as numbers.
                        strRet += "vAutoCamUIData[AutoCam_Type] = " + strAutoCamTempType + ";\n";
                        strRet += "vAutoCamUIData[AutoCam_Shape] = " + strAutoCamTemp + ";\n";
                        strRet += "vAutoCamUIData[AutoCam_Shape_Name] = '" + strAutoCamShapeName + "';\n";
                        strRet += "vAutoCamUIData[No_Of_Segments] = " + m_objAutoCam.getParameter("NO_OF_SEGMENTS").StringValue + ";\n";
                        strRet += "vAutoCamUIData[Master_Vel] = " + m_objAutoCam.getSIValue("MASTER_VELOCITY") + ";\n";
                        strRet += "vAutoCamUIData[Start_Ratio] = " + m_objAutoCam.getSIValue("START_RATIO") + ";\n";
                        strRet += "vAutoCamUIData[End_Ratio] = " + m_objAutoCam.getSIValue("END_RATIO") + ";\n";
                        strRet += "vAutoCamUIData[Master_Distance] = " + m_objAutoCam.getSIValue("CAM_MASTER_DISTANCE") + ";\n";
                        strRet += "vAutoCamUIData[Cycle_Master_Distance] = " + m_objAutoCam.getSIValue("CYCLE_MASTER_DISTANCE") + ";\n";
                        strRet += "vAutoCamUIData[Slave_Distance] = " + m_objAutoCam.getSIValue("TOT_SLAVE_DISTANCE") + ";\n";
                        strRet += "vAutoCamUIData[Cam_Height] = " + m_objAutoCam.getSIValue("CAM_HEIGHT") + ";\n";
                        strRet = strRet + "vAutoCamUIData[CamProfileName] ='" + escapeScriptString(strTemp) + " ';\n";

                        // Automatic cams are always presented as linear-curve, linear-segment
                        // groups, whatever their shape.
                        strRet = strRet + "vAutoCamUIData[Curve_ID] =  LINEAR_CURVE;\n";
                        strRet = strRet + "vAutoCamUIData[Group_ID] =  LINEAR_SEGMENT;\n";
                        strRet = strRet + "vAutoCamUIData[Cam_Profile_Type] = 'Automatic_Cam';\n";

                        strRet = strRet + "vAutoCamUIData[Start_Index] = " + iStartIndex + ";\n";
                        strRet = strRet + "vAutoCamUIData[End_Index] = " + iEndIndex + ";\n";

                        //Now update the segment array data water...
                        //Note here all values are in the percentage... Except for the master distance
                        //that is valid only for the linear segment
                        MotionSegment objSeg = null;
                        // Segments are fetched by 1-based number, using the segment class that
                        // matches APPLICATION_TYPE.
                        for (int iAutoCamSeg = 0; iAutoCamSeg < iMax; iAutoCamSeg++)
                        {
                            strRet = strRet + "var vSegCamUIData = new Array();\n";

                            if (m_objPref.getParameter("APPLICATION_TYPE").StringValue.Equals("ROTARY"))
                            {
                                objSeg = (RotarySegment)m_objAutoCam.getSegment(iAutoCamSeg + 1);
                            }
                            else if (m_objPref.getParameter("APPLICATION_TYPE").StringValue.Equals("LINEAR"))
                            {
                                objSeg = (LinearSegment)m_objAutoCam.getSegment(iAutoCamSeg + 1);
                            }


                            float flInitVel = objSeg.getSIValue("INITIAL_VELOCITY");
                            float flFinalVel = objSeg.getSIValue("FINAL_VELOCITY");
                            float flAccel = objSeg.getSIValue("ACCELERATION");
                            float flDisplacement = objSeg.getSIValue("DISPLACEMENT");
                            float flTime = objSeg.getSIValue("TIME");

                            //To make sure the AC profile read itself as a linear profile
                            strRet = strRet + "vSegCamUIData[AutoCam_Shape] = LINEAR_CURVE;\n";
                            strRet = strRet + "vSegCamUIData[Master_Vel] = " + flMasterVel + ";\n";
                            // The ratios and master distance are written as JavaScript expressions
                            // that the page evaluates. With initial velocity 2, final velocity 3
                            // and master velocity 4, Start_Ratio is "2 / 4" (0.5) and End_Ratio is
                            // "3 / 4" (0.75). A time of 1.5 gives Master_Distance "1.5 * 4" (6). A
                            // master velocity of 0 makes the ratios divide by zero in JavaScript.
                            strRet = strRet + "vSegCamUIData[Start_Ratio] = " + flInitVel + " / " + flMasterVel + ";\n";
                            strRet = strRet + "vSegCamUIData[End_Ratio] = " + flFinalVel + " / " + flMasterVel + ";\n";
                            // The slave distance is the segment's displacement, written as a plain
                            // value.
                            strRet = strRet + "vSegCamUIData[Slave_Distance] = " +
                                                    flDisplacement + ";\n";
                            strRet = strRet + "vSegCamUIData[Master_Distance] = " +
                                                    flTime + " * " + flMasterVel + ";\n";
                            strRet = strRet + "vSegmentData.push(vSegCamUIData);\n";
                            strRet = strRet + "\n";
                        }
                        // The group is handed over in 'New' mode with the same j - 1 selection
                        // index as the velocity emitter.
                        strRet = strRet + "vChildWindowMode = 'New';\n";
                        strRet = strRet + "vCurSelectedIndex = " + (j - 1) + ";\n";
                        strRet = strRet + "setGroupData(vAutoCamUIData, vSegmentData);\n";
                        // convertCamToProfileDomain receives the segment rows after setGroupData
                        // has stored the group.
                        strRet = strRet + "convertCamToProfileDomain(vSegmentData);\n";
                        strRet = strRet + "updateSegmentTable(); \n";
                        // Row header units are refreshed only for automatic cams.
                        strRet = strRet + "updateRowHeaderUnits_AutoCam();; \n";
                        if (!m_bGrpNotRequired)
                            strRet = strRet + "RepaintRows(); \n";
                    }
                    else
                    {
                        // A segment cam holds one segment, so the loop below runs once and emits a
                        // single row.
                        m_objCamSegment = (MotionCamSegment)objGroup.objGroupPointer;
                        iMax = 1;
                        strRet += "vSegmentData = new Array();\n";

                        m_objIndexing = null;
                        m_objSegment = null;
                        m_objLiftCam = null;

                        for (k = 0; k < iMax; k++)
                        {
                            string strCamSegTemp = "", strCamTemp = "";

                            strCamSegTemp = "LINEAR_CURVE";

                            strCamTemp = "";
                            strCamTemp = m_objCamSegment.getParameter("NAME").StringValue;
                            // The row's fields are written into vCamUIData, which this script does
                            // not create, and then pushed as the group's only segment.
                            strRet = strRet + "vCamUIData[ShortCutTypeSelected] = " + m_objCamSegment.getValue("SHORTCUT_TYPE") + ";\n";
                            strRet = strRet + "vCamUIData[CamProfileName] = '" + escapeScriptString(strCamTemp) + "';\n";
                            strRet = strRet + "vCamUIData[Start_Ratio] = " + m_objCamSegment.getSIValue("START_RATIO") + ";\n";
                            strRet = strRet + "vCamUIData[End_Ratio] = " + m_objCamSegment.getSIValue("END_RATIO") + ";\n";
                            strRet = strRet + "vCamUIData[Master_Distance] = " + m_objCamSegment.getSIValue("MASTER_DISTANCE") + ";\n";
                            strRet = strRet + "vCamUIData[Slave_Distance] = " + m_objCamSegment.getSIValue("SLAVE_DISTANCE") + ";\n";
                            strRet = strRet + "vCamUIData[Master_Vel] = " + m_objCamSegment.getSIValue("MASTER_VELOCITY") + ";\n";
                            strRet = strRet + "vCamUIData[Cam_Profile_Type] = 'Segment_Cam';\n";

                            // Start_Index and End_Index use the group position i, not the running
                            // row counter.
                            strRet = strRet + "vCamUIData[Start_Index] = " + i + ";";
                            strRet = strRet + "vCamUIData[End_Index] = " + i + ";";

                            // Segment cams are always written as linear-curve, linear-segment
                            // groups.
                            strCamSegTemp = "LINEAR_SEGMENT";
                            strRet = strRet + "vCamUIData[Curve_ID] = LINEAR_CURVE;\n";
                            strRet = strRet + "vCamUIData[Group_ID] = " + strCamSegTemp + ";\n";
                            strRet = strRet + "vSegmentData.push(vCamUIData);\n";

                            strRet = strRet + "vChildWindowMode = 'New';\n";
                            strRet = strRet + "vCurSelectedIndex = " + (j - 1) + ";\n";
                            strRet = strRet + "setGroupData(vCamUIData, vSegmentData);\n";
                            strRet = strRet + "convertCamToProfileDomain(vSegmentData);\n";
                            strRet = strRet + "updateSegmentTable(); \n";

                            // As in the velocity emitter, RepaintRows runs per group only when
                            // groups are required.
                            if (!m_bGrpNotRequired)
                                strRet = strRet + "RepaintRows(); \n";

                            ++iInternalGroup;
                        }
                    }

                }

                // GraphOptions is written once, after all cam groups, as an escaped single-quoted
                // string.
                strRet = strRet + "var GraphOptions = '" + escapeScriptString(m_objGroupCollection.GraphDisplayOption) + "';\n";

            }
            catch (Exception exception)
            {
                // The exception text becomes part of the emitted script, placed just before the
                // closing tag.
                strRet += exception.Message;
            }

            strRet += "</SCRIPT>";

            return strRet;

        }

        /// <summary>
        /// Makes a value safe to place inside a quoted JavaScript literal within an HTML script
        /// block. A null value returns an empty string. The output has the same length as the input
        /// when no characters need escaping, and six characters for each escaped one.
        /// </summary>
        private static string escapeScriptString(string strValue)
        {
            if (strValue == null)
                return "";
            System.Text.StringBuilder sb = new System.Text.StringBuilder(strValue.Length);
            foreach (char c in strValue)
            {
                if (c == '\\' || c == '\'' || c == '"' || c == '<' || c == '>' || c == '&' ||
                    c < ' ' || c == '\u2028' || c == '\u2029')
                    sb.Append("\\u").Append(((int)c).ToString("x4"));
                else
                    sb.Append(c);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Copies the tab bar template unchanged. The same template is used for velocity and cam
        /// pages.
        /// </summary>
        public override void generateTabBar()
        {
            smf = new SMFileReader(PresentationPath +
                    "\\SystemSizing\\template\\MultiSegmentMotionTabBar.htm");

            out_Renamed.println(smf.FileString);

        }
        /// <summary>
        /// The page's onBodyLoad function runs when the body has loaded.
        /// </summary>
        public override void generateBodyTag()
        {
            out_Renamed.println("<body bgcolor='#FFFFFF' topmargin=0 leftmargin=0 onLoad='onBodyLoad()'>");
        }

        /// <summary>
        /// Writes two script files under SystemSizing\js. ProfileUnits.js holds the profile type,
        /// the unit info objects and the unit IDs for velocity-profile fields; ProfileUnits_Cam.js
        /// holds the cam unit IDs. The pages include both through generateBody. Both files are
        /// opened before any writing and closed at the end. With m_objPref null, only the three
        /// time-unit lines are written, each with value 0.
        /// </summary>
        public virtual void generateProfileUnit()
        {
            string szfileName = "", szfileName2 = "";
            //For creation of Output ProfileUnits.js file.
            CmpFileOutputWriter fileOut = null, fileOut2 = null;
            szfileName = PresentationPath + "\\SystemSizing\\js\\ProfileUnits.js";
            fileOut = new CmpFileOutputWriter(szfileName);
            this.OutputWriter = fileOut;

            szfileName2 = PresentationPath + "\\SystemSizing\\js\\ProfileUnits_Cam.js";
            fileOut2 = new CmpFileOutputWriter(szfileName2);
            this.OutputWriter = fileOut2;

            //Open the Outputfile.
            fileOut.openFile();

            //Open the Cam Output file
            fileOut2.openFile();

            string strVelUnit = "", strAccelUnit = "", strDistUnit = "";
            string strTimeUnit = "", strLoadUnit = "", strThrustUnit = "";
            string strProfileType = "";
            int iIniVelID = 0, iFinVelID = 0, iAccelID = 0, iDistID = 0,
                iTimeID = 0, iMassID = 0, iForceID = 0;
            int iDwellTimeID = 0, iAccelTimeID = 0, iDecelTimeID = 0;


            if (m_objPref != null)
            {

                // vProfileType is written as a quoted string so the page can branch on it.
                strProfileType = m_objPref.getParameter("APPLICATION_TYPE").StringValue;
                fileOut.println("var vProfileType = '" + strProfileType + "'");


                // "LINEAR" selects linear velocity, acceleration, distance, load and thrust units.
                // Any other value selects angular velocity, angular acceleration, angular
                // distance, inertia and torque units.
                if (strProfileType.Equals("LINEAR"))
                {
                    strVelUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.VELOCITY);
                    strAccelUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.ACCELERATION);
                    strTimeUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.TIME);
                    strDistUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.LINEAR_DISTANCE);
                    strLoadUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.LOAD);
                    strThrustUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.THRUST);
                }
                else
                {
                    strVelUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.ANGULAVELOCITY);
                    strAccelUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.ANGULARACCELERATION);
                    strTimeUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.TIME);
                    strDistUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.ANGULAR_DISTANCE);
                    strLoadUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.INERTIA);
                    strThrustUnit = getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.TORQUE);

                }
                fileOut.println("VelocityUnitData = new UnitInfo(" + strVelUnit + ");");
                fileOut.println("AccDecUnitData    = new UnitInfo(" + strAccelUnit + ");");
                fileOut.println("DistanceUnitData   = new UnitInfo(" + strDistUnit + ");");
                fileOut.println("TotalTimeUnitData     = new UnitInfo(" + strTimeUnit + ");");
                fileOut.println("LoadUnitData     = new UnitInfo(" + strLoadUnit + ");");
                fileOut.println("ThrustUnitData    = new UnitInfo(" + strThrustUnit + ");");

                //If profile is linear then electronic gearing will be also linear....
                fileOut.println(@"// Linear units for handling Master units, as they are supposed to be linear ");
                // The master axis units are always linear, whatever the profile type, per the
                // comment above.
                fileOut.println("LinearVelocityUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.VELOCITY) + ");");
                fileOut.println("LinearDistanceUnitData   = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.LINEAR_DISTANCE) + ");");

                // The ratio unit follows the profile type. If the type is neither value, no
                // RatioUnitData line is written.
                if (strProfileType.Equals("ROTARY"))
                    fileOut.println("RatioUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.ANGULAR_DISTANCE_RATIO) + ");");
                else if (strProfileType.Equals("LINEAR"))
                    fileOut.println("RatioUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, COMRPO_UNITS_CONSTANTS.LINEAR_DISTANCE_RATIO) + ");");

                // Unit IDs come from one of three sources: the first loaded group, catalogue
                // defaults, or the values setUnit parsed when no file is available.
                if (bFileAvailable)
                {
                    LinearLoadParameter objLoad = null;
                    RotaryLoadParameter objRotLoad = null;
                    LinearSegment objSegLinear = null;
                    RotarySegment objSegRotary = null;

                    // The loaded profile supplies units only when the collection has at least one
                    // group and bReadFromINI is false. Only the first group is inspected.
                    if (m_objGroupCollection != null && m_objGroupCollection.GroupCount > 0
                        && !bReadFromINI)
                    {
                        MotionGroup objTemp = m_objGroupCollection.getGroup(1);

                        // When the first group is an automatic cam, the cam's own unit IDs fill
                        // the master velocity and three distance IDs. t_DistUnitID follows the
                        // total slave distance, the other velocity-profile IDs are set to 1, and
                        // slaveDistID_unit and mastDistID_unit keep their earlier values.
                        if (objTemp.vClassName.Equals("quavavia.motionProfile.AutomaticCam"))
                        {
                            AutomaticCam objAutoCamTemp = (AutomaticCam)objTemp.objGroupPointer;
                            mastVelID_unit = objAutoCamTemp.getUnitID("MASTER_VELOCITY");
                            totSlaveDistID_unit = iDistID = objAutoCamTemp.getUnitID("TOT_SLAVE_DISTANCE");
                            camMastDistID_unit = objAutoCamTemp.getUnitID("CAM_MASTER_DISTANCE");
                            cycleMastDistID_unit = objAutoCamTemp.getUnitID("CYCLE_MASTER_DISTANCE");

                            iIniVelID = iFinVelID = iAccelID = 1;
                            iTimeID = iMassID = iForceID = 1;
                        }
                        else if (objTemp.vClassName.Equals("quavavia.motionProfile.MotionCamSegment"))
                        {
                            // When the first group is a segment cam, its master velocity, slave
                            // distance and master distance IDs are used. t_DistUnitID follows the
                            // slave distance, and the other velocity-profile IDs are set to 1.
                            MotionCamSegment objTempCam = (MotionCamSegment)objTemp.objGroupPointer;
                            mastVelID_unit = objTempCam.getUnitID("MASTER_VELOCITY");
                            slaveDistID_unit = iDistID = objTempCam.getUnitID("SLAVE_DISTANCE");
                            mastDistID_unit = objTempCam.getUnitID("MASTER_DISTANCE");

                            iIniVelID = iFinVelID = iAccelID = 1;
                            iTimeID = iMassID = iForceID = 1;
                        }
                        //Evaluate the Cam View Unit now...
                        else if (strProfileType.Equals("LINEAR"))
                        {
                            // For a velocity group, the collection's first segment supplies the
                            // IDs. Master velocity follows the initial velocity, and all six cam
                            // distance IDs share the displacement unit.
                            objSegLinear = (LinearSegment)m_objGroupCollection.getSegment(1);
                            if (objSegLinear != null)
                            {
                                iIniVelID = mastVelID_unit = objSegLinear.getUnitID("INITIAL_VELOCITY");
                                iFinVelID = objSegLinear.getUnitID("FINAL_VELOCITY");
                                iAccelID = objSegLinear.getUnitID("ACCELERATION");
                                iDistID = totSlaveDistID_unit = slaveDistID_unit = mastDistID_unit = cycleMastDistID_unit =
                                camMastDistID_unit = objSegLinear.getUnitID("DISPLACEMENT");
                                iTimeID = objSegLinear.getUnitID("TIME");
                                //Also update the Load and Thrust Unit ....
                                objLoad = (LinearLoadParameter)objSegLinear.Load;
                                // Load and force IDs come from the segment's load. A segment
                                // without a load falls back to 1 for both.
                                if (objLoad != null)
                                {
                                    iMassID = objLoad.LoadUnit;
                                    iForceID = objLoad.ThrustUnit;
                                }
                                else
                                {
                                    iMassID = 1;
                                    iForceID = 1;
                                }

                            }
                            else
                            {
                                //Master Profile is already loaded...
                                iForceID = iMassID = iTimeID = iDistID = iAccelID = iFinVelID = iIniVelID =
                                    cycleMastDistID_unit = camMastDistID_unit = totSlaveDistID_unit = slaveDistID_unit = mastDistID_unit =
                                    mastVelID_unit = 1;
                            }
                        }
                        else if (strProfileType.Equals("ROTARY"))
                        {
                            // Same as the linear case, but reads the rotary segment and takes the
                            // inertia and torque units from its load.
                            objSegRotary = (RotarySegment)m_objGroupCollection.getSegment(1);
                            if (objSegRotary != null)
                            {
                                iIniVelID = mastVelID_unit = objSegRotary.getUnitID("INITIAL_VELOCITY");
                                iFinVelID = objSegRotary.getUnitID("FINAL_VELOCITY");
                                iAccelID = objSegRotary.getUnitID("ACCELERATION");
                                iDistID = totSlaveDistID_unit = slaveDistID_unit = mastDistID_unit = cycleMastDistID_unit =
                                camMastDistID_unit = objSegRotary.getUnitID("DISPLACEMENT");
                                iTimeID = objSegRotary.getUnitID("TIME");
                                //Also update the Load and Thrust Unit ....
                                objRotLoad = (RotaryLoadParameter)objSegRotary.Load;
                                if (objRotLoad != null)
                                {
                                    iMassID = objRotLoad.InertiaUnit;
                                    iForceID = objRotLoad.TorqueUnit;
                                }
                                else
                                {
                                    iMassID = 1;
                                    iForceID = 1;
                                }
                            }
                            else
                            {
                                //Master Profile is already loaded...                                
                                iForceID = iMassID = iTimeID = iDistID = iAccelID = iFinVelID = iIniVelID =
                                    cycleMastDistID_unit = camMastDistID_unit = totSlaveDistID_unit = mastVelID_unit =
                                    slaveDistID_unit = mastDistID_unit = 1;
                            }
                        }
                    }
                    else
                    {
                        if (strProfileType.Equals("LINEAR"))
                        {
                            // Catalogue defaults: each quantity is first loaded with loadData,
                            // then its default unit item is looked up and its UnitID taken. Final
                            // and initial velocity share one ID.
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.VELOCITY);
                            iFinVelID = iIniVelID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.VELOCITY),
                                                                COMRPO_UNITS_CONSTANTS.VELOCITY).UnitID;

                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.ACCELERATION);
                            iAccelID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.ACCELERATION),
                                                                COMRPO_UNITS_CONSTANTS.ACCELERATION).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.LINEAR_DISTANCE);
                            // Slave and total slave distance share the default distance unit of
                            // the profile type.
                            iDistID = slaveDistID_unit = totSlaveDistID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.LINEAR_DISTANCE),
                                                                                            COMRPO_UNITS_CONSTANTS.LINEAR_DISTANCE).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.TIME);
                            iTimeID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.TIME),
                                                                COMRPO_UNITS_CONSTANTS.TIME).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.LOAD);
                            iMassID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.LOAD),
                                                                COMRPO_UNITS_CONSTANTS.LOAD).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.THRUST);
                            iForceID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.THRUST),
                                                                COMRPO_UNITS_CONSTANTS.THRUST).UnitID;
                        }
                        else
                        {
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.ANGULAVELOCITY);
                            iFinVelID = iIniVelID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.ANGULAVELOCITY),
                                                                COMRPO_UNITS_CONSTANTS.ANGULAVELOCITY).UnitID;

                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.ANGULARACCELERATION);
                            iAccelID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.ANGULARACCELERATION),
                                                                COMRPO_UNITS_CONSTANTS.ANGULARACCELERATION).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.ANGULAR_DISTANCE);
                            iDistID = slaveDistID_unit = totSlaveDistID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.ANGULAR_DISTANCE),
                                                                                            COMRPO_UNITS_CONSTANTS.ANGULAR_DISTANCE).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.TIME);
                            iTimeID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.TIME),
                                                                COMRPO_UNITS_CONSTANTS.TIME).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.INERTIA);
                            iMassID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.INERTIA),
                                                                COMRPO_UNITS_CONSTANTS.INERTIA).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.TORQUE);
                            iForceID = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.TORQUE),
                                                                COMRPO_UNITS_CONSTANTS.TORQUE).UnitID;
                        }

                        //Get the distance for the cam profile with getting the master velocity unit
                        m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.LINEAR_DISTANCE);
                        // The master-side distance and velocity defaults always use the linear
                        // quantities, even for rotary profiles.
                        cycleMastDistID_unit = camMastDistID_unit = mastDistID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.LINEAR_DISTANCE),
                                                                        COMRPO_UNITS_CONSTANTS.LINEAR_DISTANCE).UnitID;
                        m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.VELOCITY);
                        mastVelID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.VELOCITY),
                                                            COMRPO_UNITS_CONSTANTS.VELOCITY).UnitID;
                    }

                    // These lines give the page the unit IDs for the velocity-profile fields.
                    fileOut.println("t_IVelUnitID = " + iIniVelID);
                    fileOut.println("t_FVelUnitID = " + iFinVelID);
                    fileOut.println("t_AccelUnitID = " + iAccelID);
                    fileOut.println("t_DistUnitID = " + iDistID);
                    fileOut.println("t_TimeUnitID = " + iTimeID);
                    fileOut.println("t_IMassUnitID = " + iMassID);
                    fileOut.println("t_ForceUnitID = " + iForceID);

                    // The cam file receives the master and slave IDs chosen above.
                    fileOut2.println("t_MasterDistance = " + mastDistID_unit);
                    fileOut2.println("t_SlaveDistance = " + slaveDistID_unit);
                    fileOut2.println("t_MasterVelocity = " + mastVelID_unit);
                    fileOut2.println("t_TotSlaveDistance  = " + totSlaveDistID_unit);
                    fileOut2.println("t_CamMasterDistance = " + camMastDistID_unit);
                    fileOut2.println("t_CycleMasterDistance = " + cycleMastDistID_unit);
                }
                else if (!bFileAvailable)
                {
                    //New Case where no profile is available, but a template came up dynamically..
                    if (TemplatePage == (int)TemplateAttr.ALL_PRODUCTS)
                    {
                        // With no file and the velocity template, the IDs parsed by setUnit are
                        // written. The cam file reuses the distance ID for all five distances and
                        // the initial velocity ID for the master velocity.
                        fileOut.println("t_IVelUnitID = " + iniVelID_unit);
                        fileOut.println("t_FVelUnitID = " + finVelID_unit);
                        fileOut.println("t_AccelUnitID = " + accelID_unit);
                        fileOut.println("t_DistUnitID = " + distID_unit);
                        fileOut.println("t_TimeUnitID = " + timeID_unit);
                        fileOut.println("t_IMassUnitID = " + massID_unit);
                        fileOut.println("t_ForceUnitID = " + forceID_unit);

                        fileOut2.println("t_MasterDistance = " + distID_unit);
                        fileOut2.println("t_SlaveDistance = " + distID_unit);
                        fileOut2.println("t_MasterVelocity = " + iniVelID_unit);
                        fileOut2.println("t_TotSlaveDistance  = " + distID_unit);
                        fileOut2.println("t_CamMasterDistance = " + distID_unit);
                        fileOut2.println("t_CycleMasterDistance = " + distID_unit);
                    }
                    else if (TemplatePage == (int)TemplateAttr.CURRENT_PROD_SERIES)
                    {
                        // With no file and the cam template, both velocities follow the master
                        // velocity unit. Acceleration, time, load and force are reset to catalogue
                        // defaults, replacing any values setUnit parsed.
                        fileOut.println("t_IVelUnitID = " + mastVelID_unit);
                        fileOut.println("t_FVelUnitID = " + mastVelID_unit);

                        if (strProfileType.Equals("LINEAR"))
                        {
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.ACCELERATION);
                            accelID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.ACCELERATION),
                                                                COMRPO_UNITS_CONSTANTS.ACCELERATION).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.TIME);
                            timeID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.TIME),
                                                                COMRPO_UNITS_CONSTANTS.TIME).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.LOAD);
                            massID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.LOAD),
                                                                COMRPO_UNITS_CONSTANTS.LOAD).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.THRUST);
                            forceID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.THRUST),
                                                                COMRPO_UNITS_CONSTANTS.THRUST).UnitID;

                        }
                        else if (strProfileType.Equals("ROTARY"))
                        {
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.ANGULARACCELERATION);
                            accelID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.ANGULARACCELERATION),
                                                                COMRPO_UNITS_CONSTANTS.ANGULARACCELERATION).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.TIME);
                            timeID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.TIME),
                                                                COMRPO_UNITS_CONSTANTS.TIME).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.INERTIA);
                            massID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.INERTIA),
                                                                COMRPO_UNITS_CONSTANTS.INERTIA).UnitID;
                            m_objUnitEntity.loadData(COMRPO_UNITS_CONSTANTS.TORQUE);
                            forceID_unit = m_objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID(COMRPO_UNITS_CONSTANTS.TORQUE),
                                                                COMRPO_UNITS_CONSTANTS.TORQUE).UnitID;
                        }
                        fileOut.println("t_AccelUnitID = " + accelID_unit);
                        // The distance field follows the slave distance unit in this branch.
                        fileOut.println("t_DistUnitID = " + slaveDistID_unit);
                        fileOut.println("t_TimeUnitID = " + timeID_unit);
                        fileOut.println("t_IMassUnitID = " + massID_unit);
                        fileOut.println("t_ForceUnitID = " + forceID_unit);

                        fileOut2.println("t_MasterDistance = " + mastDistID_unit);
                        fileOut2.println("t_SlaveDistance = " + slaveDistID_unit);
                        fileOut2.println("t_MasterVelocity = " + mastVelID_unit);
                        fileOut2.println("t_TotSlaveDistance  = " + totSlaveDistID_unit);
                        fileOut2.println("t_CamMasterDistance = " + camMastDistID_unit);
                        fileOut2.println("t_CycleMasterDistance = " + cycleMastDistID_unit);
                    }
                }

                
                // Dwell, acceleration and deceleration time units come from setUnit's "Index"
                // input, or stay 1 when none was given.
                iDwellTimeID = dwellTimeID_unit;
                iAccelTimeID = accelTimeID_unit;
                iDecelTimeID = decelTimeID_unit;

            }

            // These three lines are written even when m_objPref is null, in which case each value
            // is 0.
            fileOut.println("t_DwellTimeUnitID = " + iDwellTimeID);
            fileOut.println("t_AccelTimeUnitID = " + iAccelTimeID);
            fileOut.println("t_DecelTimeUnitID = " + iDecelTimeID);


            // Both files are closed only here. An exception above leaves them open.
            fileOut.closeFile();
            fileOut2.closeFile();
        }

        /// <summary>
        /// Writes the includes for the edit-combo helpers and for the two unit files from
        /// generateProfileUnit, then the body template and the group replay script. Product-set
        /// loads always use the Template_ProdSet body with the velocity scripts. Otherwise the
        /// template page selects the velocity or cam body, client script and emitter. The emitters
        /// are called with false, so rows are repainted after each group.
        /// </summary>
        public override void generateBody()
        {
            out_Renamed.println("<SCRIPT LANGUAGE=JavaScript SRC='js/CreateEditComboObject.js'></SCRIPT>");
            out_Renamed.println("<SCRIPT LANGUAGE=JavaScript SRC='js/EditComboFunctions.js'></SCRIPT>");
            out_Renamed.println("<SCRIPT LANGUAGE=JavaScript SRC='js/ProfileUnits.js'></SCRIPT>");
            out_Renamed.println("<SCRIPT LANGUAGE=JavaScript SRC='js/ProfileUnits_Cam.js'></SCRIPT>");

            string szTempPath = "";
            if (getAppLoadType() == NordaZaTemplate.PRODUCTSETLOAD)
            {
                szTempPath = PresentationPath + "\\SystemSizing\\Template_ProdSet\\";
                smf = new SMFileReader(szTempPath + "MultiSegmentMotion.htm");
                out_Renamed.println(smf.FileString);

                out_Renamed.println("<script language='JavaScript' src='js/MotionProfile.js'></script>");
                out_Renamed.println("<script language='JavaScript' src='js/GroupWebCDIntf.js'></script>");
                // The replay script comes after the client scripts it calls, such as setGroupData
                // and updateSegmentTable.
                out_Renamed.println(generateGroupParameter(false));
            }
            else 
            {
                if (this.TemplatePage == (int)TemplateAttr.ALL_PRODUCTS)
                {
                    smf = new SMFileReader(PresentationPath +
                        "\\SystemSizing\\template\\MultiSegmentMotion.htm");

                    out_Renamed.println(smf.FileString);

                    out_Renamed.println("<script language='JavaScript' src='js/MotionProfile.js'></script>");
                    out_Renamed.println("<script language='JavaScript' src='js/GroupWebCDIntf.js'></script>");
                    out_Renamed.println(generateGroupParameter(false));
                }
                else if (this.TemplatePage == (int)TemplateAttr.CURRENT_PROD_SERIES)
                {
                    smf = new SMFileReader(PresentationPath +
                        "\\SystemSizing\\template\\MultiSegmentMotion_Cam.htm");

                    out_Renamed.println(smf.FileString);

                    out_Renamed.println("<script language='JavaScript' src='js/MotionCamProfile.js'></script>");
                    out_Renamed.println("<script language='JavaScript' src='js/GroupWebCDIntf_Cam.js'></script>");
                    out_Renamed.println(generateCamGroupParameter(false));
                }

            }
		}

        public virtual void ReloadBody(bool bVal)
        {
            bRepaintBody = bVal;
        }

        public virtual void ReloadScript(bool bVal)
        {
            bRepaintScript = bVal;
        }
        public override void setPageParam(string Param)
        {
            string strParam = "";
            strParam = strParam + "Hello";
        }
        /// <summary>
        /// Parses the sizing string in three guarded stages: units, then preferences, then the
        /// group profile, which also selects the template attribute. Every stage catches its own
        /// failure, so a bad string still leaves m_objPref and m_objGroupCollection non-null for
        /// the generate methods.
        /// </summary>
        public override void setPageData(string strSizingString)
        {
            m_objUnitEntity = new UnitEntity();
            try
            {
                m_objStringFactory = new SizingStringFactory(strSizingString, "");

                // Units are loaded from entry 1 of the sizing string. A failure here, including in
                // the factory's construction, is ignored.
                m_objUnit = m_objStringFactory.loadUnitsSelection(1);
            }
            catch (Exception )
            {
            }
            try
            {
                // APPLICATION_TYPE is read inside this try, so a preference set that cannot supply
                // it is also replaced by an empty MSPreferences.
                m_objPref = (MSPreferences)m_objStringFactory.loadPreferences(1);
                string strAppType = m_objPref.getParameter("APPLICATION_TYPE").StringValue;
            }
            catch (Exception)
            {
                m_objPref = new MSPreferences();
            }
			try
			{
				// The reducer and load types are copied into inherited fields before the group
				// profile is loaded.
				strTempReducer1 = m_objPref.getParameter("REDUCER1_TYPE").StringValue;
				strTempReducer2 = m_objPref.getParameter("REDUCER2_TYPE").StringValue;
				strTempLoad = m_objPref.getParameter("LOAD_TYPE").StringValue;

                // "VELOCITYPROFILE" or an empty domain type selects the velocity template, and
                // "CAMPROFILE" selects the cam template. Any other value leaves TemplateAttribute
                // unchanged.
                m_objGroupCollection = m_objStringFactory.loadGroupProfile(1);

                if (m_objGroupCollection.ProfileDomainType.Equals("VELOCITYPROFILE") ||
                    m_objGroupCollection.ProfileDomainType.Equals(""))
                    TemplateAttribute = (int)TemplateAttr.ALL_PRODUCTS;
                else
                    if (m_objGroupCollection.ProfileDomainType.Equals("CAMPROFILE"))
                        TemplateAttribute = (int)TemplateAttr.CURRENT_PROD_SERIES;
			}
			catch(Exception aVException) 
			{
                // On any failure in this stage an empty profile replaces the collection and the
                // message goes to the console, so later emitters see no groups rather than null.
                m_objGroupCollection = new AdvancedMotionProfile();
                System.Console.Out.WriteLine(aVException.Message);
			}
            
        }

        public virtual void isFileAvailable(bool bVal)
        {
            bFileAvailable = bVal;
        }

        public virtual void ReadFromIni(bool bVal)
        {
            bReadFromINI = bVal;
        }

        /// <summary>
        /// Parses unit IDs from a string shaped like Kind&lt;&gt;...&lt;TAG&gt;id&lt;TAG&gt;id. The
        /// text before the first "&lt;&gt;" picks the kind: Segment, Index, CamSegment or
        /// AutoCamSegment. Tags must appear in the order each branch expects. An unknown kind
        /// leaves every field unchanged. A missing tag or a non-numeric ID throws.
        /// </summary>
        public virtual void setUnit(string strUnit)
        {
            string strTemp = strUnit;
            string strTempGrp = "", strTempTemplate = "";
            int iIndexVal = 0;

            // Without "<>", IndexOf returns -1 and Substring(0, -1) throws
            // ArgumentOutOfRangeException.
            iIndexVal = strUnit.IndexOf("<>");
            strTempGrp = strUnit.Substring(0, iIndexVal);

            if (strTempGrp.Equals("Segment"))
            {
                strTempTemplate = "<INITIAL_VELOCITY>";

                iIndexVal = strTemp.IndexOf(strTempTemplate);

                // Each ID is the text between the end of one tag and the start of the next. If
                // "<INITIAL_VELOCITY>" (18 characters) starts at 10, the ID starts at 28; with
                // "<FINAL_VELOCITY>" at 29, the length is 1, so a single digit is read.
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<FINAL_VELOCITY>") - (iIndexVal + strTempTemplate.Length));

                iniVelID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<FINAL_VELOCITY>";

                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<ACCELERATION>") - (iIndexVal + strTempTemplate.Length));

                finVelID_unit = int.Parse(strTempGrp);
                strTempTemplate = "<ACCELERATION>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<DISTANCE>") - (iIndexVal + strTempTemplate.Length));

                accelID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<DISTANCE>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<TIME>") - (iIndexVal + strTempTemplate.Length));

                distID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<TIME>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<LOAD>") - (iIndexVal + strTempTemplate.Length));

                timeID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<LOAD>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<THRUST>") - (iIndexVal + strTempTemplate.Length));

                massID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<THRUST>";

                iIndexVal = strTemp.IndexOf(strTempTemplate);
                // The last tag's ID runs to the end of the string, so any trailing text reaches
                // int.Parse.
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length);

                forceID_unit = int.Parse(strTempGrp);




            }
            else if (strTempGrp.Equals("Index"))
            {
                // The Index kind expects DISTANCE, TIME, DWELL_TIME, ACCEL_TIME, DECEL_TIME,
                // ACCELERATION, DECELERATION and MAX_VELOCITY, in that order.
                strTempTemplate = "<DISTANCE>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<TIME>") - (iIndexVal + strTempTemplate.Length));

                distID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<TIME>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<DWELL_TIME>") - (iIndexVal + strTempTemplate.Length));

                timeID_unit = int.Parse(strTempGrp);


                strTempTemplate = "<DWELL_TIME>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<ACCEL_TIME>") - (iIndexVal + strTempTemplate.Length));

                // The dwell and ramp time IDs are set only here, and generateProfileUnit writes
                // them out as t_DwellTimeUnitID and its neighbours.
                dwellTimeID_unit = int.Parse(strTempGrp);


                strTempTemplate = "<ACCEL_TIME>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<DECEL_TIME>") - (iIndexVal + strTempTemplate.Length));
                accelTimeID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<DECEL_TIME>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<ACCELERATION>") - (iIndexVal + strTempTemplate.Length));

                decelTimeID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<ACCELERATION>";

                iIndexVal = strTemp.IndexOf(strTempTemplate);

                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<DECELERATION>") - (iIndexVal + strTempTemplate.Length));

                accelID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<DECELERATION>";

                iIndexVal = strTemp.IndexOf(strTempTemplate);

                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<MAX_VELOCITY>") - (iIndexVal + strTempTemplate.Length));

                accelID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<MAX_VELOCITY>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length);

                // The maximum velocity ID sets both the initial and final velocity IDs.
                iniVelID_unit =
                finVelID_unit = int.Parse(strTempGrp);


            }
            else if (strTempGrp.Equals("CamSegment"))
            {
                // CamSegment expects MASTER_VELOCITY, SLAVE_DISTANCE and MASTER_DISTANCE, in that
                // order. For example,
                // "CamSegment<><MASTER_VELOCITY>2<SLAVE_DISTANCE>5<MASTER_DISTANCE>7" gives 2, 5
                // and 7.
                strTempTemplate = "<MASTER_VELOCITY>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<SLAVE_DISTANCE>") - (iIndexVal + strTempTemplate.Length));

                mastVelID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<SLAVE_DISTANCE>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<MASTER_DISTANCE>") - (iIndexVal + strTempTemplate.Length));

                slaveDistID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<MASTER_DISTANCE>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length);

                mastDistID_unit = int.Parse(strTempGrp);

            }
            else if (strTempGrp.Equals("AutoCamSegment"))
            {
                // AutoCamSegment expects MASTER_VELOCITY, TOT_SLAVE_DISTANCE, CAM_MASTER_DISTANCE
                // and CYCLE_MASTER_DISTANCE, in that order.
                strTempTemplate = "<MASTER_VELOCITY>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<TOT_SLAVE_DISTANCE>") - (iIndexVal + strTempTemplate.Length));
                mastVelID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<TOT_SLAVE_DISTANCE>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<CAM_MASTER_DISTANCE>") - (iIndexVal + strTempTemplate.Length));
                totSlaveDistID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<CAM_MASTER_DISTANCE>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length, strTemp.IndexOf("<CYCLE_MASTER_DISTANCE>") - (iIndexVal + strTempTemplate.Length));
                camMastDistID_unit = int.Parse(strTempGrp);

                strTempTemplate = "<CYCLE_MASTER_DISTANCE>";
                iIndexVal = strTemp.IndexOf(strTempTemplate);
                strTempGrp = strTemp.Substring(iIndexVal + strTempTemplate.Length);
                cycleMastDistID_unit = int.Parse(strTempGrp);
            }
            //Unit not found probably group is not available..
        }

        /// <summary>
        /// Drops the loaded preferences, parser and cam and segment references. The group
        /// collection, the unit selection and the unit catalogue are kept.
        /// </summary>
        public override void uninitializePage()
        {
            m_objPref = null;

            m_objIndexing = null;
            m_objSegment = null;
            m_objStringFactory = null;
            m_objLiftCam = null;
            m_objAutoCam = null;
            m_objCamSegment = null;
        }

        /// <summary>
        /// Runs the page once outside COM, with the single-threaded apartment that COM components
        /// usually expect. It follows the call order initializePage, setPageData, the inherited
        /// generateHTML, then uninitializePage.
        /// </summary>
        [STAThread]
        public static void Main(string[] args)
        {
            ProfilePage mProfile = new ProfilePage();

            string data = "";
            // A sample sizing string holding one preference set with APPLICATION_TYPE ROTARY.
            data = "CmpSizeSelectorParameters=DATA0='sellaro.sizing.MSPreferences<>APPLICATION_NAME=1~Harp.siz~0~0~0~true<>VOLTAGE=1~230~0~0~0~true<>MOTOR_TYPE=1~SERVO~0~0~0~true<>REDUCER1_TYPE=1~NONE~0~0~0~true<>REDUCER2_TYPE=1~NONE~0~0~0~true<>REDUCER3_TYPE=1~NONE~0~0~0~true<>LOAD_TYPE=1~LEADSCREW~0~0~0~true<>PROFILE_TYPE=1~INDEXING~0~0~0~true<>APPLICATION_TYPE=1~ROTARY~0~0~0~true<>SHOW_IN_APPLICATION=1~HIDE~0~0~0~true<>SELECTION_TYPE=1~DATABASE~0~0~0~true<>MOTOR_FILTER=1~ALL~0~0~0~true<>DRIVE_FILTER=1~ALL~0~0~0~true<>UNITSYSTEM=1~ENGLISH~0~0~0~true<>PEAK_TORQUE=1~0.0~0~0~0~true<>CONT_TORQUE=1~0.0~0~0~0~true<>SPEED=1~0.0~0~0~0~true<>RATIO=1~0.0~0~0~0~true<>'#$@#!!#";

            mProfile.initializePage();

            // setPageData runs after initializePage, so a loaded collection's domain type can
            // replace the default template chosen there.
            mProfile.setPageData(data);

            mProfile.generateHTML();

            mProfile.uninitializePage();
        }

    }
}
