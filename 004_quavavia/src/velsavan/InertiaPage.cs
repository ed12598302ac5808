/*
 * Builds the HTML bottom frame of the inertia calculator and a companion script of unit data,
 * writing both to files under PresentationPath. setPageData must run first: it splits a
 * tilde-separated string into application id, component number, combo name, field and data, then
 * writes InertiaUnits.js with unit lists and preferred unit ids. generateHTML then writes
 * Left_Bottom.htm, calling generateBodyTag and generateBody in the middle, and injects the parsed
 * values into a script block after escaping them with toJsStringContent. The emitted onload
 * handler either opens the first existing inertia component in the sibling frames or loads a
 * default page into the third frame.
 */
using System;
using System.Runtime.InteropServices;

namespace quavavia.velsavan
{
    /// <summary>
    /// Exposed to COM under this ProgId, so non-.NET callers can create the page by name.
    /// </summary>
    [ProgId("Sizing_Engine.InertiaPage"), ComVisible(true)]
    public class InertiaPage : NordaZaTemplate
    {
        /// <summary>
        /// Parsed by setPageData and written into the page as CurrData, CurrField and ComboName;
        /// empty strings until then.
        /// </summary>
        private string m_strData = "";
        private string m_strField = "";
        private string m_strComboName = "";

        /// <summary>
        /// Numeric ids parsed by setPageData and written unquoted into the page as AppID and
        /// MechNo.
        /// </summary>
        private int m_intAppID = 0;
        private int m_intCompoID = 0;

        /// <summary>
        /// Created anew in each setPageData and passed to getUnitInfoString; it stays null until
        /// setPageData has run, and generateBody reads it.
        /// </summary>
        private sellaro.units.UnitEntity m_objUnitEntity = null;

        public InertiaPage()
        {

        }

        public override string getOutputFileName()
        {
            // The path is under PresentationPath, in the same folder where setPageData writes
            // InertiaUnits.js.
            return PresentationPath + @"\SystemSizing\InertiaCalc\Left_Bottom.htm";
        }

        public override void initializePage()
        {
            // Sets only the template attribute; the page data arrives later through setPageData.
            TemplateAttribute = 9;
        }

        public override void generateHTML()
        {
            // The file is opened before any println and closed at the end, and generateBodyTag and
            // generateBody write through the same out_Renamed, so they are called only between the
            // open and the close.
            OutputWriter = new sellaro.webcd.CmpFileOutputWriter(getOutputFileName());
            ((sellaro.webcd.CmpFileOutputWriter)out_Renamed).openFile();

            out_Renamed.println("<HTML>");
            out_Renamed.println("   <HEAD>");
            out_Renamed.println("     <link rel=stylesheet href=fofh_styles.css type=text/css>");
            out_Renamed.println("      <style type=text/css><!--a:link { color: #0000CC; text-decoration: none}a:visited { color: #0000CC; text-decoration: none }a:active { color: #0000CC; text-decoration: none }a:hover { color: #FF0000; text-decoration: underline}.combo {  font-family: Arial, Helvetica, sans-serif; font-size: 9px; height: 10px}.notile {  background-repeat: no-repeat}.txt {  font-size: xx-small}--></style>");
            out_Renamed.println("     <style type=text/css>");
            out_Renamed.println("       .comboboxstyle {COLOR: #000000; FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt}");
            out_Renamed.println("       .textboxstyle {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt}");
            out_Renamed.println("       .comboselect {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt}");
            out_Renamed.println("       .txtdisable {FONT-FAMILY: Arial, Helvetica, sans-serif; FONT-SIZE: 8pt; background-color: #DDDDDD}");
            out_Renamed.println("     </style>");
            // The emitted script calls EditCombo, UnitInfo, InertiaForField, GetHTMLName,
            // ReturnAndApply and ReturnToParent without defining them, and expects them from these
            // included files.
            out_Renamed.println("     <SCRIPT language=JavaScript SRC='Inertia_Bottom_Frame.js'></SCRIPT>");
            out_Renamed.println("     <SCRIPT language=JavaScript SRC='Inertia_Common.js'></SCRIPT>");
            out_Renamed.println("     <SCRIPT language=JavaScript SRC='CreateEditComboObject.js'></SCRIPT>");
            out_Renamed.println("     <SCRIPT language=JavaScript SRC='SignificantDigits.js'></SCRIPT>");
            out_Renamed.println("     <SCRIPT language=JavaScript SRC='Inertia_Objects.js'></SCRIPT>");
            out_Renamed.println("     <SCRIPT language=JavaScript SRC='../js/webcdintf.js'></SCRIPT>");
            out_Renamed.println("");
            out_Renamed.println("     <SCRIPT Language='Javascript'>");
            out_Renamed.println("   \tUniqueNeeded = false;");
            out_Renamed.println("     </SCRIPT>");
            out_Renamed.println("   </HEAD>");
            out_Renamed.println("");

            // The body and form are written before the closing script, so edCboTotalInertia,
            // created inside the form, exists when MyBodyOnLoad uses it.
            generateBodyTag();
            generateBody();

            out_Renamed.println("<SCRIPT language=JavaScript>");
            out_Renamed.println("");

            // Preferred unit ids are emitted as plain numbers; setPageData writes the same ids to
            // InertiaUnits.js under other names, such as LengthPrefUnit.
            out_Renamed.println("   var PrefLengthUnit  = " + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.LENGTH_UNIT) + ";");
            out_Renamed.println("   var PrefMassUnit    = " + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.MASS_UNIT) + ";");
            out_Renamed.println("   var PrefDensityUnit = " + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.DENSITY_UNIT) + ";");
            out_Renamed.println("   var PrefInertiaUnit = " + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.INERTIA_UNIT) + ";");
            out_Renamed.println("");

            // Declared with defaults first, then assigned the parsed values below.
            out_Renamed.println("\tvar AppID     = 0");
            out_Renamed.println("\tvar MechNo    = 0;");
            out_Renamed.println("\tvar CurrField = '';");
            out_Renamed.println("\tvar CurrData  = '';");
            out_Renamed.println("\tvar ComboName = '';");
            out_Renamed.println("");
            out_Renamed.println("\tvar CurrObjectType = 0;");
            out_Renamed.println("\tvar CurrObjectNo = 0;");
            out_Renamed.println("\tvar CurrAction = 'ADD';");
            out_Renamed.println("\tvar DataValid = true;");
            out_Renamed.println("\tvar TotalObjects = 0;");
            out_Renamed.println("\tvar CurrChangeOnly = 0;");
            out_Renamed.println("");

            // The ids are ints and go in unquoted; the three strings pass through
            // toJsStringContent because they sit inside single-quoted literals.
            out_Renamed.println("\tAppID     =" + m_intAppID + ";");
            out_Renamed.println("\tMechNo    =" + m_intCompoID + ";");
            out_Renamed.println("\tCurrField ='" + toJsStringContent(m_strField) + "';");
            out_Renamed.println("\tCurrData  ='" + toJsStringContent(m_strData) + "';");
            out_Renamed.println("\tComboName ='" + toJsStringContent(m_strComboName) + "';");
            
            out_Renamed.println("\tCurrData  = unescape(CurrData);");
            out_Renamed.println("");
            // InertiaForField receives the ids, the field and the decoded data, and its
            // TotalComponents picks the onload branch.
            out_Renamed.println("\tMyInertiaForField = new InertiaForField(AppID, MechNo, CurrField, CurrData);");
            out_Renamed.println("");
            
            out_Renamed.println("\tfunction MyBodyOnLoad()");
            out_Renamed.println("\t{");
            // If components exist, it starts editing the first one, tells frame 0 which item is
            // selected, sets the inertia unit and refreshes the total. If not, it sets the unit
            // and loads the page named by GetHTMLName(0) into frame 2. Both branches then repaint
            // the table in frame 0.
            out_Renamed.println("\t\tif (MyInertiaForField.TotalComponents > 0)");
            out_Renamed.println("\t\t{");
            out_Renamed.println("\t\t\tTotalObjects = MyInertiaForField.TotalComponents;");
            out_Renamed.println("\t\t\tCurrObjectNo = 0;");
            out_Renamed.println("\t\t\tCurrObjectType = MyInertiaForField.InertiaCompArray[0].Type;");
            // Multiplying by 1 turns a numeric-string Type into a number, since JavaScript coerces
            // both operands of * to numbers.
            out_Renamed.println("\t\t\tCurrObjectType = CurrObjectType * 1;");
            out_Renamed.println("\t\t\tCurrAction = 'EDIT';");
            out_Renamed.println("\t\t\tDataValid = true;");
            out_Renamed.println("\t\t\tCurrChangeOnly = 0;");
            out_Renamed.println("\t\t\tself.parent.frames[0].ItemSelected(CurrObjectNo,CurrObjectType,1);");
            out_Renamed.println("\t\t\tedCboTotalInertia.SetCurrentUnit(" + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.INERTIA_UNIT) + ");");
            out_Renamed.println("           UpdateTotalInertiaField();");
            out_Renamed.println("\t\t}");
            out_Renamed.println("\t\telse");
            out_Renamed.println("\t\t{");
            out_Renamed.println("\t\t\tedCboTotalInertia.SetCurrentUnit(" + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.INERTIA_UNIT) + ");");
            out_Renamed.println("           var LaunchHTML = GetHTMLName(0)");
            out_Renamed.println("           self.parent.frames[2].location.href = LaunchHTML; ");
            out_Renamed.println("\t\t}");
            out_Renamed.println("\t\tself.parent.frames[0].PaintInertiaObjectsTable();");
            out_Renamed.println("\t}");
            out_Renamed.println("");
            out_Renamed.println("</SCRIPT>");
            out_Renamed.println("");
            // generateBody closes the FORM but leaves BODY open, so BODY is closed here after the
            // script.
            out_Renamed.println("</BODY>");
            out_Renamed.println("</HTML>");
            out_Renamed.println("");

            ((sellaro.webcd.CmpFileOutputWriter)out_Renamed).closeFile();
            
        }
        /// <summary>
        /// Writes a form holding one EditCombo for total inertia, with value field TOTALINERTIA and
        /// unit field unitTOTALINERTIA. It adds two link pairs: one to apply and return, one to
        /// return without applying.
        /// </summary>
        public override void generateBody()
        {
            out_Renamed.println("");
            out_Renamed.println("<FORM id=InertiaCalcLeftFrmID method=get name=InertiaCalcLeftFrm>");
            out_Renamed.println("<CENTER>");
            out_Renamed.println("<TABLE border=0 cellPadding=0 cellSpacing=0 width='100%'>");
            out_Renamed.println("  <TBODY>");
            out_Renamed.println("  <TR height=4>");
            out_Renamed.println("    <TD colSpan=2>&nbsp;</TD>");
            out_Renamed.println("  </TR>");
            out_Renamed.println("  <TR>");
            out_Renamed.println("    <TD align=middle vAlign=center width='40%'>");
            out_Renamed.println("      <FONT face='Arial, Helvetica, sans-serif' size=2><B>Total Inertia</B></FONT>");
            out_Renamed.println("    </TD>");
            out_Renamed.println("    <TD align=left vAlign=top>");
            out_Renamed.println("\t\t <SCRIPT Language='JavaScript'>");
            // The inertia unit list comes from m_objUnitEntity, so setPageData must have created
            // it first.
            out_Renamed.println("\t\t   InertiaUnitData = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, (int)sellaro.units.UnitTypes.INERTIA_UNIT) + ");");
            out_Renamed.println("\t\t   edCboTotalInertia = new EditCombo( 'InertiaCalcLeftFrm', 'TOTALINERTIA', 'unitTOTALINERTIA', InertiaUnitData, '0', '1', '');");
            out_Renamed.println("\t\t   edCboTotalInertia.PaintMe('edCboTotalInertia');");
            out_Renamed.println("\t\t   edCboTotalInertia.SetValidatorInfo(3,0,0,'');");
            out_Renamed.println("\t\t </SCRIPT>");
            out_Renamed.println("    </TD>");
            out_Renamed.println("  </TR>");
            out_Renamed.println("  <TR height=4>");
            out_Renamed.println("    <TD colSpan=2>&nbsp;</TD>");
            out_Renamed.println("  </TR>");
            out_Renamed.println("  <TR>");
            out_Renamed.println("    <TD colSpan=2>");
            out_Renamed.println("      <TABLE border=0 cellPadding=0 cellSpacing=0 width='100%'>");
            out_Renamed.println("        <TBODY>");
            out_Renamed.println("        <TR>");
            out_Renamed.println("          <TD align=middle vAlign=bottom width='10%'>");
            // The image and the text both call the same function, giving two click targets per
            // action.
            out_Renamed.println("            <A href='javascript:ReturnAndApply()'>");
            out_Renamed.println("             <IMG border=0 height=22 src='images/apply_return.gif' width=21> </A>");
            out_Renamed.println("          </TD>");
            out_Renamed.println("          <TD align=left vAlign=center width='40%'>");
            out_Renamed.println("            <FONT face='Arial, Helvetica, sans-serif' size=1>");
            out_Renamed.println("            <A href='javascript:ReturnAndApply()'>Apply Inertia &amp; Return to Application</A></FONT></TD>");
            out_Renamed.println("          <TD align=middle vAlign=bottom width='10%'>");
            out_Renamed.println("            <A href='javascript:ReturnToParent()'>");
            out_Renamed.println("             <IMG border=0 height=22 src='images/return_no_apply.gif' width=19> </A>");
            out_Renamed.println("          </TD>");
            out_Renamed.println("          <TD align=left vAlign=center width='40%'>");
            out_Renamed.println("            <FONT face='Arial, Helvetica, sans-serif' size=1>");
            out_Renamed.println("            <A href='javascript:ReturnToParent()'>Return to Application w/o applying inertia</A></FONT></TD>");
            out_Renamed.println("        </TR>");
            out_Renamed.println("        </TBODY>");
            out_Renamed.println("      </TABLE>");
            out_Renamed.println("    </TD>");
            out_Renamed.println("  </TR>");
            out_Renamed.println("  </TBODY>");
            out_Renamed.println("</TABLE>");
            out_Renamed.println("</CENTER>");
            out_Renamed.println("</FORM>");
            out_Renamed.println("");
           
        }

        public override void setPageParam(string Param)
        {
        }
        
        /// <summary>
        /// Expects appID~compoID~comboName~field~data. For example, "3~1~cboInertia~INERTIA~a%7Eb"
        /// gives AppID 3, component 1, combo "cboInertia", field "INERTIA" and data "a%7Eb". Only
        /// the first four tildes split the string; the data keeps any later ones.
        /// </summary>
        public override void setPageData(string strSizingString)
        {
            m_objUnitEntity = new sellaro.units.UnitEntity();

            // Fields are reset before parsing, so a parse that throws partway leaves the earlier
            // fields set and the rest at their defaults.
            m_strData = "";
            m_strField = "";
            m_strComboName = "";

            m_intAppID = 0;
            m_intCompoID = 0;

            string data = "";
            m_strData = "";

            // With no tilde left, IndexOf returns -1 and Substring throws
            // ArgumentOutOfRangeException; a non-numeric id makes int.Parse throw FormatException.
            data = strSizingString.Substring(0, strSizingString.IndexOf("~"));
            m_intAppID = int.Parse(data);
            // Drops the parsed token and its tilde: for "3~1~..." the token is "3", so the text
            // from index 2 on is kept.
            strSizingString = strSizingString.Substring(data.Length + 1, strSizingString.Length - (data.Length + 1));

            data = "";
            data = strSizingString.Substring(0, strSizingString.IndexOf("~"));
            m_intCompoID = int.Parse(data);
            strSizingString = strSizingString.Substring(data.Length + 1, strSizingString.Length - (data.Length + 1));

            m_strComboName = strSizingString.Substring(0, strSizingString.IndexOf("~"));
            strSizingString = strSizingString.Substring(m_strComboName.Length + 1, strSizingString.Length - (m_strComboName.Length + 1));

            m_strField = strSizingString.Substring(0, strSizingString.IndexOf("~"));
            // Everything after the fourth tilde becomes the data, even when it is empty or
            // contains more tildes.
            m_strData = strSizingString.Substring(m_strField.Length + 1, strSizingString.Length - (m_strField.Length + 1));

            // Writes InertiaUnits.js through out_Renamed during setPageData; generateHTML later
            // opens its own writer for the page.
            OutputWriter = new sellaro.webcd.CmpFileOutputWriter(PresentationPath + @"\SystemSizing\InertiaCalc\InertiaUnits.js");
            ((sellaro.webcd.CmpFileOutputWriter)out_Renamed).openFile();

            // Defines unit lists for length, mass, density and inertia, followed by the matching
            // preferred unit ids.
            out_Renamed.println("LengthUnitData   = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, (int)sellaro.units.UnitTypes.LENGTH_UNIT) + ");");
            out_Renamed.println("MassUnitData     = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, (int)sellaro.units.UnitTypes.MASS_UNIT) + ");");
            out_Renamed.println("DensityUnitData  = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, (int)sellaro.units.UnitTypes.DENSITY_UNIT) + ");");
            out_Renamed.println("InertiaUnitData  = new UnitInfo(" + getUnitInfoString(m_objUnitEntity, (int)sellaro.units.UnitTypes.INERTIA_UNIT) + ");");

            out_Renamed.println("var LengthPrefUnit  = " + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.LENGTH_UNIT) + ";");
            out_Renamed.println("var MassPrefUnit    = " + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.MASS_UNIT) + ";");
            out_Renamed.println("var DensityPrefUnit = " + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.DENSITY_UNIT) + ";");
            out_Renamed.println("var InertiaPrefUnit = " + sellaro.units.UnitSelection.getDefaultUnitID((int)sellaro.units.UnitTypes.INERTIA_UNIT) + ";");

            ((sellaro.webcd.CmpFileOutputWriter)out_Renamed).closeFile();

        }

        private static string toJsStringContent(string s)
        {
            if (s == null)
                return "";
            System.Text.StringBuilder sb = new System.Text.StringBuilder(s.Length);
            foreach (char c in s)
            {
                if (c < 0x20 || c == '\'' || c == '"' || c == '\\' || c == '<' || c == '>' || c == '&' || c == '\u2028' || c == '\u2029')
                    sb.Append("\\u").Append(((int)c).ToString("x4"));
                else
                    sb.Append(c);
            }
            return sb.ToString();
        }

        public override void generateBodyTag()
        {
            // onload runs MyBodyOnLoad from generateHTML's script; onunload calls ReturnToParent,
            // the same function as the no-apply link.
            out_Renamed.println("<BODY bgColor=#F6F6F6 onload=javascript:MyBodyOnLoad() onunload=javascript:ReturnToParent() topMargin=0 marginheight='0'>");
        }
        public override void uninitializePage()
        {
              
        }
    }
}
