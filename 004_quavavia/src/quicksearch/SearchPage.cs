/*
 * Writes the quick-search page's JavaScript file, which fills the form's combos and checkboxes
 * from database tables and then restores the saved search values. setPageData must run before
 * generateHTML. It parses the sizing string into a SearchCriteria and reads the default unit IDs;
 * on any error it leaves the criteria null, and generateHTML then writes nothing. generateHTML
 * writes the option lists first through generateComboFillScript and its helpers, then the
 * performance values, units, tolerances, selections and brake choice. Every saved string goes
 * through escapeScriptString before it enters a quoted script literal.
 */
using System;
using System.Runtime.InteropServices;
using System.Data.OleDb;
using System.Text;

using sellaro;
using sellaro.exception;
using sellaro.units;
using sellaro.webcd;
using sellaro.sizing;
using sellaro.dal;

using quavavia.sizing;
using quavavia.velsavan;

namespace quavavia.quicksearch
{
    [ComVisible(true)]
    [ProgId("Sizing_Engine_2.SearchPage")]
    public class SearchPage : NordaZaTemplate
    {
        #region	Data Members

        private sellaro.units.UnitSelection m_objDefaultUnit;

        /// <summary>
        /// Starts as an empty SearchCriteria. setPageData sets it to null on failure, which makes
        /// generateHTML do nothing.
        /// </summary>
        private SearchCriteria objSearchCriteria = new SearchCriteria();

        /// <summary>
        /// Writer shared by generateHTML and every script helper; it is also assigned to
        /// OutputWriter.
        /// </summary>
        internal CmpFileOutputWriter out1 = null;
        /// <summary>
        /// Set by initializePage so the next generateHTML writes default unit IDs instead of the
        /// saved ones. It is cleared only after the file closes without error.
        /// </summary>
        private bool m_bSetDefaultUnits = false;
        /// <summary>
        /// Default unit IDs for torque, angular velocity and inertia, read in setPageData.
        /// </summary>
        int m_iTorqueID;
        int m_iAngVel;
        int m_iInertia;
        #endregion	Data Members

        #region	Constructors

        public SearchPage()
        {
        }

        #endregion	Constructors

        #region Quick Search Dialog Data Members Setting Method

        public override string getOutputFileName()
        {
            // generateHTML builds its own output path from PresentationPath and does not read this
            // value.
            return "nothing";
        }

        public override void initializePage()
        {
            m_bSetDefaultUnits = true;
        }

        public override void uninitializePage()
        {

        }

        public override void setPageData(string QuickSearchPageSizingString)
        {
            SizingStringFactory objSizingStringFactory = new SizingStringFactory(QuickSearchPageSizingString, "");

            try
            {
                // A failed load, or a cast to SearchCriteria that does not fit, lands in the catch
                // below.
                objSearchCriteria = (SearchCriteria)objSizingStringFactory.loadPreferences(1);

                m_objDefaultUnit = objSizingStringFactory.loadUnitsSelection(1);
                // These IDs come from UnitSelection's static defaults, not from m_objDefaultUnit.
                m_iTorqueID = UnitSelection.getDefaultUnitID((int)ValueType.TORQUE_UNIT_ID);
                m_iAngVel = UnitSelection.getDefaultUnitID((int)ValueType.ANGULAR_VELOCITY_UNIT_ID);
                m_iInertia = UnitSelection.getDefaultUnitID((int)ValueType.INERTIA_UNIT_ID);
            }
            catch (Exception)
            {
                // Any failure discards the criteria, so generateHTML writes no file.
                objSearchCriteria = null;
            }
        }

        #endregion Quick Search Dialog Data Members Setting Method

        #region Member functions

        public override void generateHTML()
        {
            string fileName;
            if (objSearchCriteria != null)
            {
                fileName = PresentationPath + "\\SystemSizing\\js\\QuickSearchPage.js";

                out1 = new CmpFileOutputWriter(fileName);
                OutputWriter = out1;

                try
                {
                    out1.openFile();

                    // The option lists are written first so the later setComboByVal calls in the
                    // same script find their options.
                    generateComboFillScript();

                    out1.println("/********* Script To Fill Performance Parameters  *********/  \n");
                    out1.println("//Parameters \n");
                    // Float values are concatenated as bare numeric literals, unlike the quoted
                    // and escaped strings further down.
                    out1.println("PeakTorque.SetEditValue(" + objSearchCriteria.getFloatValue("PEAK_TORQUE") + "); \n");
                    out1.println("PeakTorqueSpeed.SetEditValue(" + objSearchCriteria.getFloatValue("PEAK_TORQUE_SPEED") + "); \n");
                    out1.println("ContTorque.SetEditValue(" + objSearchCriteria.getFloatValue("CONT_TORQUE") + "); \n");
                    out1.println("ContTorqueSpeed.SetEditValue(" + objSearchCriteria.getFloatValue("CONT_TORQUE_SPEED") + "); \n");
                    out1.println("MaxSpeed.SetEditValue(" + objSearchCriteria.getFloatValue("MAX_SPEED") + "); \n");
                    out1.println("RotorInertia.SetEditValue(" + objSearchCriteria.getFloatValue("ROTOR_INERTIA") + "); \n");

                    out1.println("//Units \n");
                    if (m_bSetDefaultUnits)
                    {
                        out1.println("PeakTorque.SetCurrentUnitIndex(" + (m_iTorqueID) + "); \n");
                        out1.println("PeakTorqueSpeed.SetCurrentUnitIndex(" + (m_iAngVel) + "); \n");
                        out1.println("ContTorque.SetCurrentUnitIndex(" + (m_iTorqueID) + "); \n");
                        out1.println("ContTorqueSpeed.SetCurrentUnitIndex(" + (m_iAngVel) + "); \n");
                        out1.println("MaxSpeed.SetCurrentUnitIndex(" + (m_iAngVel) + "); \n");
                        out1.println("RotorInertia.SetCurrentUnitIndex(" + (m_iInertia) + "); \n");
                    }
                    else
                    {
                        out1.println("PeakTorque.SetCurrentUnitIndex(" + (objSearchCriteria.getCurrentUnitID("PEAK_TORQUE")) + "); \n");
                        out1.println("PeakTorqueSpeed.SetCurrentUnitIndex(" + (objSearchCriteria.getCurrentUnitID("PEAK_TORQUE_SPEED")) + "); \n");
                        out1.println("ContTorque.SetCurrentUnitIndex(" + (objSearchCriteria.getCurrentUnitID("CONT_TORQUE")) + "); \n");
                        out1.println("ContTorqueSpeed.SetCurrentUnitIndex(" + (objSearchCriteria.getCurrentUnitID("CONT_TORQUE_SPEED")) + "); \n");
                        out1.println("MaxSpeed.SetCurrentUnitIndex(" + (objSearchCriteria.getCurrentUnitID("MAX_SPEED")) + "); \n");
                        out1.println("RotorInertia.SetCurrentUnitIndex(" + (objSearchCriteria.getCurrentUnitID("ROTOR_INERTIA")) + "); \n");
                    }

                    out1.println("//Tolerances \n");
                    out1.println("document.forms[0].PeakTorqueTolerance.value = '" + escapeScriptString(objSearchCriteria.getStringValue("PEAK_TORQUE")) + "'; \n");
                    out1.println("document.forms[0].PTSpeedTolerance.value = '" + escapeScriptString(objSearchCriteria.getStringValue("PEAK_TORQUE_SPEED")) + "'; \n");
                    out1.println("document.forms[0].ContTorqueTolerance.value = '" + escapeScriptString(objSearchCriteria.getStringValue("CONT_TORQUE")) + "'; \n");
                    out1.println("document.forms[0].CTSpeedTolerance.value = '" + escapeScriptString(objSearchCriteria.getStringValue("CONT_TORQUE_SPEED")) + "'; \n");
                    out1.println("document.forms[0].MaxSpeedTolerance.value = '" + escapeScriptString(objSearchCriteria.getStringValue("MAX_SPEED")) + "'; \n");
                    out1.println("document.forms[0].RotorInertiaTolerance.value = '" + escapeScriptString(objSearchCriteria.getStringValue("ROTOR_INERTIA")) + "'; \n");

                    out1.println("/********* Script To System Parameters *********/ \n");
                    out1.println("//Amplifier Family  \n");
                    // The emitted script sets the family, runs FillAmpModelCombo and only then
                    // selects the model, so the model is selected after that combo is filled.
                    out1.println("setComboByVal( document.forms[0].AmplifierFamily, '" + escapeScriptString(objSearchCriteria.getStringValue("AMP_FAMILY")) + "'); \n");
                    out1.println("FillAmpModelCombo(); \n");

                    out1.println("//Amplifier Model number \n");
                    out1.println("setComboByVal( document.forms[0].AmpPartNo, '" + escapeScriptString(objSearchCriteria.getStringValue("AMP_MODEL")) + "'); \n");

                    out1.println("//Line Voltage \n");
                    out1.println("setComboByVal( document.forms[0].LineVoltage, '" + escapeScriptString(objSearchCriteria.getStringValue("VOLTAGE")) + "'); \n");

                    out1.println("//Motor Series \n");
                    out1.println("FillMotorModelCombo(); \n");

                    out1.println("//Motor Model number \n");
                    out1.println("setComboByVal( document.forms[0].MotorPartNo, '" + escapeScriptString(objSearchCriteria.getStringValue("MOTOR_MODEL")) + "'); \n");

                    out1.println("//Brake \n");
                    string brakeSpec = objSearchCriteria.getStringValue("WITH_BRAKE");
                    out1.println("var objBrakeType = document.getElementsByName('Brake'); \n");
                    // Only the exact, case-sensitive "Yes" checks the first Brake radio; any other
                    // value checks the second.
                    if (brakeSpec.Equals("Yes"))
                        out1.println("objBrakeType[0].checked = true; \n");
                    else
                        out1.println("objBrakeType[1].checked = true; \n");

                    try
                    {
                        out1.closeFile();
                        // Cleared only when closing succeeds, so after any failure the next call
                        // still writes default units.
                        m_bSetDefaultUnits = false;
                    }
                    catch (Exception e)
                    {
                        out1.println(e.ToString());
                    }

                }
                catch (Exception e)
                {
                    // Exception text from any step above is written into the output file itself
                    // before it is closed.
                    out1.println(e.ToString());
                    out1.closeFile();
                }
            }
        }

        private void generateComboFillScript()
        {
            // All five queries share one connection, and each reader is handed straight to a
            // writer helper.
            StdDataAccess access = null;
            OleDbDataReader Rs = null;
            OleDbCommand Command = null;

            string sqlString = null;

            // Declares the script variable the combo helpers assign each new Option to.
            out1.println("var arrOption;");

            try
            {
                access = new StdDataAccess();
                access.openConnection();

                // The queries run in a fixed order: amplifier families, voltages, motor families,
                // motor models and amplifier models. The script sections appear in the same order.
                sqlString = "select * from Pl_AmplifierFamily order by AmplifierFamilyID";
                Rs = access.getDataReader(sqlString);

                fillComboFromResultSet("AmplifierFamily", Rs);

                sqlString = "select * from Pl_Voltage order by VoltageID";
                Rs = access.getDataReader(sqlString);

                fillComboFromResultSet("LineVoltage", Rs);

                sqlString = "select * from Pl_MotorFamily order by MotorFamilyID";
                Rs = access.getDataReader(sqlString);

                generateMotorCheckboxesFromResultSet(Rs);

                sqlString = "select MotorID, Partnumber from MotorData order by MotorID";
                Rs = access.getDataReader(sqlString);

                fillMotorModels("MotorPartNo", Rs);

                sqlString = "select AmplifierID, PartNumber from AmplifierData order by AmplifierID";
                Rs = access.getDataReader(sqlString);

                fillAmpModels("AmpPartNo", Rs);
            }
            catch (OleDbException oe)
            {
                // OleDb errors are rethrown wrapped in DataException, and the finally block still
                // runs.
                throw new DataException(oe);
            }
            finally
            {
                try
                {
                    // Closes the last reader and the connection; OleDb errors while closing are
                    // ignored.
                    if (Rs != null)
                        Rs.Close();
                    if (access != null)
                        access.closeConnection();
                }
                catch (OleDbException oe)
                {
                    ;
                }

                Rs = null;
                Command = null;
                access = null;
            }
        }

        private void fillComboFromResultSet(string objComboName, OleDbDataReader Rs)
        {
            int iCode = 0;
            string strLabel = null;

            out1.println("");
            out1.println(" /********* Script To Fill" + objComboName + " Object *********/");
            try
            {
                while (Rs.Read())
                {
                    // Column 0 must hold an integer code and column 1 the label; GetInt32 throws
                    // otherwise.
                    iCode = Rs.GetInt32(0);
                    strLabel = Convert.ToString(Rs[1]);

                    // For LineVoltage, the "115/230" and "400/460" labels are left out of the
                    // list.
                    if (objComboName.Equals("LineVoltage"))
                    {
                        if (strLabel.Equals("115/230"))
                            continue;

                        if (strLabel.Equals("400/460"))
                            continue;
                    }
                    out1.println(" arrOption = new Option('" + strLabel + "', '" + iCode + "', false, false);");
                    out1.println(" document.forms[0]." + objComboName + ".options[document.forms[0]." + objComboName + ".length] = arrOption;");
                }
            }
            catch (OleDbException oe)
            {
                throw new DataException(oe);
            }
            // Each combo ends with an ALL option valued -999, the same code the motor-family
            // checkboxes use for all.
            out1.println(" arrOption = new Option('ALL', '-999', false, false);");
            out1.println(" document.forms[0]." + objComboName + ".options[document.forms[0]." + objComboName + ".length] = arrOption;");

        }

        private void fillMotorModels(string objComboName, OleDbDataReader Rs)
        {
            string val = "0";
            string strLabel = null;

            out1.println("");
            out1.println(" /********* Script To generate Motor Model Combo *********/");
            out1.println(" var arr_FullMotorModel = new Array();");
            out1.println(" var arrOption_Motor;");
            // i starts at 1 and i − 1 is written, so rows fill indices 0 to n−1 and ALL goes at n.
            // Three motors give indices 0, 1 and 2, with ALL at 3.
            int i = 1;
            while (Rs.Read())
            {
                strLabel = Convert.ToString(Rs[1]);
                val = Convert.ToString(Rs[0]);

                out1.println(" arrOption_Motor = new Option('" + strLabel + "', '" + val + "', false, false);");
                out1.println(" arr_FullMotorModel[" + (i - 1) + "] = arrOption_Motor;");
                i++;
            }
            out1.println(" arrOption_Motor = new Option('ALL', '-999', false, false);");
            out1.println(" arr_FullMotorModel[" + (i - 1) + "] = arrOption_Motor;");
        }

        private void fillAmpModels(string objComboName, OleDbDataReader Rs)
        {
            string val = "0";
            string strLabel = null;
            string prevLabel = null;

            // The IDs of consecutive rows that share a part number are joined with this delimiter
            // into one option value.
            string delimiter = "$";
            bool sameLabel = false;
            // Index of the current array entry. It starts at -1 so the first new label lands at 0;
            // with no rows, ALL lands at 0.
            int j = -1;
            out1.println("");
            out1.println(" /********* Script To generate Amplifier Model Combo *********/");
            out1.println(" var arr_FullAmpModel = new Array();");
            out1.println(" var arrOption_Amp;");

            try
            {
                while (Rs.Read())
                {

                    strLabel = Convert.ToString(Rs[1]);
                    // Rows come ordered by AmplifierID, so only adjacent rows with the same label
                    // merge. For example, (1,'A'), (2,'A'), (3,'B') write arr[0]='1', then
                    // arr[0]='1$2', then arr[1]='3', with ALL at 2.
                    if (strLabel.Equals(prevLabel))
                    {
                        val = val + delimiter + Convert.ToString(Rs[0]);
                        sameLabel = true;
                    }
                    else
                    {
                        val = Convert.ToString(Rs[0]);
                        sameLabel = false;
                        j++;
                    }

                    // Both branches emit the same lines. For a repeated label j is unchanged, so
                    // the entry is rewritten with the longer value.
                    if (sameLabel)
                    {
                        out1.println(" arrOption_Amp = new Option('" + strLabel + "', '" + val + "', false, false);");
                        out1.println(" arr_FullAmpModel[" + j + "] = arrOption_Amp;");
                    }
                    else
                    {
                        out1.println(" arrOption_Amp = new Option('" + strLabel + "', '" + val + "', false, false);");
                        out1.println(" arr_FullAmpModel[" + j + "] = arrOption_Amp;");
                    }

                    prevLabel = strLabel;

                }
            }
            catch (OleDbException oe)
            {
                throw new DataException(oe);
            }
            out1.println(" arrOption_Amp = new Option('ALL', '-999', false, false);");
            // Increments j inside the index expression so ALL follows the last entry.
            out1.println(" arr_FullAmpModel[" + (j = j + 1) + "] = arrOption_Amp;");

        }

        private void generateMotorCheckboxesFromResultSet(OleDbDataReader Rs)
        {
            int iCode = 0;
            string strLabel = null;

            string motorFamilyVal = null;
            try
            {
                // Any failure leaves motorFamilyVal null.
                motorFamilyVal = objSearchCriteria.getStringValue("MOTOR_FAMILY");
            }
            catch (Exception)
            {
                ;
            }

            out1.println("");
            out1.println(" /********* Script To generate Motor Series Checkboxes *********/");
            out1.println(" var v_motorOptions = document.getElementById('cellMotorOptions');");
            out1.println("");

            try
            {
                // The array starts with room for seven families and grows when more rows are
                // read.
                string[] motorOptions = new string[7];
                int i = 0;
                while (Rs.Read())
                {
                    iCode = Rs.GetInt32(0);
                    strLabel = Convert.ToString(Rs[1]);
                    // Doubles the array when it is full, so the eighth row grows it from 7 to 14
                    // slots.
                    if (i == motorOptions.Length)
                        Array.Resize(ref motorOptions, motorOptions.Length * 2);
                    motorOptions[i++] = strLabel;

                    out1.println(" v_motorOptions.appendChild( getNewCheckBoxElement( '" + strLabel
                                + "', '" + iCode + "') );");

                    out1.println(" v_motorOptions.appendChild( getNewTextElement( '" + strLabel + "') );");

                    // A family is checked when its code appears anywhere in the saved string or
                    // the string contains -999. For example, a saved "2,5" checks codes 2 and 5.
                    if (((motorFamilyVal.IndexOf("" + iCode)) != -1) || ((motorFamilyVal.IndexOf("-999")) != -1))
                        out1.println("document.forms[0]." + strLabel + ".checked = true; \n");
                    else
                        out1.println("document.forms[0]." + strLabel + ".checked = false; \n");
                }
            }
            catch (OleDbException oe)
            {
                throw new DataException(oe);
            }
            // The trailing ALL checkbox uses -999 and is only ever written as checked, never
            // explicitly unchecked.
            iCode = -999;
            strLabel = "ALL";
            out1.println(" v_motorOptions.appendChild( getNewCheckBoxElement( '" + strLabel
                        + "', '" + iCode + "') );");

            out1.println(" v_motorOptions.appendChild( getNewTextElement( '" + strLabel + "') );");
            if ((motorFamilyVal.IndexOf("-999")) != -1)
                out1.println("document.forms[0]." + strLabel + ".checked = true; \n");

            out1.println("");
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

        #endregion Member Functions
    }
}
