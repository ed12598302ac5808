/*
 * Writes static HTML reports for a quick motor/drive search: a detailed page for the current
 * solution, a list page of every solution found, and the same two layouts again as export-to-Word
 * files. generateHTML or generateExportToWordFile picks the output file from a page-type string,
 * creates the shared writer out1 and then runs generateBody or generateListBody, which open the
 * file, emit markup line by line and close it. generateBody pulls in the style sheet, the
 * search-criteria section, a torque/speed chart, the feedback table and the shunt table through
 * helpers that all append to that same out1. Those helpers can therefore run only while a body
 * method holds the file open. Figures come from the inherited search criteria and solution objects
 * and are converted to the user's units before they are printed.
 */
namespace quavavia.quicksearch
{
	using System;
	using sellaro.webcd;
	using sellaro.units;
	
	/// <summary>
	/// Summary description for PrintPage.
	/// </summary>
	
	[System.Runtime.InteropServices.ProgId("Sizing_Engine.QSPrintPage")]
	[System.Runtime.InteropServices.ComVisible(true)]
	public class QSPrintPage:QSResultsPage
	{
        //EscapeCharacterConvertor
        static QSPrintPage()
        {
            // Each inner array is a pair: index 0 holds a percent-encoded sequence and index 1 the
            // text it stands for. For example "%2C" pairs with "," and the two-sequence line break
            // "%0D%0A" pairs with a single space rather than a newline. The static constructor
            // runs once, before the first instance is created or any static member is touched, so
            // the table exists before any instance code runs.
            string[][] escapes = { new string [] { "%0D%0A", " " },
								     new string[] { "%3B" , ";" },
								     new string[] { "%20" , " " },
								     new string[] { "%2C" , "," },
								     new string[] { "%7E" , "~" },
								     new string[] { "%5E" , "^" },
								     new string[] { "%21" , "!" },
								     new string[] { "%24" , "$" },
								     new string[] { "%25" , "%" },
								     new string[] { "%26" , "&" },
								     new string[] { "%28" , "(" },
								     new string[] { "%29" , ")" },
								     new string[] { "%23" , "#" },
								     new string[] { "%60" , "`" },
								     new string[] { "%27" , "'" },
								     new string[] { "%22" , "\"" },
								     new string[] { "%3A" , ":" },
								     new string[] { "%3C" , "<" },
								     new string[] { "%3E" , ">" },
								     new string[] { "%3F" , "?" },
								     new string[] { "%7B" , "{" },
								     new string[] { "%7D" , "}" },
								     new string[] { "%5B" , "[" },
								     new string[] { "%5D" , "]" },
								     new string[] { "%5C" , "\\" },
								     new string[] { "%3D" , "=" },
								     new string[] { "%7C" , "|" }};

            // The table is built in a local and stored in the static field in one assignment, so
            // the field is either null or holds the complete table.
            escape = escapes;
        }
		/// <summary>
		/// Shared by every instance; it is set only by the static constructor and holds the
		/// encoded/decoded pairs built above.
		/// </summary>
		private static string[][] escape;
		private string strSizingString;
		protected string strLine	="";
        /// <summary>
        /// The writer for the file being generated. It stays null until generateHTML or
        /// generateExportToWordFile assigns it, and every body, style-sheet, entry-page, feedback
        /// and shunt method writes straight to it, so calling any of them first throws a
        /// NullReferenceException.
        /// </summary>
        sellaro.webcd.CmpFileOutputWriter out1 = null;
        /// <summary>
        /// Created once per page object and reused by doFeedback, which reloads it for the current
        /// motor on each call before reading its arrays.
        /// </summary>
        private quavavia.feedback.Feedback m_objFeedback = new quavavia.feedback.Feedback();
        /// <summary>
        /// Selects the layout in generateHTML and must equal "QSPRINTPAGE" or "QSPRINTLISTPAGE"
        /// exactly (case-sensitive) for anything to be written. setPrintPageType sets it.
        /// </summary>
        public string m_strPrintPageType = "";
        /// <summary>
        /// Selects the layout in generateExportToWordFile. The body methods also read it: when it
        /// holds either export value, they leave out the floating Print/Close bar. Nothing in this
        /// class resets it, so a value left from an earlier export also hides that bar in a later
        /// print page from the same object.
        /// </summary>
        public string m_strWordPageType = "";

		public QSPrintPage()
		{
		}

		/// <summary>
		/// Builds the file name from the inherited PresentationPath plus a fixed relative part
		/// joined with a backslash, so PresentationPath is expected to have no trailing separator.
		/// </summary>
		public override string getOutputFileName()
		{
			return PresentationPath + "\\SystemSizing\\QSPrintpage.htm";
		}

		
		/// <summary>
		/// Adds nothing of its own; it defers all clean-up to the base class.
		/// </summary>
		public override void uninitializePage()
		{
			base.uninitializePage();
		}
  
		/// <summary>
		/// Overridden with an empty body, so none of the base class's initialization runs for this
		/// page.
		/// </summary>
		public override void initializePage()
		{
		}
		/// <summary>
		/// Marks the inherited results logic as running for the print page before handing the
		/// sizing string to the base class. generateHTML or generateExportToWordFile switches the
		/// type back to "QSResultsPage" afterwards.
		/// </summary>
		public override void setPageData(string SystemPageSizingString)
		{
			// The type is set before base.setPageData so that anything the base does with the
			// sizing string already sees the print-page type.
			setResultsPageType("QSPrintPage");
			base.setPageData(SystemPageSizingString);
		}

		/// <summary>
		/// Dispatches on m_strPrintPageType. Each branch points out1 at a fixed file under
		/// SystemSizing and writes the matching layout into it. Any other value writes no file, but
		/// the results page type is still reset. A null type, possible through setPrintPageType,
		/// makes Equals throw before anything is written.
		/// </summary>
		public override void generateHTML()
		{
            string filePath = "";
            // Exact, case-sensitive match: "QSPrintPage" or "qsprintpage" falls through both
            // branches.
            if (m_strPrintPageType.Equals("QSPRINTPAGE"))
            {
                filePath = PresentationPath + "\\SystemSizing\\QSPrintPage.htm";
                // A new writer is created per call, so consecutive calls never append to one
                // another's file, but the previous writer object is simply replaced.
                out1 = new CmpFileOutputWriter(filePath);
                // The same writer is also handed to the inherited OutputWriter property, so
                // inherited code that writes through that property targets this file as well.
                OutputWriter = out1;
                // Writes the single-solution layout; generateBody opens and closes the file
                // itself.
                generateBody();
            }
            else if (m_strPrintPageType.Equals("QSPRINTLISTPAGE"))
            {
                filePath = PresentationPath + "\\SystemSizing\\QSPrintListPage.htm";
                out1 = new CmpFileOutputWriter(filePath);
                OutputWriter = out1;
                // Writes the solution-list layout, which takes its rows from m_objSelector rather
                // than from the current solution.
                generateListBody();
            }
            // Runs whichever branch was taken, so the inherited page type goes back to
            // "QSResultsPage" even when no file was written.
            setResultsPageType("QSResultsPage");
		}
        //To generate output for Export to  Word
        public void generateExportToWordFile()
        {
            string filePath = "";
            // Mirrors generateHTML but reads m_strWordPageType and writes to the ExportToWord file
            // names, reusing the same two body methods.
            if (m_strWordPageType.Equals("QSEXPORTTOWORD"))
            {
                filePath = PresentationPath + "\\SystemSizing\\QSExportToWord.htm";
                out1 = new CmpFileOutputWriter(filePath);
                OutputWriter = out1;
                // Because m_strWordPageType now holds "QSEXPORTTOWORD", generateBody leaves out
                // the floating Print/Close bar in this file.
                generateBody();
            }
            else if (m_strWordPageType.Equals("QSEXPORTLISTTOWORD"))
            {
                filePath = PresentationPath + "\\SystemSizing\\QSExportListToWord.htm";
                out1 = new CmpFileOutputWriter(filePath);
                OutputWriter = out1;
                // As in the print case, the list layout is driven by m_objSelector; the export
                // value hides the Print/Close bar here too.
                generateListBody();
            }
            // Reset unconditionally, matching generateHTML, so the results logic goes back to its
            // normal type after an export.
            setResultsPageType("QSResultsPage");
        }
		
		/// <summary>
		/// Overriden to Generate Body of Quick search Print Page
		/// </summary>
		public override void generateBody()
		{
            // Writes the full single-solution report in order: header, search criteria, page
            // break, results with chart, brake derating note, feedback table, shunt table. Every
            // value comes from getCurrentSolution() and m_objSearchCriteria, so the inherited
            // state must already be loaded through setPageData. openFile is the first call and
            // closeFile the last; anything thrown in between skips closeFile.
            SystemSizingSolution objCurrentSolution = null;

            //Open File
            out1.openFile();
            //get the value of current solution
            objCurrentSolution = getCurrentSolution();
            //Code will fetch the name/string of current motor 
            string strCurrentMotorName = getCurrentMotorName();
			//Output StyleSheet
            out1.println("<html><head><title>Motion Solution - Quick Search</title>");
			// Called between the title and </head> so the script and style blocks it writes land
			// inside the head element.
			generateStyleSheet();
            out1.println("</head>");
            // onLoad starts the timer defined in generateStyleSheet that keeps the floating bar in
            // view while scrolling.
            out1.println("<body bgcolor='#FFFFFF' topmargin='0' leftmargin='0' marginwidth='0' marginheight='0' onLoad='startFloat()'>");
                //Print and Close links are left out of the Word export
                if ((m_strWordPageType != "QSEXPORTTOWORD") && (m_strWordPageType != "QSEXPORTLISTTOWORD"))
                {
                    // The div id floatLayer is the element that rePositionLayer moves, so the id
                    // and the script must stay in step.
                    out1.println("<div id='floatLayer' style='position:absolute; visibility:inherit;'>");
                    out1.println("<table width='95%' border='0' align='center' cellpadding='0' cellspacing='0' class='myBorder'>");
                    out1.println("<tr bgcolor='#D4C4E6'>");
                    // The printHidden class is hidden by the print-media style, so the Print/Close
                    // bar shows on screen but not on paper.
                    out1.println("<td height='22' align='center' valign='middle' bgcolor='#FFFFC4' class='printHidden'>");
                    // Both links run browser script: one opens the print dialog, the other closes
                    // the popup window holding this page.
                    out1.println("<a href='javascript:window.print();' class='noUnderline'>");
                    out1.println("<font face='Verdana, Arial, Helvetica, sans-serif' size='2'>Print</font>");
                    out1.println("</a>");
                    out1.println("&nbsp;&nbsp;|&nbsp;&nbsp;");
                    out1.println("<a href='javascript:self.close();'>");
                    out1.println("<font face='Verdana, Arial, Helvetica, sans-serif' size='2'>Close Window</font>");
                    out1.println("</a>");
                    out1.println("</td>");
                    out1.println("</tr>");
                    out1.println("</table>");
                    out1.println("</div>");
                }
			// Opens the outer layout table; generateQSEntryPage and the result sections add rows
			// to it, and it is closed near the end of the method.
			out1.println("<table width='100%'  border='0' cellpadding='0' cellspacing='0'>");
			out1.println("<tr>");
			out1.println("<td>");
            out1.println("</td>");
				out1.println("</tr>");
				out1.println("<tr>");
				out1.println("<table width='100%' border='0' cellspacing='2' cellpadding='2'>");
				out1.println("<tr>");
				// Logo and company heading; image paths are relative, so the Images folder must
				// sit beside the generated .htm under SystemSizing.
				out1.println(" <td width='7%' rowspan='2' align='center' valign='middle'><img src='Images/taldarellogo.gif'></td>");
				out1.println("<td><font size='5' face='Verdana, Arial, Helvetica, sans-serif'color='#000000'>&nbsp;Taldarel Motion Inc. </font></td>");
				out1.println("</tr>");
				out1.println("</table></td>");
				out1.println("</tr>");
            
			// Appends the Performance Parameters, Family Selection and Motor/Amplifier Model
			// sections, which echo what the user searched for.
			generateQSEntryPage();

            // The br carries page-break-before so that, when printed or opened as an export, the
            // results start on a new page after the search criteria.
            out1.println("<span> <br clear=all style='mso-special-character:line-break;"); 
			out1.println("page-break-before:always'>");out1.println("</span>");out1.println("<br>");
				out1.println("<table width='100%'  border='0' cellspacing='0' cellpadding='0'>");
				
				out1.println("<tr>");
				out1.println("<td><table width='100%' border='0' cellspacing='2' cellpadding='2' align='center'>");
				out1.println("<tr>");
				out1.println("<td width='1%' colspan='1'></td>");
				out1.println("<td width='100%' height='25'>");
				out1.println("<font size='2' face='Arial, Helvetica, sans-serif'><strong>");
				out1.println("<img src='Images/graph_print_ico.gif' width='21' height='21' align='absmiddle'>");
				out1.println("&nbsp;RESULTS</strong></font> </td>");
				out1.println("</tr>");
				out1.println("<tr>");
				out1.println("<td colspan='2'><img src='images/blackdot.gif' width='100%' height='1' border='0' align='top'></td>");
				out1.println("</tr>");
				out1.println("<tr>");
				out1.println("<td colspan='2' valign='top' height='5'></td>");
				out1.println("</tr>");
				out1.println("<tr>");
				out1.println("<td colspan='2' valign='top'><table width='100%' border='0' cellspacing='0' cellpadding='0'>");
				out1.println("<tr>");
				out1.println("<td width='50%' valign='top'><table width='99%' border='0' align='right' cellpadding='3' cellspacing='2'>");
				out1.println("<tr valign='middle'>");
				out1.println("<td width='50%' height='25' class='printNormal2'>Motor </td>");
				out1.println("<td width='1%'><strong><font size='2' face='Arial, Helvetica, sans-serif'>:</font></strong></td>");
				out1.println("<td align='left'  class='printNormal2'>");
				// getParameter(...).StringValue is printed raw without HTML encoding, so the model
				// names appear exactly as stored.
				out1.println(objCurrentSolution.getParameter("MOTORMODEL").StringValue);
				out1.println("</td>");
				out1.println("</tr>");
				out1.println("<tr valign='middle'>");
				out1.println("<td height='25' class='printNormal2'>Drive</td>");
				out1.println("<td><strong><font size='2' face='Arial, Helvetica, sans-serif'>:</font></strong></td>");
				out1.println("<td align='left'  class='printNormal2'>");
				out1.println(objCurrentSolution.getParameter("DRIVEMODEL").StringValue);
				out1.println("</td>");
				out1.println("</tr>");
				out1.println("<tr valign='middle'>");
				out1.println("<td height='25' class='printNormal2'>Line Voltage </td>");
				out1.println("<td><strong><font size='2' face='Arial, Helvetica, sans-serif'>:</font></strong></td>");
				out1.println("<td align='left'  class='printNormal2'>");
				// The voltage parameter is printed as text followed by a fixed " VAC " suffix,
				// with no unit conversion.
				out1.println(objCurrentSolution.getParameter("SYS_VOLTAGE").StringValue);
				out1.println(" VAC ");
				out1.println("</td>");
				out1.println("</tr>");
				out1.println("<tr>");
				out1.println("<td valign='top' class='printNormal'>&nbsp;</td>");
				out1.println("<td valign='top'>&nbsp;</td>");
				out1.println("<td align='left' valign='top'  class='printNormal'>&nbsp;</td>");
				out1.println("</tr>");
				out1.println("<tr>");
				out1.println("<td colspan='3' valign='top' class='printNormal'><table width='100%' border='0' cellspacing='2' cellpadding='0'>");
				out1.println("<tr class='printNormal'>");
				out1.println("<td height='25' class='printNormal'>Peak Torque Required</td>");
				out1.println("<td align='left' valign='middle'><font size='2'><strong>:</strong></font></td>");
				out1.println("<td align='left' valign='middle'  class='printNormal'>");
                // Required figures are read in SI from the search criteria, converted to the
                // user's chosen unit, then formatted; the second argument to convertToUserSelected
                // is the same for every torque row, and the unit label printed beside the value
                // must match it.
                out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("PEAK_TORQUE"), 10), 0));
				out1.println("</td>");
				out1.println("<td valign='middle' class='printNormal'>");
				out1.println(m_strPeakTorqueName);
				out1.println("</td>");
				out1.println("</tr>");
				
				out1.println("<tr class='printNormal'>");
				out1.println("<td width='50%' height='25' class='printNormal'>Peak Torque Available</td>");
				out1.println("<td width='3%' align='left' valign='middle'><strong><font size='2'>:</font></strong></td>");
				out1.println("<td align='left' valign='middle'  class='printNormal'>");
                // Available peak torque is the Y value of the solution's available peak point,
                // converted the same way as the required figure so the two rows compare directly.
                out1.println(GetFormattedString(convertToUserSelected(objCurrentSolution.AvailablePeakPoint.YValue, 10),0));
				out1.println("</td>");
				out1.println("<td valign='middle' class='printNormal'>");
				out1.println(m_strPeakTorqueName);
				out1.println("</td>");
				out1.println("</tr>");
					
				out1.println("<tr class='printNormal'>");
				out1.println("<td height='25' class='printNormal'>Cont Torque Required </td>");
				out1.println("<td align='left' valign='middle'><font size='2'><strong>:</strong></font></td>");
				out1.println("<td align='left' valign='middle'  class='printNormal'>");
                out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("CONT_TORQUE"), 10), 0));
				out1.println("</td>");
				out1.println("<td valign='middle' class='printNormal'>");
				out1.println(m_strContTorqueName);
				out1.println("</td>");
				out1.println("</tr>");
					
				out1.println("<tr class='printNormal'>");
				out1.println("<td height='25' class='printNormal'>Cont Torque Available </td>");
				out1.println("<td align='left' valign='middle'><strong><font size='2'>:</font></strong></td>");
				out1.println("<td align='left' valign='middle'  class='printNormal'>");
                // Available continuous torque comes from the Y value of the available continuous
                // point, again converted so it sits in the same unit as the requirement above it.
                out1.println(GetFormattedString(convertToUserSelected(objCurrentSolution.AvailableContinuousPoint.YValue, 10), 0));
				out1.println("</td>");
				out1.println("<td valign='middle' class='printNormal'>");
				out1.println(m_strContTorqueName);
				out1.println("</td>");
				out1.println("</tr>");
					
				out1.println("<tr class='printNormal'>");
				out1.println("<td height='25' class='printNormal'>Max Speed Required </td>");
				out1.println("<td align='left' valign='middle'><font size='2'><strong>:</strong></font></td>");
				out1.println("<td align='left' valign='middle'  class='printNormal'>");
                // Speeds use a different convertToUserSelected argument than torques and are
                // labelled with m_strMaxAngVelName.
                out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("MAX_SPEED"), 4), 0));
				out1.println("</td>");
				out1.println("<td valign='middle' class='printNormal'>");
				out1.println(m_strMaxAngVelName);
				out1.println("</td>");
				out1.println("</tr>");
				out1.println("<tr class='printNormal'>");
				out1.println("<td height='25' class='printNormal'>Max Speed Available </td>");
				out1.println("<td align='left' valign='middle'><font size='2'><strong>:</strong></font></td>");
				out1.println("<td align='left' valign='middle'  class='printNormal'>");
                // The "available" speed is the solution's RATED_SPEED parameter read in SI.
                out1.println(GetFormattedString(convertToUserSelected(objCurrentSolution.getSIValue("RATED_SPEED"), 4), 0));
				out1.println("</td>");
				out1.println("<td valign='middle' class='printNormal'>");
				out1.println(m_strMaxAngVelName);
				out1.println("</td>");
				out1.println("</tr>");
				out1.println("<tr class='printNormal'>");
				out1.println("<td height='25' class='printNormal'>Rotor Inertia Required </td>");
				out1.println("<td align='left' valign='middle'><font size='2'><strong>:</strong></font></td>");
				out1.println("<td align='left' valign='middle'  class='printNormal'>");
                // Inertia uses its own conversion argument and is labelled with m_strInertiaName,
                // shared by the required and motor inertia rows.
                out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("ROTOR_INERTIA"), 11), 0));
				out1.println("</td>");
				out1.println("<td valign='middle' class='printNormal'>");
				out1.println(m_strInertiaName);
				out1.println(" </td>");
				out1.println("</tr>");

					
				string KeyString;
				// Chooses which inertia key to read: a braked motor adds inertia, so the brake
				// value is used when the criterion is exactly "Yes". Any other text, including
				// "yes", reads plain MOTOR_INERTIA.
				if(m_objSearchCriteria.getStringValue("WITH_BRAKE")=="Yes")
					KeyString = "MOTOR_INERTIA_BRAKE";
				else
					KeyString = "MOTOR_INERTIA";
										
				out1.println("<tr class='printNormal'>");
				out1.println("<td height='25' class='printNormal'>Motor Inertia</td>");
				out1.println("<td align='left' valign='middle'><font size='2'><strong>:</strong></font></td>");
				out1.println("<td align='left' valign='middle'  class='printNormal'>");
                // Reads the key chosen above from the solution, then converts it with the same
                // inertia argument as the required row.
                out1.println(GetFormattedString(convertToUserSelected(objCurrentSolution.getSIValue(KeyString), 11), 0));
				out1.println("</td>");
				out1.println("<td valign='middle' class='printNormal'>");
				out1.println(m_strInertiaName);
				out1.println("</td>");
				out1.println("</tr>");
				out1.println("<tr class='printNormal'>");
				out1.println("<td height='25' class='printNormal'>Inertia Ratio </td>");
				out1.println("<td align='left' valign='middle'><font size='2'><strong>:</strong></font></td>");
				out1.println("<td align='left' valign='middle'  class='printNormal'>");
                // The ratio has no unit, so it is formatted directly without convertToUserSelected
                // and its unit cell is left blank.
                out1.println(GetFormattedString(objCurrentSolution.InertiaRatio, 0));
				out1.println("</td>");
				out1.println("<td valign='middle' class='printNormal'>&nbsp;");
				out1.println("</td>");
				out1.println("</tr>");
				out1.println("</table></td>");
				out1.println("</tr>");
				out1.println("</table></td>");
				// Right-hand cell of the results row: a fixed 300x300 bordered frame for the
				// torque/speed chart.
				out1.println("<td><table width='300'  height='300' border='1' cellspacing='0' cellpadding='0' align='center' bordercolor = '#CCCCCC'>");
				out1.println("<tr>");
				out1.println("<td align='center'>");
		
				// Called for the current solution before the img tag is written; the tag refers to
				// a fixed file name under images, so the page shows whatever image is at that path
				// when it is opened.
				generateTSImage(objCurrentSolution);
				out1.println("<img src='images\\generatedQS_TS_print.gif'>");
		
				out1.println("</tr>");
				out1.println("</table>");
				out1.println("<table width='330' border='0' align='center' cellpadding='0' cellspacing='0'>");
				out1.println("<tr>");
				out1.println("<td width='80' align='left' nowrap>");
				// Legend for the chart: coloured squares name the continuous and peak curves, and
				// a coloured x marks each searched point.
				out1.println("<img src='images/red.gif' width='7' height='7'>&nbsp;");
				out1.println("<font size='1' face='Arial, Helvetica, sans-serif' color='#000000'>");
				out1.println("Cont. Curve");
				out1.println("</font>");
				out1.println("</td>");
				out1.println("<td width='5'></td>");
				out1.println("<td align='left' nowrap> <font size='1' face='Arial, Helvetica, sans-serif' color='#FF0000'><strong>x</strong></font> ");
				out1.println("<font size='1' face='Arial, Helvetica, sans-serif' color='#000000'> ");
				out1.println("Searched Cont. Torque of");
                // Legend text for the continuous point: torque from ContinuousPoint.YValue and
                // speed from ContinuousPoint.XValue, each converted and followed by its own unit
                // name, e.g. "Searched Cont. Torque of 2.5 Nm at 3000 rpm" if those are the
                // selected units.
                out1.println(GetFormattedString(convertToUserSelected(objCurrentSolution.ContinuousPoint.YValue, 10), 0));

				out1.println(" ");
				out1.println(m_strContTorqueName);
				out1.println(" at ");
                out1.println(GetFormattedString(convertToUserSelected(objCurrentSolution.ContinuousPoint.XValue, 4), 0));
				out1.println(" ");
				out1.println(m_strContTorqueAngVelName);
				out1.println("</font> </td>");
				out1.println("</tr>");
				out1.println("<tr>");
				out1.println("<td width='80' align='left' nowrap>");
				out1.println("<font size='1' face='Arial, Helvetica, sans-serif' color='#000000'>");
				out1.println("<img src='images/blue.gif' width='7' height='7'>&nbsp;");
				out1.println("Peak Curve");
				out1.println("</font>");
				out1.println("</td>");
				out1.println("<td width='5'></td>");
				out1.println("<td align='left' nowrap> <font size='1' face='Arial, Helvetica, sans-serif' color='#0000FF'><strong>x</strong></font> ");
				out1.println("<font size='1' face='Arial, Helvetica, sans-serif' color='#000000'> ");
				out1.println("Searched Peak Torque of");
                // The peak legend takes its torque from PeakPoint.YValue but its speed from the
                // solution's MaxSpeed property, labelled with the peak-torque speed unit.
                out1.println(GetFormattedString(convertToUserSelected(objCurrentSolution.PeakPoint.YValue, 10), 0));

				out1.println(" ");
				out1.println(m_strPeakTorqueName);
				out1.println(" at ");
                out1.println(GetFormattedString(convertToUserSelected(objCurrentSolution.MaxSpeed, 4), 0));
				out1.println(" ");
				out1.println(m_strPeakTorqueAngVelName);
				out1.println("</font> </td>");
				out1.println("</tr>");
				out1.println("</table></td>");
				out1.println("</tr>");
				out1.println("</table></td>");
				out1.println("</tr>");
				out1.println("</table></td>");
				out1.println("</tr>");

			
				// Red note stating how much the motor brake lowers continuous torque; it is
				// written for every solution, whether or not a brake was requested.
				out1.println("<td height='25'><p><font face='Arial, Helvetica, sans-serif' class='fontsize'  size='1' color='#FF0000'>* Note: 'Derating factor' due to motor brake will reduce the continuous torque ratings by:");
				
                // DeratingFactor is converted with the torque argument so it reads in the same
                // unit as the continuous torque rows.
                out1.println(GetFormattedString(convertToUserSelected(objCurrentSolution.DeratingFactor, 10), 0));
				out1.println(" ");
				out1.println(m_strContTorqueName);
				out1.println(".");
				out1.println("</font></p>");
				out1.println("<p>&nbsp;</p></td>"); 
            

            // doFeedback loads feedback data for the current motor on its own and writes a
            // complete table.
            doFeedback();

            out1.println("<p>&nbsp;</p></td>");

            // The shunt section uses the solution fetched at the top, so the drive and motor named
            // there match the results above.
            doShunt(objCurrentSolution);
            
				out1.println("</table></td>");
				out1.println("</tr>");
     
            out1.println("</table></td>");
				out1.println("</tr>");
				out1.println("<tr><td>&nbsp;</td></tr>");
				out1.println("</table></td>");
				out1.println("</tr>");
				out1.println("</table>");
			out1.println("</body></html>");
			// Flushing and closing here is what makes the file complete; a caller reading the file
			// before this returns sees partial markup.
			out1.closeFile();
       }
		/// <summary>
		/// Generates PrintPage data when Print button of Quicksearch-List Page 
		/// is selected
		/// </summary>
		public virtual void generateListBody()
		{
			// Writes the list layout: a summary of the search criteria with their margins, then
			// one table row per solution held by m_objSelector. The page does not use
			// getCurrentSolution.
			int intSolutionArraySize;
			SystemSizingSolution objSizingSolution,objCurrentSolution, objTempSolution;
            int intCount, intIndex;
            float fltTempPeakTorque;

			//Open File
			out1.openFile();
			// The file is opened before any output; as in generateBody, closeFile is the last
			// call.
			out1.println("<html><head><title>Motion Solution - Quick Search</title>");
			
			//Output StyleSheet
			generateStyleSheet();
            out1.println("</head>");
			
            out1.println("<body bgcolor='#FFFFFF' topmargin='0' leftmargin='0' marginwidth='0' marginheight='0'  onLoad='startFloat()'>");
                // Same rule as generateBody: the floating Print/Close bar is left out when
                // m_strWordPageType names either export.
                if ((m_strWordPageType != "QSEXPORTTOWORD") && (m_strWordPageType != "QSEXPORTLISTTOWORD"))
			    {
				out1.println("<div id='floatLayer' style='position:absolute; visibility:inherit;'>");
				out1.println("<table width='95%' border='0' align='center' cellpadding='0' cellspacing='0' class='myBorder'>");
				out1.println("<tr bgcolor='#D4C4E6'>");
				out1.println("<td height=22 align='center' valign='middle' bgcolor='#FFFFC4' class='printHidden'>");
				out1.println("<a href='javascript:window.print();'class='noUnderline'>");
				out1.println("<font face='Verdana, Arial, Helvetica, sans-serif' size='2'>Print</font>");
				out1.println("</a>");				out1.println("&nbsp;&nbsp;|&nbsp;&nbsp;");out1.println("<a href='javascript:self.close();'>");
					out1.println("<font face='Verdana, Arial, Helvetica, sans-serif' size='2'>Close Window</font>");out1.println("</a>");
				out1.println("</td>");
				out1.println("</tr>");
				out1.println("</table>");
			    out1.println("</div>");
				}
			// Header table with logo and heading, closed before the criteria table starts.
			out1.println("<table width='100%'  border='0' cellpadding='0' cellspacing='0'>");
			out1.println("<tr>");
				out1.println("<td>");
				out1.println("</td>");
				out1.println("</tr>");
				out1.println("<tr>");
					out1.println("<td><table width='100%' border='0' cellspacing='2' cellpadding='2'>");
					out1.println("<tr>");
						out1.println("<td width='7%' rowspan='2' align='center' valign='middle'><img src='Images/taldarellogo.gif'></td>");
						out1.println("<td></td>");
					out1.println("</tr>");
					out1.println("<tr>");
                        out1.println("<td><font size='5' face='Verdana, Arial, Helvetica, sans-serif'color='#000000'>&nbsp;Taldarel Motion Inc. </font></td>");
					out1.println("</tr>");
					out1.println("</table></td>");
				out1.println("</tr>");
				out1.println("<tr>");
				out1.println("<td height='20'><hr></td>");
				out1.println("</tr>");
				out1.println("</table>");
            // Criteria summary laid out as two label/colon/value groups per row.
            out1.println("<table width='100%' border='0' cellspacing='2' cellpadding='2' align='center'>");	
			out1.println("<tr>");
			out1.println("<td class ='printHeadUpperCase' height='20' colspan='13' align='center'> <strong>");
			out1.println(" &nbsp;&nbsp;Taldarel Motion Quick Search Results</strong> </td>");
			out1.println("</tr>");
			out1.println("<tr>");
			out1.println("<td height='13' colspan='9'><img src='images/blackdot.gif' width='100%' height='1' border='0' align='top'></td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td height='15' colspan='9'>&nbsp;</td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='20'>&nbsp;</td>");
			out1.println("<td width='26%' height='20'class='printNormal'>Motor Series </td>");
			out1.println("<td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
			out1.println("<td height='20' colspan='2'align='left'class='printNormal'>");
			// Appending "" turns a null from getStringValue into an empty string, so a missing
			// criterion prints as a blank cell.
			out1.println(m_objSearchCriteria.getStringValue("MOTOR_FAMILY_TEXT")+"");
			out1.println("</td>");
			out1.println("<td height='20'  align='left'class='printNormal' >Amplifier Family</td>");
			out1.println("<td height='20'  align='left' ><strong><font size='2'>:</font></strong></td>");
			out1.println("<td height='20' colspan='2'  align='left' class='printNormal'>");
			out1.println(m_objSearchCriteria.getStringValue("AMP_FAMILY_TEXT")+"");
			out1.println("</td>");
			out1.println(" </tr>");
			
			out1.println(" <tr valign='middle'>");
			out1.println(" <td width='1%' height='20' >&nbsp;</td>");
			out1.println(" <td height='20' class='printNormal'>Motor Model</td>");
			out1.println(" <td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td height='20' colspan='2' align='left' class='printNormal'> ");
			out1.println(m_objSearchCriteria.getStringValue("MOTOR_MODEL_TEXT")+"");
			out1.println(" </td>");
			out1.println(" <td width='18%' height='20' align='left'class='printNormal' >Amplifier Model</td>");
			out1.println(" <td width='1%' height='20' align='left'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td width='33%'height='20' align='left' class='printNormal'>");
			out1.println(m_objSearchCriteria.getStringValue("AMP_MODEL_TEXT")+"");
			out1.println("</td>");
			out1.println(" </tr>");
			out1.println(" <tr valign='middle'>");
			out1.println(" <td width='1%' height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' class='printNormal'>Motor with Brake </td>");
			out1.println(" <td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td height='20' colspan='2' align='left' class='printNormal'>");
			out1.println(m_objSearchCriteria.getStringValue("WITH_BRAKE")+"");
			out1.println("</td>");
			out1.println(" <td height='20' align='left' class='printNormal'>Line Voltage </td>");
			out1.println(" <td height='20' align='left'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
			out1.println(m_objSearchCriteria.getStringValue("VOLTAGE_TEXT")+"");
			out1.println("</td>");
			out1.println(" </tr>");
			out1.println(" <tr valign='middle'>");
			out1.println(" <td width='1%' height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td width='1%' height='20'><strong></strong></td>");
			out1.println(" <td height='20' colspan='2' align='left' class='printNormal'>&nbsp; </td>");
			out1.println(" <td height='20' align='left' > </td>");
			out1.println(" <td height='20' align='left'></td>");
			out1.println(" <td height='20' align='left' class='printNormal'>&nbsp;</td>");
			out1.println(" </tr>");
			out1.println(" <tr valign='middle'>");
			out1.println(" <td width='1%' height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' class='printNormal'>Peak Torque Requirement</td>");
			out1.println(" <td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
            out1.println(" <td width='7%' height='20' align='left' class='printNormal'>");
            // Requirement values are converted from SI to the user's units exactly as in
            // generateQSEntryPage, so the two layouts show matching numbers.
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("PEAK_TORQUE"), 10),0));
            out1.println(" </td>");
			out1.println(" <td width='13%' height='20' align='left' class='printNormal'>");
			out1.println(m_strPeakTorqueName);
			out1.println("</td>");
			out1.println(" <td height='20' align='left'class='printNormal' > Margin </td>");
			out1.println(" <td height='20' align='left'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
            // The tolerance is printed as stored, followed by " % ", with no conversion or
            // formatting; e.g. a stored 10 reads "10 %".
            out1.println("" + m_objSearchCriteria.getTolerance("PEAK_TORQUE") + "");
			out1.println(" % ");
			out1.println("</td>");
			out1.println(" </tr>");
			out1.println(" <tr valign='middle'>");
			out1.println("<td height='20' class='printNormal'>&nbsp;</td>");
			out1.println("<td height='20' class='printNormal'>Speed at Peak Torque</td>");
			out1.println("<td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
            out1.println("<td height='20' align='left' class='printNormal'>");
            // The speed requirements take the speed conversion argument and the matching unit name
            // held in the fields inherited from the base class.
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("PEAK_TORQUE_SPEED"), 4),0));
            out1.println(" </td>");
			out1.println("<td height='20' align='left' class='printNormal'>");
			out1.println(m_strPeakTorqueAngVelName);
			out1.println("</td>");
			out1.println("<td height='20' align='left' class='printNormal'>Margin</td>");
			out1.println("<td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
			out1.println("<td height='20' align='left' class='printNormal'>");
            out1.println("" + m_objSearchCriteria.getTolerance("PEAK_TORQUE_SPEED") + "");
			out1.println(" % ");
			out1.println("</td>");
			out1.println("</tr>");
			
			out1.println(" <tr valign='middle'>");
			out1.println(" <td width='1%' height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' class='printNormal'>Cont Torque Requirement</td>");
			out1.println(" <td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
            out1.println(" <td height='20' align='left' class='printNormal'> ");
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("CONT_TORQUE"), 10),0));
            out1.println(" </td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
			out1.println(m_strContTorqueName);
			out1.println("</td>");
			out1.println(" <td height='20' align='left'class='printNormal'>Margin </td>");
			out1.println(" <td height='20' align='left'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
            out1.println("" + m_objSearchCriteria.getTolerance("CONT_TORQUE"));
			out1.println(" % ");
			out1.println("</td>");
			out1.println(" </tr>");

			out1.println(" <tr valign='middle'>");
			out1.println(" <td width='1%' height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' class='printNormal'>Speed at Cont Torque</td>");
			out1.println(" <td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
            out1.println(" <td height='20' align='left' class='printNormal'> ");
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("CONT_TORQUE_SPEED"), 4),0));
            out1.println(" </td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
			out1.println(m_strContTorqueAngVelName);
			out1.println("</td>");
			out1.println(" <td height='20' align='left' class='printNormal'>Margin </td>");
			out1.println(" <td height='20' align='left'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
            out1.println("" + m_objSearchCriteria.getTolerance("CONT_TORQUE_SPEED"));
			out1.println(" % ");
			out1.println("</td>");
			out1.println(" </tr>");

			out1.println(" <tr valign='middle'>");
			out1.println(" <td width='1%' height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' class='printNormal'>Max Speed Requirement</td>");
			out1.println(" <td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
            out1.println(" <td height='20' align='left' class='printNormal'>");
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("MAX_SPEED"), 4),0));
            out1.println(" </td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
			out1.println(m_strMaxAngVelName);
			out1.println("</td>");
			out1.println(" <td height='20' align='left' class='printNormal'>Margin </td>");
			out1.println(" <td height='20' align='left'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
            out1.println("" + m_objSearchCriteria.getTolerance("MAX_SPEED") + "");
			out1.println(" % ");
			out1.println("</td>");
			out1.println(" </tr>");

			out1.println(" <tr valign='middle'>");
			out1.println(" <td width='1%' height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' class='printNormal'>Rotor Inertia </td>");
			out1.println(" <td width='1%' height='20'><strong><font size='2'>:</font></strong></td>");
            out1.println(" <td height='20' align='left' class='printNormal'>");
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("ROTOR_INERTIA"), 11),0));
            out1.println(" </td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
			out1.println(m_strInertiaName);
			out1.println("</td>");
			out1.println(" <td height='20' align='left'class='printNormal' >Margin </td>");
			out1.println(" <td height='20' align='left'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td height='20' align='left' class='printNormal'>");
            out1.println("" + m_objSearchCriteria.getTolerance("ROTOR_INERTIA"));
			out1.println(" % ");
			out1.println("</td>");
			out1.println(" </tr>");
			out1.println(" <tr valign='middle'>");
			out1.println(" <td height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20'>&nbsp;</td>");
			out1.println(" <td height='20' align='left' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' align='left' class='printNormal'>&nbsp;</td>");
			out1.println(" <td height='20' align='left'class='printNormal' >&nbsp;</td>");
			out1.println(" <td height='20' align='left'>&nbsp;</td>");
			out1.println(" <td height='20' align='left' class='printNormal'>&nbsp;</td>");
			out1.println(" </tr>");
			out1.println("</table>");
			
			// The grey background cell behind a table with cellspacing 1 makes the gaps show as
			// thin grey grid lines around each white row.
			out1.println("<table width='98%'  border='0' align='center' cellpadding='0' cellspacing='0'>");
			out1.println("<tr>");
			out1.println("<td bgcolor='#B7B7B7'>");
			out1.println("<table width='100%'border='0' align='center' cellpadding='0' cellspacing='1' class='printNormal'>");
			out1.println("<tr bgcolor='#CCCCCC'>");
			out1.println("<td height='30' colspan='7' align='center'class='printHeadUpperCase'><font size='3'>Solution List</font></td>");
			out1.println("</tr>");
			out1.println("<tr bgcolor='#CCCCCC'>");
			out1.println("<td width='3%' align='center' bgcolor='#CCCCCC'><strong>SNo.</strong></td>");
			out1.println("<td width='19%' align='center' ><strong>Motor Model</strong></td>");
			out1.println("<td width='19%' align='center' ><strong>Amplifier Model</strong></td>");
			out1.println("<td width='11%' align='center' ><strong>Voltage </strong> <div><strong>( Volt )</strong></div></td>");
			// Column headers carry the current unit names, so the values in each row must be
			// converted with the same arguments.
			out1.println("<td width='18%' align='center' ><strong>Peak Torque Available </strong> <div><strong>(");
			out1.println(m_strPeakTorqueName);
			out1.println(")</strong></div></td>");
			out1.println("<td width='18%' align='center' ><strong>Cont. Torque Available</strong> <div><strong>(");
			out1.println(m_strContTorqueName);
			out1.println(")</strong></div></td>");
			out1.println("<td width='12%' align='center' ><strong>Max Speed</strong> <div><strong>(");
			out1.println(m_strMaxAngVelName);
			out1.println(")</strong></div></td>");
			out1.println("</tr>");
			 // Every index from 0 up to TotalSolutionCount is visited; filtering happens inside
			 // the loop.
			 intSolutionArraySize = m_objSelector.TotalSolutionCount;
			 objTempSolution = null;
             intCount = 0;
             for (intIndex = 0; intIndex < intSolutionArraySize; intIndex++)
             {
				 objTempSolution = (SystemSizingSolution)m_objSelector.getSolution(intIndex);
                 // A solution is skipped only when the page is showing the valid list
                 // (m_intSolutionIndex equals SHOW_LIST_VALID) and that solution's SelectedStatus
                 // is 2; in any other list mode every solution is printed.
                 if (!((m_intSolutionIndex == SHOW_LIST_VALID) && (objTempSolution.SelectedStatus == 2)))
                 {
				   fltTempPeakTorque = objTempSolution.AvailablePeakPoint.YValue;
					out1.println("<tr height='20' bgcolor='#FFFFFF'>");
					out1.println("<td align='center'>");
					// The serial number comes from intCount, not intIndex, so skipped solutions
					// leave no gaps. E.g. with four solutions and index 1 skipped, rows are
					// numbered 1, 2, 3 for indices 0, 2, 3.
					out1.println(""+(intCount + 1)+"");
					out1.println("</td>");
					out1.println("<td align='center'>");
					out1.println(objTempSolution.getParameter("MOTORMODEL").StringValue);
					out1.println("</td>");
					out1.println("<td align='center'>");
					out1.println(objTempSolution.getParameter("DRIVEMODEL").StringValue);
					out1.println("</td>");
					out1.println("<td align='center'>");
					// Voltage is printed as stored text; the header already says Volt, so no
					// suffix is added.
					out1.println(objTempSolution.getParameter("SYS_VOLTAGE").StringValue);
					out1.println("</td>");
					out1.println("<td align='center'>");
                    // Each solution's available peak and continuous torque come from its own
                    // available points, converted like the single-solution page.
                    out1.println(GetFormattedString(convertToUserSelected(objTempSolution.AvailablePeakPoint.YValue, 10),0));
					out1.println("</td>");
					out1.println("<td align='center'>");
                    out1.println(GetFormattedString(convertToUserSelected(objTempSolution.AvailableContinuousPoint.YValue, 10), 0));
					out1.println("</td>");
					out1.println("<td align='center'>");
                    // Max Speed is the solution's RATED_SPEED, matching the Max Speed Available
                    // row of the detailed page.
                    out1.println(GetFormattedString(convertToUserSelected(objTempSolution.getSIValue("RATED_SPEED"), 4), 0));
					out1.println("</td>");
					out1.println("</tr>");
					// Incremented only for printed rows, which keeps the serial numbers
					// consecutive.
					intCount = intCount + 1;
                  }
				
				}
			
            // Closes the solution table and its grey wrapper cell.
            out1.println("</table>");
			out1.println("</td>");
			out1.println("</tr>");
            out1.println("<tr><td>&nbsp;</td></tr>");
            out1.println("</table>");
            out1.println("</body></html>");
			out1.closeFile();
        }
		/// <summary>
		/// Generates Style Sheet for PrintPage
		/// </summary>
		public override void generateStyleSheet()
		{
			// Writes the script and CSS into the head. Both body methods call it, and both rely on
			// startFloat and the printHidden and printNormal classes it defines.
			out1.println("<script language='JavaScript'>");
			out1.println("function startFloat()");
			out1.println("{");
			// Re-runs rePositionLayer every 30 milliseconds for as long as the page stays open.
			out1.println("\twindow.setInterval('rePositionLayer()', 30);");
			out1.println("}");
			out1.println("function rePositionLayer()");
			out1.println("{");
			// Keeps the bar 10 pixels below the current scroll position and 300 pixels in from the
			// right edge of the window; document.all and pixelTop are older Internet Explorer DOM
			// features.
			out1.println("\tdocument.all.floatLayer.style.pixelTop = document.body.scrollTop + 10;");
			out1.println("\tdocument.all.floatLayer.style.pixelLeft = document.body.clientWidth - 300;");
			out1.println("}");
			out1.println("</script>");
			// Screen classes: printNormal for plain cells, the printHead classes for bold
			// headings, printTableHead for smaller bold table headers, myBorder for the floating
			// bar's outline.
			out1.println("<style type='text/css'>");
			out1.println(".smalltxt{");

			out1.println("\tfont-family: Arial, Helvetica, sans-serif; ");
			out1.println("\tfont-size: 10pt;");
			out1.println(" }");
	
			out1.println(".printNormal{");
			out1.println("\tfont-family: Arial, Helvetica, sans-serif; ");
			out1.println("\tfont-size: 10pt;");
			out1.println(" }");
	
			out1.println(" .printHeadMixedCase{");
			out1.println("\tfont-family: Arial, Helvetica, sans-serif; ");
			out1.println("\tfont-size: 10pt;");
			out1.println("\tfont-weight: bold;");
			out1.println(" }");
			out1.println(" .printHeadUpperCase{");
			out1.println("\tfont-family: Arial, Helvetica, sans-serif; ");
			out1.println("\tfont-size: 10pt;");
			out1.println("\tfont-weight: bold;");
			out1.println("\ttext-transform: uppercase; ");
			out1.println(" }");
			out1.println(".printTableHead{");
			out1.println("\tfont-family: Arial, Helvetica, sans-serif; ");
			out1.println("\tfont-size: 8pt;");
			out1.println("\tfont-weight: bold;}");
			out1.println(".myBorder {");
			out1.println("\tborder: 1px solid #000000;");
			out1.println("\t}");
			out1.println("</style>\t");
			// A style block limited to print media, so printHidden cells vanish only when the page
			// is printed.
			out1.println("\t<STYLE media=print>");
			out1.println("\t.printHidden { DISPLAY: none }");
			out1.println("\t</STYLE>");


			// printNormal2 is the bold 10pt class used for the Motor, Drive and Line Voltage rows
			// at the top of the detailed results.
			out1.println(" <style type='text/css'>");
			out1.println(" .printHidden1 {DISPLAY: none }");
			out1.println(" .printNormal2{");
			out1.println(" font-family: Arial, Helvetica, sans-serif;");
			out1.println(" font-size: 10pt;");
			out1.println(" font-weight: bold;}");
			out1.println("</style>");
		}	
		public virtual void generateQSEntryPage()
		{
			//Page 2
			out1.println("<tr>");
			// Writes rows into the outer table opened by generateBody, so it must run after that
			// table is opened and before it is closed.
			out1.println("<td height='25'><hr></td>");
			out1.println("</tr>");
			out1.println("<tr>");
			out1.println("<td><table width='100%' border='0' cellspacing='2' cellpadding='2'>");
			out1.println(" <tr>");
			out1.println("<td colspan='1'></td>");
			// Section heading; the heading cell spans 8 columns, matching the eight cells of each
			// parameter row below.
			out1.println("<td class ='printHeadUpperCase' height='25' colspan='8'>");
			out1.println("<strong><img src='Images/gauge_print_ico.gif' width='21' height='21' align='absmiddle' >");
            out1.println("&nbsp;&nbsp;Performance Parameters</strong>");
			out1.println(" </td>");
			out1.println(" </tr>");
			out1.println("<tr>");
			out1.println("<td colspan='8'><img src='images/blackdot.gif' width='100%' height='1' border='0' align='top'></td>");
			out1.println("</tr>");
			
			out1.println("<tr align='center'>");
			out1.println("<td height='5' colspan='8' valign='top'>");
			out1.println("</tr>");

			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25'>&nbsp;</td>");
			out1.println(" <td width='25%' height='25'class='printNormal'>Peak Torque</td>");
			out1.println("<td width='1%' height='25'><strong><font size='2'>:</font></strong></td>");
			out1.println(" <td height='25' align='left'class='printNormal'>");
            // Same SI-to-user conversion and argument as the results section, so entry and result
            // values line up.
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("PEAK_TORQUE"), 10), 0));
			out1.println("</td>");
			out1.println("<td height='25' align='left' >&nbsp;</td>");
			out1.println("<td width='7%' height='25' align='left' class='printNormal' nowrap>"); 
			out1.println(m_strPeakTorqueName);
			out1.println("</td>");
			out1.println("<td width='1%' height='25' align='left'>&nbsp;</td>");
			// The margin cell starts with a literal "-" and ends with "%", so a stored tolerance
			// of 10 reads "-10%".
			out1.println("<td width='54%' height='25' align='left'class='printNormal'>-");
			out1.println(""+m_objSearchCriteria.getTolerance("PEAK_TORQUE")+"");
			out1.println("%</td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td height='25' class='printNormal'>Speed at Peak Torque </td>");
			out1.println("<td width='1%' height='25'><strong><font size='2'>:</font></strong></td>");
			out1.println("<td height='25' align='left' class='printNormal'>");
            // The speed rows use the speed conversion argument and the speed unit names, unlike
            // the torque rows.
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("PEAK_TORQUE_SPEED"), 4), 0));
			out1.println("</td>");

			out1.println("<td height='25' align='left' ></td>");
			out1.println("<td height='25' align='left' class='printNormal' nowrap>"); 
			out1.println(m_strPeakTorqueAngVelName);
			out1.println("</td>");
			out1.println("<td height='25' align='left'></td>");
			out1.println("<td height='25' align='left' class='printNormal'>-");
			out1.println(""+m_objSearchCriteria.getTolerance("PEAK_TORQUE_SPEED")+"");
			out1.println("%</td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td height='25' class='printNormal'>Cont Torque </td>");
			out1.println("<td width='1%' height='25'><strong><font size='2'>:</font></strong></td>");
			out1.println("<td height='25' align='left' class='printNormal'>");
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("CONT_TORQUE"), 10), 0));
			out1.println("</td>");
			out1.println("<td height='25' align='left' ></td>");
			out1.println("<td height='25'align='left' class='printNormal' nowrap>");
			out1.println(m_strContTorqueName);
			out1.println("</td>");
			out1.println("<td height='25' align='left'></td>");
			out1.println("<td height='25' align='left' class='printNormal'>-");
			out1.println(""+m_objSearchCriteria.getTolerance("CONT_TORQUE")+"");
			out1.println("%</td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td height='25' class='printNormal'>Speed at Cont Torque </td>");
			out1.println("<td width='1%' height='25'><strong><font size='2'>:</font></strong></td>");
			out1.println("<td height='25' align='left' class='printNormal'>");
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("CONT_TORQUE_SPEED"), 4), 0));
			out1.println("</td>");
			out1.println("<td height='25' align='left' ></td>");
			out1.println("<td height='25' align='left' class='printNormal' nowrap>");
			out1.println(m_strContTorqueAngVelName);
			out1.println("</td>");
			out1.println("<td height='25' align='left'></td>");
			out1.println("<td height='25' align='left' class='printNormal'>-");
			out1.println(""+m_objSearchCriteria.getTolerance("CONT_TORQUE_SPEED")+"");
			out1.println("%</td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td height='25' class='printNormal'>Max Speed </td>");
			out1.println("<td width='1%' height='25'><strong><font size='2'>:</font></strong></td>");
			out1.println("<td height='25' align='left' class='printNormal'>");
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("MAX_SPEED"), 4), 0));
			out1.println("</td>");
			out1.println("<td height='25' align='left' ></td>");
			out1.println("<td height='25' align='left' class='printNormal' nowrap>");
			out1.println(m_strMaxAngVelName);
			out1.println("</td>");
			out1.println("<td height='25' align='left'></td>");
			out1.println("<td height='25' align='left' class='printNormal'>-");
			out1.println(""+m_objSearchCriteria.getTolerance("MAX_SPEED")+"");
			out1.println("%</td>");
			out1.println("</tr>");
			
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td height='25' class='printNormal'>Rotor Inertia </td>");
			out1.println("<td width='1%' height='25'><strong><font size='2'>:</font></strong></td>");
			out1.println("<td height='25' align='left' class='printNormal'>");
            // Rotor inertia uses the inertia argument and m_strInertiaName.
            out1.println(GetFormattedString(convertToUserSelected(m_objSearchCriteria.getSIValue("ROTOR_INERTIA"), 11), 0));
			out1.println("</td>");
			out1.println("<td height='25' align='left' ></td>");
			out1.println("<td height='25' align='left' class='printNormal' nowrap>");
			out1.println(m_strInertiaName);
			out1.println("</td>");
			out1.println("<td height='25' align='left'></td>");
			out1.println("<td height='25' align='left' class='printNormal'>-");
			out1.println(""+m_objSearchCriteria.getTolerance("ROTOR_INERTIA")+"");
			out1.println("%</td>");
			out1.println("</tr>");
			out1.println("<tr>");
			out1.println("<td colspan='8' valign='top' height='4'></td>");
			out1.println("</tr>");
			out1.println("</table></td>");
			out1.println("</tr>");
			out1.println("<tr>");
			out1.println("<td height='25'>&nbsp;</td>");
			out1.println("</tr>");
			out1.println("<tr>");
			out1.println("<td><table width='100%' border='0' cellspacing='2' cellpadding='2'>");
			out1.println("<tr>");
            out1.println("<td colspan='1'></td>");
			// Family Selection echoes the amplifier family, motor series, voltage and brake
			// choices as plain text from the criteria.
			out1.println("<td colspan='3' align='left' valign='middle' height='25'>");
			out1.println("<img src='Images/motor_ico.gif' width='21' height='21' align='absmiddle'>");
			out1.println("<font class='printHeadUpperCase' >&nbsp;&nbsp;Family Selection</font></td>");
			out1.println("</tr>");
			out1.println("<tr>");
			out1.println("<td colspan='4'><img src='images/blackdot.gif' width='100%' height='1' border='0' align='top'></td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td width='25%' height='25' class='printNormal'>Amplifier Family</td>");
			out1.println("<td width='1%' height='25'><font size='2'><strong>:</strong></font></td>");
			out1.println("<td width='73%' height='25'  align='left' class='printNormal'>");
			out1.println(m_objSearchCriteria.getStringValue("AMP_FAMILY_TEXT")+"");
			out1.println("</td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td width='25%' height='25' class='printNormal'>Motor Series </td>");
			out1.println("<td width='1%' height='25'><font size='2'><strong>:</strong></font></td>");
			out1.println("<td height='25' align='left' class='printNormal'>");
			out1.println(m_objSearchCriteria.getStringValue("MOTOR_FAMILY_TEXT")+"");
			out1.println("</td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td width='25%' height='25' class='printNormal'> Line Voltage </td>");
			out1.println("<td width='1%' height='25'><font size='2'><strong>:</strong></font></td>");
			out1.println("<td height='25' align='left' class='printNormal'>");
			out1.println(m_objSearchCriteria.getStringValue("VOLTAGE_TEXT")+"");
			out1.println("</td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'>");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td width='25%' height='25' class='printNormal'>Brake</td>");
			out1.println("<td width='1%' height='25'><font size='2'><strong>:</strong></font></td>");
			out1.println("<td height='25' align='left' class='printNormal'>");
			// WITH_BRAKE is printed as stored; generateBody compares the same value with "Yes" to
			// choose its inertia key.
			out1.println(m_objSearchCriteria.getStringValue("WITH_BRAKE")+"");
			out1.println("</td>");
			out1.println("</tr>");
			out1.println("</table></td>");
			out1.println("</tr>");
			out1.println("<tr>");
			out1.println("<td height='25'>&nbsp;</td>");
			out1.println("</tr>");
			out1.println("<tr>");
			// Motor/Amplifier Model section, again echoing criteria text rather than the chosen
			// solution.
			out1.println("<td><table width='100%' border='0' cellspacing='2' cellpadding='2' align='center'>");
			out1.println("<tr>");
            out1.println("<td colspan='1'></td>");
			out1.println("<td colspan='3' align='left' valign='middle' height='25'>");
			out1.println("<img src='Images/motor_ico.gif' width='21' height='21' align='absmiddle'>");
			out1.println("<font class='printHeadUpperCase' >&nbsp;&nbsp;Motor/Amplifier Model</font></td>");
			out1.println("</tr>");
			out1.println("<tr>");
			out1.println("<td colspan='4'>");
			out1.println("<img src='images/blackdot.gif' width='100%' height='1' border='0' align='top'></td>");
			out1.println("</tr>");
			out1.println("<tr valign='middle'> ");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td width='25%' height='25' class='printNormal'>Motor Model </td>");
			out1.println("<td width='1%' height='25'><font size='2'><strong>:</strong></font></td>");
			out1.println("<td height='25'  align='left' class='printNormal'>");
			out1.println(m_objSearchCriteria.getStringValue("MOTOR_MODEL_TEXT")+"");
			out1.println("</td>");
			out1.println("</tr>");
			out1.println(" <tr valign='middle'> ");
			out1.println("<td width='1%' height='25' class='printNormal'>&nbsp;</td>");
			out1.println("<td height='25' class='printNormal'>Amplifier Model</td>");
			out1.println("<td width='1%' height='25'><font size='2'><strong>:</strong></font></td>");
			out1.println("<td height='25' align='left' class='printNormal'>");
			out1.println(m_objSearchCriteria.getStringValue("AMP_MODEL_TEXT")+"");
			out1.println("</td>");
			out1.println("</tr>");
			out1.println("</table></td>");
			out1.println("</tr>");
			// Closes only the inner tables opened here; the outer table from generateBody stays
			// open for the results.
			out1.println("</table>");
		}

        /// <summary>
        /// Loads feedback data for the current motor and writes the FEEDBACK DEVICES heading plus a
        /// table with one row per feedback device: name, resolution at motor and load, and torque
        /// derating without and with brake.
        /// </summary>
        private void doFeedback()
        {
            string strCurrentMotorName = "";

            strCurrentMotorName = getCurrentMotorName();

            // The motor name is wrapped in the MotorPartSTART/MotorPartEND markers before being
            // passed to the feedback object as its page data.
            string strTempString = "MotorPartSTART" + strCurrentMotorName + "MotorPartEND";

            // setPageData must run before GetFeedbackData below, since the fetch reads the motor
            // set here.
            m_objFeedback.setPageData(strTempString);

            out1.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");
            out1.println("  \t<tr> ");
            out1.println("  \t\t<td width = '1%'>&nbsp;</td>");
            out1.println("  \t\t<td height='30' colspan='6'>");
            out1.println("  \t\t\t<font size='2' face='Arial, Helvetica, sans-serif'><strong><img src='Images/Shunt_icon.gif' width='20' height='20'>&nbsp; FEEDBACK DEVICES</strong></font>  ");
            out1.println("  \t\t</td>");
            out1.println("  \t</tr>");
            out1.println("  \t\t<td colspan='7'><img src='images/blackdot.gif' width='100%' height='1' border='0' align='top'></td>");
            out1.println("  \t</tr>");
            out1.println("  \t<tr> ");
            out1.println("  \t\t<td colspan='7' valign='top' height='5'></td>");
            out1.println("  \t</tr>");
            out1.println("  \t<tr> ");
            out1.println("  \t\t<td colspan='7' valign='top' class='printNormal'><b>Feedback Details</b></td>");
            out1.println("  \t</tr>");
            out1.println("  \t<tr> ");
            out1.println("  </table>");
            out1.println("  ");
            // Two-row header: the first row spans the derating columns, the second splits them
            // into encoder-only and encoder-with-brake.
            out1.println("  <table width='95%' border='1' align='center' cellpadding='2' cellspacing='0' bordercolor='#DDDDDD' dwcopytype='CopyTableRow'>");
            out1.println("  \t<tr class='printTableHead' id='ExtRow' name='ExtRow' bgcolor='#CCCCCC'>");
            out1.println("  \t\t<td height='22' rowspan='2' bordercolor='#999999'>Feedback Type</td>");
            out1.println("  \t\t<td height='22' rowspan='2' bordercolor='#999999'><div align='center'>Resolution (Counts/rev)<br>");
            out1.println("  \t\t[at motor output]</div></td>");
			out1.println("  \t<td rowspan='2' bordercolor='#999999'><div align='center'>Resolution&nbsp;");           
			
			// Exceptions from fetching or preparing the feedback data are caught and ignored, so
			// the header is still written and the row loop uses whatever the feedback object
			// holds.
			try
			{
				//Get Feedback Information
				m_objFeedback.GetFeedbackData();
				m_objFeedback.SetFeedbackOutput();
			}
			catch(Exception ex)
			{
			}

			// An empty unit name gives "(Counts/rev)"; otherwise the name is inserted, e.g. a unit
			// "mm" gives "(Counts/mm)".
			if(m_objFeedback.GetUnitName().Equals(""))
				out1.println("(Counts/rev)");
			else
                out1.println("(Counts/" + m_objFeedback.GetUnitName() +")");
			
            out1.println("  \t\t<br>[at load output]</div></td>");
            out1.println(" <td colspan='2' align='center' valign='middle' bordercolor='#999999'>Derating factor (");
			out1.println(m_strContTorqueName);
			out1.println(")");
            out1.println("</td>");
            out1.println("  \t</tr>");
            out1.println("  <tr class='printTableHead' id='ExtRow' name='ExtRow' bgcolor='#CCCCCC'>");
            out1.println("  <td width='23%' align='center' valign='middle' bordercolor='#999999'>Encoder only</td>");
            out1.println("  <td width='23%' align='center' valign='middle' bordercolor='#999999'>Encoder and Brakes </td>");
            out1.println("  </tr>");
            // Counts from 1 up to and including GetFeedbackCount(), so the feedback arrays are
            // read from index 1 and index 0 is never printed. A count of 0 gives a header-only
            // table.
            for (int iCounter = 1; iCounter <= m_objFeedback.GetFeedbackCount(); iCounter++)
            {

                out1.println("  \t<tr> ");
				out1.println("  \t\t<td width='19%' height='22'><font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'>&nbsp;" + m_objFeedback.strEncoderName[iCounter] + "</font></td>");
                out1.println("  \t\t<td width='17%' height='22' align='center'> <font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt' color='#0000BB'>&nbsp; ");
                out1.println("  \t\t</font><font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");
                // A resolution of 0 is shown as "NA" instead of a formatted zero; the load-side
                // value below follows the same rule.
                if(m_objFeedback.Encoder[iCounter] == 0)
                	out1.println("NA");
                else
                	out1.println(GetFormattedString(m_objFeedback.Encoder[iCounter],0));
                out1.println("  \t\t</font>");
                out1.println("  \t\t</td>");
                out1.println("  \t\t<td width='18%' height='22' align='center'>");
                out1.println("  \t\t<font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");
                if(m_objFeedback.EncoderRefl[iCounter] == 0)
                	out1.println("NA");
                else
                	out1.println(GetFormattedString(m_objFeedback.EncoderRefl[iCounter],0));
                out1.println("  \t\t</font>");
                out1.println("  \t\t</td>");
                out1.println("  <td align='center'>");
                out1.println("  \t\t<font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");
                // Exceptions from converting or formatting the derating values are swallowed. If
                // the first conversion throws, the with-brake cell is never opened, yet the
                // closing tags after the catch are still written.
                try
                {
					UnitConverter objUnitConverter = new UnitConverter();
					// Converts the stored derating from the feedback object's database torque unit
					// to the default unit for the same quantity; both calls pass 10 as the
					// quantity.
					out1.println(GetFormattedString(objUnitConverter.ConvertUnit(m_objFeedback.EncoderDerateWithoutBrake[iCounter],10,m_objFeedback.DB_TORQUE_UNIT_ID, 10, UnitSelection.getDefaultUnitID(10)), 0));
					out1.println("  \t\t</font>");
					out1.println("  \t\t</td>");
					out1.println("  <td align='center'>");
					out1.println("  \t\t<font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");
					// Same conversion for the with-brake derating, written into the second
					// derating column.
					out1.println(GetFormattedString(objUnitConverter.ConvertUnit(m_objFeedback.EncoderDerateWithBrake[iCounter],10,m_objFeedback.DB_TORQUE_UNIT_ID, 10, UnitSelection.getDefaultUnitID(10)), 0));
				}
                catch(Exception ex)
                {
                }
                // These closing tags are outside the try, so every row is ended even after a
                // caught exception.
                out1.println("  \t\t</font>");
                out1.println("  \t\t</td>");
                out1.println("  \t</tr>");
            }
            out1.println("  </table>\t\t");
        }
        
		/// <summary>
		/// Writes the SHUNT PARAMETERS heading, the drive, motor and line-voltage details, and a
		/// table of the external shunts listed in the solution's amplifier data.
		/// </summary>
		private void doShunt(SystemSizingSolution objTempSolution)
        {
            quavavia.shunt.AmplifierData myAmpData = null;
			
            out1.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");
            out1.println("  <tr> ");
            out1.println("    <td width = '1%'>&nbsp;</td>");
            out1.println("    <td height='30' colspan='6'><font size='2' face='Arial, Helvetica, sans-serif'><strong><img src='Images/Shunt_icon.gif' width='20' height='20'>");
            out1.println("      &nbsp; SHUNT PARAMETERS</strong></font>  ");
            out1.println("  </td></tr>");
            out1.println("  <tr> ");
            out1.println("<td colspan='7'><img src='images/blackdot.gif' width='100%' height='1' border='0' align='top'></td>");
            out1.println("  </tr>");
            out1.println("  </table>");
			// AmplifierData is read once and used for both the drive voltage lines and the shunt
			// list, so a null here throws at the first voltage call.
			myAmpData = objTempSolution.AmplifierData;
			
			
		
 out1.println(" <tr>");
            
            out1.println("<td><table width='99%' border='0' align='right' cellpadding='2' cellspacing='2'>");
            
			out1.println("<tr valign='middle'>");
			out1.println("<td height='25' colspan = '5' class='printNormal'><b>Application Details</b></td>");
            out1.println(" </tr>");
			
			out1.println("<tr valign='middle'> ");
			out1.println("<td width='24%' height='25' class='printNormal'>Drive</td>");
			out1.println("<td width='1%' height='25'><font size='2'><strong>:</strong></font></td>");
			out1.println(" <td width='74%' height='25' colspan='3' align='left' class='printNormal'>");
			out1.println(objTempSolution.getParameter("DRIVEMODEL").StringValue);
			out1.println("- rated");
			// Voltage rating and setting come from the amplifier data and are printed with their
			// default integer-to-string conversion.
			out1.println(""+ myAmpData.getm_intVoltageRating() +"");
			out1.println(" VAC set at ");
			out1.println(""+myAmpData.getm_intVoltageSetting()+"");
            out1.println(" </td>");                            
			out1.println("</tr>");
			
			out1.println("<tr valign='middle'> ");
			out1.println("<td height='25' class='printNormal'>Motor</td>");
			out1.println("<td width='1%' height='25'><font size='2'><strong>:</strong></font></td>");
			out1.println("<td height='25' colspan='3' align='left' class='printNormal'>");
			out1.println(objTempSolution.getParameter("MOTORMODEL").StringValue);
			out1.println("- rated");
				// Casting to int drops the fraction, so a rating of 230.7 prints as 230.
				out1.println(""+(int)(objTempSolution.getParameter("MOTOR_VOLTAGERATING").FloatValue)+"");
			out1.println(" VAC ");
			out1.println(" </td>");                            
			out1.println("</tr>");
			   
			out1.println("<tr valign='middle'> ");
			out1.println("<td height='25' class='printNormal'>Line Voltage</td>");
			out1.println("<td width='1%' height='25'><font size='2'><strong>:</strong></font></td>");
			out1.println("<td height='25' colspan='3' align='left' class='printNormal'>");
			// Line voltage is the solution's SYS_VOLTAGE text, as in generateBody.
			out1.println(objTempSolution.getParameter("SYS_VOLTAGE").StringValue);
			out1.println(" VAC ");
			out1.println(" </td>");                            
			out1.println("</tr>");

			out1.println("<tr>");
			out1.println("<td colspan='5'>&nbsp;</td>");
			out1.println("</tr>");

			out1.println("<tr valign='middle'>");
			out1.println("<td height='25' colspan = '5' class='printNormal'><b>External Shunt(s) Available</b></td>");
			out1.println(" </tr>");
			out1.println("<tr>");
			out1.println("<td colspan = '5' valign='top' class='printNormal'><table width='100%'  border='0' cellpadding='0' cellspacing='0'>");
			out1.println("<tr>");
			out1.println("<td width='7%'>&nbsp;</td>");
			// Two-row header: Power Capacity spans the Continuous and Peak columns in the second
			// row.
			out1.println("<td><table border='1' cellpadding='2' cellspacing='0' width='100%'>");                            
			out1.println("<tr class='printTableHead' id='ExtRow' name='ExtRow'>");
			out1.println("<td height='15' rowspan='2' align='center'>S.No.</td>");
			out1.println("<td rowspan='2' align='center'>Part Number</td>");
			out1.println("<td height='15' rowspan='2' align='center' >Resistance (Ohm)</td>");
			out1.println("<td height='15' colspan='2' align='center'>Power Capacity (kW)</td>");
			out1.println("</tr>");
			out1.println("<tr name='ExtRow' id='ExtRow'>");
			out1.println("<td height='7' align='center' class='printTableHead'>Continuous</td>");
			out1.println("<td  height='7' align='center'class='printTableHead'>Peak</td>");
			out1.println("</tr>");
			// Scratch value reused for both power columns; it is overwritten before each use.
			float temperator = 0;

			// A null array throws at Length below; an empty array leaves the table with only its
			// header rows.
			quavavia.shunt.ShuntData[] mySh = myAmpData.getm_arrExternalShunts();
			for(int i=0;i<mySh.Length;i++)
			{
				out1.println("<tr class='printNormal'> ");
				// Numbering starts at 1 and is followed by a period, e.g. "1.".
				out1.println("<td align='center'>"+(i+1)+".</td>");
				out1.println("<td>"+mySh[i].getm_strPartnumber()+"</td>");
				out1.println("<td align='center'>"+mySh[i].getm_fltResistance()+"</td>");
				temperator = (mySh[i].getm_fltContPowerCapacity());
				// Dividing by 1000 puts the capacity on the kW scale named in the header; e.g.
				// 1500 prints as 1.5. The float is written with its default string conversion, not
				// GetFormattedString.
				temperator /= 1000;
				out1.println("<td align='center'>"+temperator+"</td>");
				temperator = mySh[i].getm_fltPeakPowerCapacity();       
				temperator /= 1000;
				// The peak capacity is scaled by 1000 in the same way before being written.
				out1.println("<td align='center'>"+temperator+"</td>");
				out1.println("</tr>");
			}

        }
		
		/// <summary>
		/// The only setter for m_strPrintPageType and so the way to choose which layout
		/// generateHTML writes; the value is stored as given, so it must match one of the exact
		/// strings generateHTML tests.
		/// </summary>
		public virtual void setPrintPageType(string strPageType)
		{
			m_strPrintPageType = strPageType;
		}
		
	}
}
