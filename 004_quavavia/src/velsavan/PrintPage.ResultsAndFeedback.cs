/*
 * Builds the RESULTS and FEEDBACK DEVICES parts of the printable HTML report, writing every line
 * of markup through out_Renamed as it goes. doResults reads the current solution, stores the
 * chosen motor inertia in the shared shunt calculator and has it compute the shunt requirement,
 * then prints the status heading, the motor, drive, voltage and shunt rows, the torque-speed image
 * with its legend, and a table of required against available figures. After a forced page break it
 * calls doFeedback, and after a second break it calls doShunt with the same solution, which
 * depends on the shunt state set up here. doFeedback passes the motor name and sizing string to
 * the shared feedback object, has it load and prepare its arrays, and prints one table row per
 * feedback entry. Unit names, the selector and the shunt and feedback objects are page fields
 * shared by both methods.
 */
using System;
using quavavia.shunt;

using quavavia.feedback;
using sellaro.units;

namespace quavavia.velsavan
{	
	/// <summary>
	/// Summary description for PrintPage.
	/// </summary>
	public partial class PrintPage : ResultsPage
	{		
		/// <summary>
		/// Writes the RESULTS section, then the feedback-device page and then the shunt page, each
		/// after a forced page break. If the current solution cannot be read, it writes a short "no
		/// solution" table instead and stops, so the feedback and shunt pages are not written
		/// either.
		/// </summary>
		private void doResults()
		{	
			// Stays null only when the try block fails. If getCurrentSolution returns null,
			// reading AmplifierData throws, the catch writes the fallback table and returns, so
			// all code after the try sees a non-null solution.
			SystemSizingSolution objSolution = null;
			
			// Declared outside the try so the External Shunt row further down can pass
			// getShuntAvailabliltyMessage the same amplifier data that computeShuntRequirement
			// received.
			AmplifierData amplifierData = null;
			
			
			// Default heading text, replaced only by the status check after the try block.
			String strMessage = "Solution Accepted";
		
			// Only assigned and read inside the try block, as the voltage argument to
			// computeShuntRequirement.
			int syspeakVoltage;

			// Reading the solution, selecting the inertia and computing the shunt requirement are
			// done together here. Any exception from these steps sends output to the fallback
			// table below.
			try 
			{
				// Any exception thrown from here to the end of the try block, including a failed
				// parameter lookup, ends in the fallback table rather than a partial results page.
				objSolution = getCurrentSolution();

				amplifierData = objSolution.AmplifierData;

				// The cast to int drops the fraction of the system voltage before it reaches the
				// shunt calculation. For example, 230.9 becomes 230.
				syspeakVoltage = (int)(objSolution.getParameter("SYS_VOLTAGE").FloatValue);							
			
				// Holds the parameter key that getSIValue reads the inertia from, not the inertia
				// value itself.
				String strInertia=null;
										
				// With a brake, the shunt calculation uses the brake motor's inertia. The "Motor
				// Inertia" row further down always prints MOTOR_INERTIA, so the two figures can
				// differ.
				if(m_objSelector.hasBrake())
					strInertia = "MOTOR_INERTIA_BRAKE";
				else					
					strInertia = "MOTOR_INERTIA";					
			
				// The motor inertia must be set before computeShuntRequirement runs, because that
				// call uses it. The result is read again later by getShuntAvailabliltyMessage and
				// doShunt.
				m_objShuntCalc.setm_fltMotorInertia(objSolution.getSIValue(strInertia));
				
				// Receives the truncated integer voltage, while the Line Voltage row below prints
				// the parameter's StringValue, so the printed voltage can carry a fraction that
				// the calculation did not use.
				m_objShuntCalc.computeShuntRequirement(amplifierData, syspeakVoltage);			
			}
			catch (Exception e) 
			{
				
				// The failure reason goes into an HTML comment, so it is in the page source but
				// not in the printed report.
				out_Renamed.println("<!--Caught Exception getting current solution(doResults). Reason:"+ e.Message+"-->");
				
				// The fallback table repeats the RESULTS heading and the separator line but has no
				// accepted or rejected status, because no solution status could be read.
				out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");
				out_Renamed.println("  <tr> ");
				
				
				
				out_Renamed.println("    <td >&nbsp;</td>");
				
				// Same heading cell as the normal path: an icon followed by the bold RESULTS
				// title, spanning the six columns after the blank first cell.
				out_Renamed.println("    <td height='30' colspan='6'><font size='2' face='Arial, Helvetica, sans-serif'><strong><img src='Images/graph_print_ico.gif' width='20' height='20'> ");
				out_Renamed.println("     &nbsp; RESULTS</strong></font>  ");
				out_Renamed.println("  </td></tr>");
				out_Renamed.println("<td colspan='7'>" + strLine + "</td>");        	
				out_Renamed.println("  </tr>");
				
				out_Renamed.println("  <tr> ");
				
				// A single centred message across all seven columns replaces every row of the
				// normal results table.
				out_Renamed.println("    <td colspan='7' align='center' class='printHeadMixedCase'> <p>No solution available for current selections.</p></td>");
				out_Renamed.println("  </tr>");
				out_Renamed.println("  </table><br>");
				// Returning here also skips generateTSImage, doFeedback and doShunt, so on failure
				// the report has no torque-speed image, feedback page or shunt page.
				return;
			}
				
			// Only status 2 changes the heading to "Solution Rejected". Every other value keeps
			// "Solution Accepted".
			int selectedStatus=objSolution.SelectedStatus;
			
			// For example, a status of 2 prints "(Solution Rejected)" in the heading, while 0, 1
			// or 3 all print "(Solution Accepted)".
			if (selectedStatus == 2)
				strMessage = "Solution Rejected";
			
			
			// This must run before the img tag below, which refers to the generated image file by
			// name.
			generateTSImage(objSolution);
			
			// Outer results table with seven columns. The first column is a narrow blank cell that
			// indents the content, and most rows span the other six.
			out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");
			out_Renamed.println("  <tr> ");			
			
			
			out_Renamed.println("    <td >&nbsp;</td>");
			
			out_Renamed.println("    <td height='30' colspan='6'><font size='2' face='Arial, Helvetica, sans-serif'><strong><img src='Images/graph_print_ico.gif' width='20' height='20'> ");
			out_Renamed.println("       &nbsp;RESULTS</strong></font>  ");
			
			 // The status follows the RESULTS title inside the same heading cell, in parentheses
			 // and in the printNormal style.
			 out_Renamed.println("\t<span class='printNormal'>(" + strMessage + ")</span>");
			out_Renamed.println("  </td></tr>");
					
			
			out_Renamed.println("  <tr> ");	
			// strLine is written as a separator row spanning all seven columns, under the heading.
			out_Renamed.println("<td colspan='7'>" + strLine + "</td>");        
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr> ");
			
			
			// An empty five-pixel row that spaces the heading away from the first data row.
			out_Renamed.println("    <td colspan='7' valign='top' height='5'></td>");
			out_Renamed.println("  </tr>");


			// The part-number row appears only when the application was loaded as a product set.
			if(NordaZaTemplate.m_strAppLoadType == NordaZaTemplate.PRODUCTSETLOAD)
			{
				// Same label, colon and value layout as the Motor and Drive rows that follow.
				out_Renamed.println("  <tr> ");

				out_Renamed.println("    <td>&nbsp;</td>");
				out_Renamed.println("    <td width='25%' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>Rotary Indexer Part Number</font></td>");
				out_Renamed.println("    <td width='1%' valign='top'><strong><font size='2' face='Arial, Helvetica, sans-serif'>:</font></strong></td>");
				out_Renamed.println("    <td valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>");
				// The part number is printed exactly as its StringValue, with no unit conversion
				// or formatting.
				out_Renamed.println(objSolution.getParameter("ROTARY_INDEXER_PN").StringValue);
				out_Renamed.println("      </font></td>");			
				out_Renamed.println("  </tr> ");
			}

			
			// Changed for Bug #5196
			out_Renamed.println("  <tr> ");
			
			// Each of the following rows has a blank indent cell, a label cell, a bold colon cell
			// and a value cell. The Line Voltage and External Shunt rows add three empty cells to
			// fill out all seven columns.
			out_Renamed.println("    <td>&nbsp;</td>");
			out_Renamed.println("    <td width='25%' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>Motor</font></td>");
			out_Renamed.println("    <td width='1%' valign='top'><strong><font size='2' face='Arial, Helvetica, sans-serif'>:</font></strong></td>");
			out_Renamed.println("    <td valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>");
			// Motor and drive models are printed as raw StringValue text.
			out_Renamed.println(objSolution.getParameter("MOTORMODEL").StringValue);
			out_Renamed.println("      </font></td>");			
			out_Renamed.println("  </tr> ");
			out_Renamed.println("  <tr> ");
			
			out_Renamed.println("    <td>&nbsp;</td>");
			out_Renamed.println("    <td width='15%' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>Drive</font></td>");
			out_Renamed.println("    <td width='1%' valign='top'><strong><font size='2' face='Arial, Helvetica, sans-serif'>:</font></strong></td>");
			out_Renamed.println("    <td valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>");
			out_Renamed.println(objSolution.getParameter("DRIVEMODEL").StringValue);
			out_Renamed.println("      </font></td>");
			out_Renamed.println("  </tr>");			
			out_Renamed.println("  <tr> ");
			out_Renamed.println("    <td>&nbsp; </td>");
			out_Renamed.println("    <td width='15%' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>Line ");
			out_Renamed.println("      Voltage</font></td>");
			out_Renamed.println("    <td width='1%' valign='top'><strong><font size='2' face='Arial, Helvetica, sans-serif'>:</font></strong></td>");
			out_Renamed.println("    <td valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>");
			// Printed from StringValue, not from the int cast used for the shunt calculation, so,
			// for example, 230.9 shows here as given while the calculation used 230.
			out_Renamed.println(objSolution.getParameter("SYS_VOLTAGE").StringValue);
			out_Renamed.println("		</font></td>");
			// Three empty cells pad this row to the seven columns of the outer table.
			out_Renamed.println("    <td width='6%' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>&nbsp;</font></td>");
			out_Renamed.println("    <td width='1%' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>&nbsp;</font></td>");
			out_Renamed.println("    <td valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>&nbsp;</font></td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr> ");
			out_Renamed.println("    <td>&nbsp; </td>");
			out_Renamed.println("    <td width='15%' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>External ");
			out_Renamed.println("      Shunt</font></td>");
			out_Renamed.println("    <td width='1%' valign='top'><strong><font size='2' face='Arial, Helvetica, sans-serif'>:</font></strong></td>");
			out_Renamed.println("    <td valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>");
			// This reports against the requirement computed in the try block, so it depends on the
			// inertia chosen there.
			out_Renamed.println(m_objShuntCalc.getShuntAvailabliltyMessage(amplifierData));
			out_Renamed.println("		</font></td>");
			out_Renamed.println("    <td width='6%' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>&nbsp;</font></td>");
			out_Renamed.println("    <td width='1%' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>&nbsp;</font></td>");
			out_Renamed.println("    <td valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>&nbsp;</font></td>");
			out_Renamed.println("  </tr>");
			// This row holds the chart: a blank indent cell, then a centred cell spanning six
			// columns with the image table and its legend.
			out_Renamed.println("  <tr> ");
			
			out_Renamed.println("    <td >&nbsp;</td>");
			out_Renamed.println("    <td colspan='6' align='center'>");
			
			// Fixed 300 by 300 bordered frame around the generated torque-speed image.
			out_Renamed.println("		<table width='300'  height='300' border='1' cellspacing='0' cellpadding='0' align='center' bordercolor = '#CCCCCC'>");
			out_Renamed.println("		  <tr> ");
			out_Renamed.println("			<td align='center'>");

			// Template 15 uses the Word image file. Template 14 and any other value use the print
			// image file.
			String strImageName = "generatedTS_print.gif";

			if(TemplatePage == 14)
				strImageName = "generatedTS_print.gif";
			else if(TemplatePage == 15)
				strImageName = "generatedTS_word.gif";
			
			// The path is relative to the page and uses the lowercase images folder, while the
			// heading icons use Images.
			out_Renamed.println("                <img src='images/" + strImageName + "' border='0'>");
			out_Renamed.println("          </td></tr>");
			out_Renamed.println("		</table>");

			// Legend table, two rows: the curve colour key on the left and the application torque
			// and speed on the right.
			out_Renamed.println("						<table width='330' border='0' align='center' cellpadding='0' cellspacing='0'>");
			out_Renamed.println("						<tr> ");
			out_Renamed.println("							<td width='80' align='left' nowrap>");
			// The red square marks the continuous curve, and the red x in the next cell marks the
			// continuous application point.
			out_Renamed.println("								<img src='images/red.gif' width='7' height='7'>&nbsp;");
			out_Renamed.println("								<font size='1' face='Arial, Helvetica, sans-serif' color='#000000'>");
			out_Renamed.println("									Cont. Curve");
			out_Renamed.println("								</font>");
			out_Renamed.println("							</td>");
			out_Renamed.println("						    <td width='5'></td>");
			out_Renamed.println("						    <td align='left' nowrap>");
			out_Renamed.println("								<font size='1' face='Arial, Helvetica, sans-serif' color='#FF0000'><strong>x</strong></font> ");
			out_Renamed.println("								<font size='1' face='Arial, Helvetica, sans-serif' color='#000000'>");
			out_Renamed.println("									Appln. Cont. Torque of");
			
			// The legend uses the same continuous and peak torque figures as the requirement rows
			// below, so the two places show the same numbers.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.ContinuousPoint.YValue, 10), 0));			
			out_Renamed.println(" ");			
			out_Renamed.println(getHtmlStringForUnit(m_strTorqueName));			

			out_Renamed.println(" at ");
			// Speed is converted with kind 4, the same kind used for MaxSpeed and RATED_SPEED in
			// the requirements table.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.ContinuousPoint.XValue, 4), 0 ));			
			out_Renamed.println(" ");
			out_Renamed.println(getHtmlStringForUnit(m_strAngVelName));			
			out_Renamed.println("								</font>");
			out_Renamed.println("							</td>");
			out_Renamed.println("						</tr>");
			out_Renamed.println("						<tr> ");
			out_Renamed.println("							<td width='80' align='left' nowrap>");
			out_Renamed.println("							");
			out_Renamed.println("							<font size='1' face='Arial, Helvetica, sans-serif' color='#000000'>");
			// Blue marks the peak curve, and the blue x in the next cell marks the peak
			// application point.
			out_Renamed.println("							<img src='images/blue.gif' width='7' height='7'>&nbsp;");
			out_Renamed.println("							Peak Curve");
			out_Renamed.println("						</font>");
			out_Renamed.println("							</td>");
			out_Renamed.println("						    <td width='5'></td>");
			out_Renamed.println("						    <td align='left' nowrap>");
			out_Renamed.println("								<font size='1' face='Arial, Helvetica, sans-serif' color='#0000FF'><strong>x</strong></font> ");
			out_Renamed.println("								<font size='1' face='Arial, Helvetica, sans-serif' color='#000000'>");
			out_Renamed.println("									Appln. Peak Torque of");
			
			// Same peak torque expression as the Peak Torque Requirements row below.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.PeakPoint.YValue, 10), 0));			
			out_Renamed.println(" ");			
			out_Renamed.println(getHtmlStringForUnit(m_strTorqueName));			

			out_Renamed.println(" at ");
			// The peak marker's speed is the solution's MaxSpeed, not PeakPoint.XValue. The
			// continuous marker above uses ContinuousPoint.XValue.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.MaxSpeed, 4), 0 ));			
			out_Renamed.println(" ");
			out_Renamed.println(getHtmlStringForUnit(m_strAngVelName));			
			out_Renamed.println("							    </font>");
			out_Renamed.println("							</td>");
			out_Renamed.println("						</tr>");
			out_Renamed.println("						</table>");
			

			out_Renamed.println("	 </td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr> ");
			out_Renamed.println("    <td width='1%'>&nbsp;</td>");
			// Nested six-column table for the requirement and availability figures. Its first row
			// is an empty spacer that sets the column layout.
			out_Renamed.println("    <td colspan='6' valign='top'><table width='100%' border='0' cellspacing='2' cellpadding='0'>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top' bordercolor='#CCCCCC'>&nbsp;</td>");
			out_Renamed.println("          <td valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top' bordercolor='#CCCCCC'>&nbsp;</td>");
			out_Renamed.println("          <td valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top'>&nbsp;</td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			// Each figure row has an indent cell, a 40% label, a colon, a value cell, a spacer and
			// a unit cell.
			out_Renamed.println("          <td width='40%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'> ");
			out_Renamed.println("            Peak Torque Requirements </font></td>");
			out_Renamed.println("          <td width='1%' valign='top'><strong><font size='2'>:</font></strong></td>");
			out_Renamed.println("          <td width='10%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>");			
			// The peak requirement is PeakPoint.YValue, the same figure the blue legend entry
			// shows.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.PeakPoint.YValue, 10), 0));
			out_Renamed.println("			</font></td>");
			out_Renamed.println("          <td width='1%' valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>" + getHtmlStringForUnit(m_strTorqueName) + "</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			out_Renamed.println("          <td width='40%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>Peak ");
			out_Renamed.println("            Torque Available </font></td>");
			out_Renamed.println("          <td valign='top'><strong><font size='2'>:</font></strong></td>");
			out_Renamed.println("          <td width='10%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>");			
			// The available peak comes from AvailablePeakPoint, so this row and the one above can
			// be compared in the same torque unit.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.AvailablePeakPoint.YValue, 10), 0 ));			
			out_Renamed.println("			</font></td>");
			out_Renamed.println("          <td width='1%' valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>" + getHtmlStringForUnit(m_strTorqueName) + "</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			out_Renamed.println("          <td width='40%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>Cont ");
			out_Renamed.println("            Torque Requirements </font></td>");
			out_Renamed.println("          <td width='1%' valign='top'><strong><font size='2'>:</font></strong></td>");
			out_Renamed.println("          <td width='10%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>");			
			// Continuous requirement, the same figure as the red legend entry.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.ContinuousPoint.YValue, 10), 0 ));			
			out_Renamed.println("			</font></td>");
			out_Renamed.println("          <td width='1%' valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>" + getHtmlStringForUnit(m_strTorqueName) + "</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			out_Renamed.println("          <td width='40%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>Cont ");
			out_Renamed.println("            Torque Available </font></td>");
			out_Renamed.println("          <td valign='top'><strong><font size='2'>:</font></strong></td>");
			out_Renamed.println("          <td width='10%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>");			
			// Continuous torque available, from AvailableContinuousPoint, converted with the same
			// torque kind as the requirement row above.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.AvailableContinuousPoint.YValue, 10), 0 ));			
			out_Renamed.println("			</font></td>");
			out_Renamed.println("          <td valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>" + getHtmlStringForUnit(m_strTorqueName) + "</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			out_Renamed.println("          <td width='40%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>Reflected ");
			out_Renamed.println("            System Inertia at Motor </font></td>");
			out_Renamed.println("          <td width='1%' valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("          <td width='10%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>");			
			// System inertia comes from the selector, not from the solution. Motor inertia comes
			// from the solution.
			out_Renamed.println(GetFormattedString(convertToUserSelected(m_objSelector.SystemInertia, 11), 0 ));			
			out_Renamed.println("			</font></td>");
			out_Renamed.println("          <td width='1%' valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>" + getHtmlStringForUnit(m_strInertiaName) + "</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			out_Renamed.println("          <td width='40%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>Motor ");
			out_Renamed.println("            Inertia </font></td>");
			out_Renamed.println("          <td valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("          <td width='10%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>");			
			// Reads MOTOR_INERTIA even when a brake is fitted, while the shunt calculation in the
			// try block may have used MOTOR_INERTIA_BRAKE instead.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.getSIValue("MOTOR_INERTIA"), 11 ), 0));			
			out_Renamed.println("			</font></td>");
			out_Renamed.println("          <td width='1%' valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>" + getHtmlStringForUnit(m_strInertiaName) + "</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			out_Renamed.println("          <td width='40%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>Inertia ");
			out_Renamed.println("            Ratio </font></td>");
			out_Renamed.println("          <td valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("          <td width='10%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>");						
			// The inertia ratio is printed as stored, without GetFormattedString or unit
			// conversion. For example, 3.5 prints as "3.5:1".
			out_Renamed.println(objSolution.InertiaRatio + ":1");			
			out_Renamed.println("			</font></td>");
			out_Renamed.println("          <td width='1%' valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top'>&nbsp;</td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			out_Renamed.println("          <td width='40%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>Max ");
			out_Renamed.println("            Speed Requirement </font></td>");
			out_Renamed.println("          <td valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("          <td width='10%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>");			
			// The same MaxSpeed the peak legend entry prints as its speed.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.MaxSpeed, 4), 0 ));
			out_Renamed.println("			</font></td>");
			out_Renamed.println("          <td width='1%' valign='top'>&nbsp;</td>");
			// The speed unit name is written directly here. The legend passes the same name
			// through getHtmlStringForUnit.
			out_Renamed.println("          <td align='left' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>" + m_strAngVelName + "</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td width='5%'>&nbsp;</td>");
			out_Renamed.println("          <td width='40%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>Max ");
			out_Renamed.println("            Speed Available </font></td>");
			out_Renamed.println("          <td valign='top'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("          <td width='10%' align='left' valign='top' bordercolor='#CCCCCC'><font size='2' face='Arial, Helvetica, sans-serif'>");			
			// The available speed shown is RATED_SPEED, converted with the same unit kind as
			// MaxSpeed so the two rows compare.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.getSIValue("RATED_SPEED"), 4), 0 ));
			out_Renamed.println("			</font></td>");
			out_Renamed.println("          <td width='1%' valign='top'>&nbsp;</td>");
			out_Renamed.println("          <td align='left' valign='top'><font size='2' face='Arial, Helvetica, sans-serif'>" + m_strAngVelName + "</font></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println(" <tr>");
			out_Renamed.println("<td>&nbsp;</td>");
			out_Renamed.println("<td align='left' valign='top' bordercolor='#CCCCCC'>&nbsp;</td>");
			out_Renamed.println("<td valign='top'>&nbsp;</td>");
			out_Renamed.println("<td align='left' valign='top' bordercolor='#CCCCCC'>&nbsp;</td>");
			out_Renamed.println("<td valign='top'>&nbsp;</td>");
			out_Renamed.println("<td align='left' valign='top'>&nbsp;</td>");
			out_Renamed.println("</tr>");
			out_Renamed.println("<tr>");
			// A six-cell note row: one blank indent cell and a five-column cell holding the red
			// derating note.
			out_Renamed.println("<td>&nbsp;</td>");
			// This note is written whether or not a brake is selected.
			out_Renamed.println("<td colspan='5' align='left' valign='top' bordercolor='#CCCCCC'><font face='Arial, Helvetica, sans-serif' class='fontsize'  size='1' color='#FF0000'>* Note: 'Derating factor' due to motor brake will reduce the continuous torque ratings by:");
			// The derating factor is converted as a torque, kind 10, so it reads in the same unit
			// as the torque rows above.
			out_Renamed.println(GetFormattedString(convertToUserSelected(objSolution.DeratingFactor, 10),0));
			out_Renamed.println(" ");
			out_Renamed.println(getHtmlStringForUnit(m_strTorqueName));
			out_Renamed.println(".");
			out_Renamed.println(" </font></td>");
			out_Renamed.println("</tr>");
				
			// Closes the nested figures table. The next three writes close the outer cell, row and
			// results table in that order.
			out_Renamed.println("</table>");
			out_Renamed.println(" ");
			
			
			out_Renamed.println("</td>");
			out_Renamed.println("</tr>");
			out_Renamed.println("</table>");
			
			
			// A line break before and after each page-break span keeps the sections apart on
			// screen as well.
			out_Renamed.println("<br>");
			// The mso-special-character style forces a page break when the HTML is opened in Word.
			// Browsers treat it as an ordinary line break, plus page-break-before when printing.
			out_Renamed.println("<span> <br clear=all style='mso-special-character:line-break;");
			out_Renamed.println("page-break-before:always'>");
			out_Renamed.println("</span>");
			out_Renamed.println("<br>");			
			// doFeedback writes into the same output stream, so its table lands after the first
			// page break.
			doFeedback(); 
			out_Renamed.println("<br>");
			out_Renamed.println("<br>");
			out_Renamed.println("<span> <br clear=all style='mso-special-character:line-break;");
			out_Renamed.println("page-break-before:always'>");
			out_Renamed.println("</span>");
			out_Renamed.println("<br>");			
			// doShunt receives the same solution and runs after the shunt requirement and inertia
			// were set in the try block.
			doShunt(objSolution);		
			
			// Clears the local reference at the end; nothing after this reads objSolution.
			objSolution = null;
		}

		/// <summary>
		/// Writes the feedback-device table for the current motor: resolutions at the motor and at
		/// the load, and the derating with and without a brake.
		/// </summary>
		private void doFeedback()
		{			
										
			// The empty starting value is overwritten on the next line.
			String motorName = "";

			motorName = getCurrentMotorName();

			// The motor name is wrapped in start and end markers ahead of the sizing string, so
			// setPageData receives both in one string.
			string strMotorNameMasterForApp = "MotorPartSTART" + motorName + "MotorPartEND" + strSizingString;
			// setPageData runs before GetFeedbackData and SetFeedbackOutput further down, so those
			// calls run with this motor and sizing string already set.
			m_objFeedback.setPageData(strMotorNameMasterForApp);
			
			// Heading table for the feedback section, laid out like the RESULTS heading with a
			// different icon and title.
			out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");
			out_Renamed.println("  	<tr> ");
			out_Renamed.println("  		<td width = '1%'>&nbsp;</td>");
			
			
			out_Renamed.println("  		<td height='30' colspan='6'>");
			out_Renamed.println("  			<font size='2' face='Arial, Helvetica, sans-serif'><strong><img src='Images/Shunt_icon.gif' width='20' height='20'>&nbsp; FEEDBACK DEVICES</strong></font>  ");
			out_Renamed.println("  		</td>");
			out_Renamed.println("  	</tr>");
			
			// Here the separator is a stretched one-pixel image, not the strLine used in the
			// results section.
			out_Renamed.println("  		<td colspan='7'><img src='images/blackdot.gif' width='100%' height='1' border='0' align='top'></td>");
			out_Renamed.println("  	</tr>");
			
			out_Renamed.println("  	<tr> ");
			out_Renamed.println("  		<td colspan='7' valign='top' height='5'></td>");
			out_Renamed.println("  	</tr>");
			
			out_Renamed.println("  	<tr> ");
			// Subheading spanning all seven columns, in the printNormal style.
			out_Renamed.println("  		<td colspan='7' valign='top' class='printNormal'><b>Feedback Details</b></td>");
			out_Renamed.println("  	</tr>");
			
			out_Renamed.println("  	<tr> ");
			out_Renamed.println("  </table>");
			
			out_Renamed.println("  ");
			
			// Five-column data table with two header rows. Type and both resolution columns span
			// both rows, and the Derating factor heading spans the two columns that the second row
			// labels.
			out_Renamed.println("  <table width='95%' border='1' align='center' cellpadding='2' cellspacing='0' bordercolor='#DDDDDD' dwcopytype='CopyTableRow'>");
			out_Renamed.println("  	<tr class='printTableHead' id='ExtRow' name='ExtRow' bgcolor='#CCCCCC'>");
			out_Renamed.println("  		<td height='22' rowspan='2' bordercolor='#999999'>Feedback Type</td>");
			out_Renamed.println("  		<td height='22' rowspan='2' bordercolor='#999999'><div align='center'>Resolution (Counts/rev)<br>");
			out_Renamed.println("  		[at motor output]</div></td>");
			out_Renamed.println("  	<td rowspan='2' bordercolor='#999999'><div align='center'>Resolution&nbsp;");
			// GetFeedbackData and SetFeedbackOutput run here, partway through the header. The
			// load-resolution unit name printed next and the row data used by the loop are only
			// read after these calls.
			m_objFeedback.GetFeedbackData();			
			m_objFeedback.SetFeedbackOutput();			
			// An empty unit name falls back to counts per revolution.
			if(m_objFeedback.GetUnitName().Equals(""))				
				out_Renamed.println("(Counts/rev)");
			else
				out_Renamed.println("(Counts/" + m_objFeedback.GetUnitName() +")");
			out_Renamed.println("  		<br>[at load output]</div></td>");
			// The derating heading shows the user's torque name from m_strTorqueName.
			out_Renamed.println(" <td colspan='2' align='center' valign='middle' bordercolor='#999999'>Derating factor (");
			out_Renamed.println(getHtmlStringForUnit(m_strTorqueName));
			out_Renamed.println(")");
			out_Renamed.println("</td>");
			out_Renamed.println("  	</tr>");
			// Second header row. It only labels the two derating columns, since the first three
			// cells span both header rows.
			out_Renamed.println("  <tr class='printTableHead' id='ExtRow' name='ExtRow' bgcolor='#CCCCCC'>");
			out_Renamed.println("  <td width='23%' align='center' valign='middle' bordercolor='#999999'>Encoder only</td>");
			out_Renamed.println("  <td width='23%' align='center' valign='middle' bordercolor='#999999'>Encoder and Brakes </td>");
			out_Renamed.println("  </tr>");
			
			// Rows are read from index 1 up to and including GetFeedbackCount. Index 0 of the
			// feedback arrays is never shown.
			for(int counter = 1; counter <= m_objFeedback.GetFeedbackCount(); counter++)
			{
				{	
					out_Renamed.println("  	<tr> ");
					// The encoder name is printed as stored, after a non-breaking space.
					out_Renamed.println("  		<td width='19%' height='22'><font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'>&nbsp;" + m_objFeedback.strEncoderName[counter] + "</font></td>");
					out_Renamed.println("  		<td width='17%' height='22' align='center'> <font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt' color='#0000BB'>&nbsp; ");
					out_Renamed.println("  		</font><font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");

					// A resolution of zero prints "NA" instead of a number. The load-side column
					// follows the same rule.
					if(m_objFeedback.Encoder[counter] == 0)
						out_Renamed.println("NA");
					else
						out_Renamed.println(GetFormattedString(m_objFeedback.Encoder[counter], 0));

					out_Renamed.println("  		</font>");
					out_Renamed.println("  		</td>");
					// Load-side resolution, read from EncoderRefl at the same index as Encoder.
					out_Renamed.println("  		<td width='18%' height='22' align='center'>");
					out_Renamed.println("  		<font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");

					if(m_objFeedback.EncoderRefl[counter] == 0)
						out_Renamed.println("NA");
					else
						out_Renamed.println(GetFormattedString(m_objFeedback.EncoderRefl[counter], 0));

					out_Renamed.println("  		</font>");
					out_Renamed.println("  		</td>");
					out_Renamed.println("  <td align='center'>");
					out_Renamed.println("  		<font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");
					// Derating values are converted from the database torque unit to the default
					// torque unit, not through convertToUserSelected. The header's unit label
					// comes from m_strTorqueName, so the column can differ from the label when the
					// user picked another torque unit.
					sellaro.units.UnitConverter objConvertUnit = new sellaro.units.UnitConverter();
					// The value is converted from the database torque unit id to the default unit
					// id for kind 10, so no user unit choice affects it.
					out_Renamed.println(GetFormattedString(objConvertUnit.ConvertUnit(m_objFeedback.EncoderDerateWithoutBrake[counter],10, m_objFeedback.DB_TORQUE_UNIT_ID, 10, sellaro.units.UnitSelection.getDefaultUnitID(10)), 0));
					out_Renamed.println("  		</font>");
					out_Renamed.println("  		</td>");
					out_Renamed.println("  <td align='center'>");
					out_Renamed.println("  		<font face='Arial, Helvetica, sans-serif' size='2' class='smalltxt'> ");
					// With-brake derating uses the same source and target units as the cell
					// before, so both derating columns share one unit.
					out_Renamed.println(GetFormattedString(objConvertUnit.ConvertUnit(m_objFeedback.EncoderDerateWithBrake[counter],10, m_objFeedback.DB_TORQUE_UNIT_ID, 10, sellaro.units.UnitSelection.getDefaultUnitID(10)), 0));
					out_Renamed.println("  		</font>");
					out_Renamed.println("  		</td>");
					out_Renamed.println("  	</tr>");
				}
			}
			
			
			// Closes the feedback table. No trailing break is written here; doResults writes the
			// breaks and page break that follow it.
			out_Renamed.println("  </table>		");

		}//end of do feedback 

	}//end of printpage
}//end of namespace
