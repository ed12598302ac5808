/*
 * Writes the shunt section of the printable results page as HTML through out_Renamed, and supplies
 * the row and title helpers for its tables. doShunt reads one SystemSizingSolution's voltage,
 * drive and motor parameters and its AmplifierData. From these it prints application details,
 * shunt energy and power figures, an availability message and a table of external shunts.
 * GenerateParameterRow emits six-cell label, colon, value and unit rows, which matches the colspan
 * 6 used by the surrounding tables. Raw power values are divided by 1000 before printing beside kW
 * labels.
 */
using System;
using quavavia.shunt;

namespace quavavia.velsavan
{
	/// <summary>
	/// This class catches and processes the events on the Printable Results Page
	/// published by CD product.
	/// The class performs the general actions on Results Page like actions from
	/// current page its state etc.
	/// Extends ResultsPage
	/// </summary>
	public partial class PrintPage : ResultsPage
	{
		/// <summary>
		/// Output order: a header table, then one table that holds the application and shunt detail
		/// rows, then the external shunt list, whose outer row is closed at the end of the method.
		/// </summary>
		private void doShunt(SystemSizingSolution objTempSolution)
		{
			// The cast drops any fraction, so 230.7 becomes 230. The DC bus row then multiplies
			// this by 1.414, about √2, so 230 prints as about 325.2.
			int voltage = (int)objTempSolution.getParameter("SYS_VOLTAGE").FloatValue;
			AmplifierData objData  = objTempSolution.AmplifierData;
			
			out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");
			out_Renamed.println("  <tr> ");
			out_Renamed.println("    <td width = '1%'>&nbsp;</td>");
			out_Renamed.println("    <td height='30' colspan='6'><font size='2' face='Arial, Helvetica, sans-serif'><strong><img src='Images/Shunt_icon.gif' width='20' height='20'>");
			out_Renamed.println("      &nbsp; SHUNT PARAMETERS</strong></font>  ");
			out_Renamed.println("  </td></tr>");
			out_Renamed.println("<td colspan='7'>" + strLine + "</td>");
			out_Renamed.println("  </tr>");
			out_Renamed.println("  <tr> ");
			out_Renamed.println("  </table>");
			
			// Example: a rating of 480 and a setting of 400 give "<model> - rated 480 VAC set at
			// 400".
			string strAmp           = objTempSolution.getParameter("DRIVEMODEL").StringValue;
			strAmp = strAmp + " - rated ";
			strAmp = strAmp + objData.getm_intVoltageRating();
			strAmp = strAmp + " VAC set at ";
			strAmp = strAmp + objData.getm_intVoltageSetting();

			string strMotor         = objTempSolution.getParameter("MOTORMODEL").StringValue;
			strMotor = strMotor + " - rated ";
			// The rating is cast to int, so a fractional rating prints truncated.
			strMotor = strMotor + (int)objTempSolution.getParameter("MOTOR_VOLTAGERATING").FloatValue;
			strMotor = strMotor + " VAC";
			
			out_Renamed.println("<table width='100%' border='0' cellspacing='2' cellpadding='2'>");
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan = '6' valign='top' class='printNormal'><b>Application Details</b></td>");
			out_Renamed.println("</tr>");
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='5%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='40%' valign='top' class='printNormal'>Drive</td>");
			out_Renamed.println("<td valign='top' width='1%'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td colspan='3' align='left' valign='top' class='printNormal'>" + strAmp + "</td>");
			out_Renamed.println("</tr>");
			
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='5%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='30%' valign='top' class='printNormal'>Motor</td>");
			out_Renamed.println("<td valign='top' width='1%'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td colspan='3' align='left' valign='top' class='printNormal'>" + strMotor + "</td>");
			out_Renamed.println("</tr>");
			
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='5%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='30%' valign='top' class='printNormal'>Line Voltage</td>");
			out_Renamed.println("<td valign='top' width='1%'><font size='2'><strong>:</strong></font></td>");
			// Printed from the string form of SYS_VOLTAGE, while the DC bus row uses the truncated
			// float.
			out_Renamed.println("<td colspan='3' align='left' valign='top' class='printNormal'>" + objTempSolution.getParameter("SYS_VOLTAGE").StringValue + " VAC</td>");
			out_Renamed.println("</tr>");

			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='6' height='10'>&nbsp; </td>");
			out_Renamed.println("</tr>");
			
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan = '6' valign='top' class='printNormal'><b>Shunt Details</b></td>");
			out_Renamed.println("</tr>");

			// Generate the content
			GenerateParameterRow("DC Bus Voltage", voltage * 1.414f, "Volts");

			// Characteristics
			GenerateParameterRow("DC Shunt Turn ON Voltage ", objData.getm_intVShuntOn(), "Volts");

			// Reused for each power value: the raw figure is divided by 1000 before being labelled
			// kW, so 1500 becomes 1.5.
			float fTemp;
			GenerateParameterRow("Amplifier Absorption Energy Limit", objData.getm_fltAmpEnergyLimit(), "Joules");
			// Shown as an absolute value, so a negative regen energy total prints as positive.
			GenerateParameterRow("Total Regen Energy", System.Math.Abs(objData.getm_fltTotalRegenEnergy()), "Joules");
			GenerateParameterRow("Excess Joules to be dumped", objData.getm_fltExcessEnergy(), "Joules");

			fTemp = objData.getm_fltContPowerRequirement();
			fTemp = fTemp / 1000;
			GenerateParameterRow("Cont. Shunt Power Requirement", fTemp, "kW");

			fTemp = objData.getm_fltPeakPowerRequirement();
			fTemp = fTemp / 1000;
			GenerateParameterRow("Peak Shunt Power Requirement", fTemp, "kW");

			// Internal shunt capacities come from the object that getm_objInternalShunt returns
			// and are converted to kW the same way.
			fTemp = objData.getm_objInternalShunt().getm_fltContPowerCapacity();
			fTemp = fTemp / 1000;
			GenerateParameterRow("Int Shunt Cont. Power Capacity", fTemp, "kW");

			fTemp = objData.getm_objInternalShunt().getm_fltPeakPowerCapacity();
			fTemp = fTemp / 1000;
			GenerateParameterRow("Int Shunt Peak Power Capacity", fTemp, "kW");

			fTemp = objData.getm_fltContPowerLimit();
			fTemp = fTemp / 1000;
			GenerateParameterRow("Ext Shunt Cont. Power Limit", fTemp, "kW");

			fTemp = objData.getm_fltPeakPowerLimit();
			fTemp = fTemp / 1000;
			GenerateParameterRow("Ext. Shunt Peak Power Limit", fTemp, "kW");

			// Resistance is printed as returned, with no scaling.
			GenerateParameterRow("Shunt Minimum Resistance", objData.getm_fltMinShuntResistanceLimit(), "Ohm");

			out_Renamed.println("<tr>");
			out_Renamed.println("<td width='1%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='30%' valign='top' class='printNormal'>External Shunt</td>");
			out_Renamed.println("<td valign='top' width='1%'><font size='2'><strong>:</strong></font></td>");
			// The text comes from m_objShuntCalc.getShuntAvailabliltyMessage for this amplifier
			// data and spans the value and unit columns through colspan 3.
			out_Renamed.println("<td colspan = '3' align='left' valign='top' class='printNormal'>" + m_objShuntCalc.getShuntAvailabliltyMessage(objData) + "</td>");
			out_Renamed.println("</tr>");

			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='6' height='10'>&nbsp; </td>");
			out_Renamed.println("</tr>");

			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan = '6' valign='top' class='printNormal'><b>External Shunt(s) Available</b></td>");
			out_Renamed.println("</tr>");
			out_Renamed.println("</table>");
			
			// The outer row puts spacer cells around an inner bordered table, whose two header
			// rows split Power Capacity into Continuous and Peak columns.
			out_Renamed.println("<table width='100%' border='0' align='left' cellpadding='2' cellspacing='0'>");
			out_Renamed.println("\t<tr> ");
			out_Renamed.println("\t  <td width = '5%'></td>");
			out_Renamed.println("\t\t  <td>");
			out_Renamed.println("\t     <table border='1' cellpadding='2' cellspacing='0' bordercolor='#DDDDDD' width='100%'>");
			out_Renamed.println("\t      <tr class='printTableHead' id='ExtRow' name='ExtRow'> ");
			out_Renamed.println("\t\t<td height='15' rowspan='2' bordercolor='#999999' bgcolor='#CCCCCC'>S.No.</td>");
			out_Renamed.println("\t\t<td rowspan='2' align='left' bordercolor='#999999' bgcolor='#CCCCCC'>Part ");
			out_Renamed.println("\t\t  Number</td>");
			out_Renamed.println("\t\t<td height='15' rowspan='2' align='center' bordercolor='#999999' bgcolor='#CCCCCC'>Resistance ");
			out_Renamed.println("\t\t  (Ohm)</td>");
			out_Renamed.println("\t\t<td height='15' colspan='2' align='center' bordercolor='#999999' bgcolor='#CCCCCC'>Power ");
			out_Renamed.println("\t\t  Capacity (kW)</td>");
			out_Renamed.println("\t      </tr>");
			out_Renamed.println("\t      <tr bgcolor='#666666' name='ExtRow' id='ExtRow'> ");
			out_Renamed.println("\t\t<td height='7' align='center' bordercolor='#999999' bgcolor='#CCCCCC' class='printTableHead'>Continuous</td>");
			out_Renamed.println("\t\t<td  height='7' align='center' bordercolor='#999999' bgcolor='#CCCCCC' class='printTableHead'>Peak</td>");
			out_Renamed.println("\t      </tr>");
			
			
			// One row per external shunt, numbered from 1; an empty array leaves only the two
			// header rows.
			ShuntData[] arrShunts = objData.getm_arrExternalShunts();
			for (int i = 0; i < arrShunts.Length; i++)
			{
				out_Renamed.println("\t\t<tr class='printNormal'> ");
				out_Renamed.println("\t\t\t<td align='center'>" + (i+1) + ".</td>");
				out_Renamed.println("\t\t\t<td>" + arrShunts[i].getm_strPartnumber() + "</td>");
				// These cells use default float-to-string conversion rather than
				// GetFormattedString, so they are not formatted like the parameter rows.
				out_Renamed.println("\t\t\t<td align='center'>" + arrShunts[i].getm_fltResistance() + "</td>");
				
				// Converted to kW like the detail rows, so a capacity of 2000 prints as 2.
				fTemp = arrShunts[i].getm_fltContPowerCapacity();
				fTemp = fTemp / 1000;
				out_Renamed.println("\t\t\t<td align='center'>" + fTemp + "</td>");

				fTemp = arrShunts[i].getm_fltPeakPowerCapacity();
				fTemp = fTemp / 1000;
				out_Renamed.println("\t\t\t<td align='center'>" + fTemp + "</td>");
				
				out_Renamed.println("\t     </tr>");
			}

			// Closes the inner table and the outer row that was opened before the loop.
			out_Renamed.println("\t    </table></td>");
			out_Renamed.println("\t  <td width='5%'></td>");
			out_Renamed.println("\t</tr>");
			out_Renamed.println("<tr><td>&nbsp;</td></tr>");

		}

		/// <summary>
		/// The value goes through GetFormattedString with 0 as its second argument, and the unit
		/// through getHtmlStringForUnit. strParam is written into the HTML as given.
		/// </summary>
		private void GenerateParameterRow(string strParam, float fParamVal, string strUnit)
		{
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='1%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='30%' valign='top' class='printNormal'>" + strParam + "</td>");
			out_Renamed.println("<td valign='top' width='1%'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td width='11%' align='left' valign='top' class='printNormal'>" + GetFormattedString(fParamVal, 0) + "</td>");
			out_Renamed.println("<td width='1%' valign='top' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td align='left' valign='top' class='printNormal'>" + getHtmlStringForUnit(strUnit) + "</td>");
			out_Renamed.println("</tr>");
		}

		/// <summary>
		/// Same six cells as GenerateParameterRow, with an image placed after the label.
		/// </summary>
		private void GenerateInertiaParameterRow(string strParam, float fParamVal, string strUnit)
		{
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='1%' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td width='30%' valign='top' class='printNormal'>" + strParam + " <img src = 'images\\load_cal.gif'></td>");
			out_Renamed.println("<td valign='top' width='1%'><font size='2'><strong>:</strong></font></td>");
			out_Renamed.println("<td width='11%' align='left' valign='top' class='printNormal'>" + GetFormattedString(fParamVal, 0) + "</td>");
			out_Renamed.println("<td width='1%' valign='top' class='printNormal'>&nbsp;</td>");
			out_Renamed.println("<td align='left' valign='top' class='printNormal'>" + getHtmlStringForUnit(strUnit) + "</td>");
			out_Renamed.println("</tr>");
		}

		/// <summary>
		/// Writes two rows: one with the image and title text, then one holding strLine across six
		/// columns.
		/// </summary>
		private void GenerateTitle(string strTitle, string strImgPath)
		{
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='1'><font size='2' face='Arial, Helvetica, sans-serif'><strong> ");
			out_Renamed.println("</strong> </font></td>");
			out_Renamed.println("<td colspan='5' align='left' valign='middle' height='30'><font class='printHeadUpperCase' ><img src='" + strImgPath + "' width='21' height='21'></img>");

			// Underscores become spaces, so "SHUNT_PARAMETERS" prints as "SHUNT PARAMETERS".
			strTitle = strTitle.Replace('_', ' ');
			out_Renamed.println(" &nbsp;" + strTitle + "</font></td>");
			out_Renamed.println("</tr>");
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td colspan='6'>" + strLine + "</td>");
			out_Renamed.println("</tr>");
		}

		/// <summary>
		/// Left empty, so this page does nothing when it is uninitialized.
		/// </summary>
		public override void uninitializePage()
		{
		}
	}
}
