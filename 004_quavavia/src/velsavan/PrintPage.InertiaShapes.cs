/*
 * Writes parts of the printable sizing report as HTML through out_Renamed. Five shape writers each
 * print three table cells: one of labels, one of values and one of unit names. They choose their
 * rows by the component's ENTRY_TYPE, and they share inertia_PrintMaterialName,
 * ConvertObjectToFormattedString and the unit lookup held in m_objUnitEntity and intUnitID.
 * setPageData must run first, because it reads the sizing string and preferences, loads the
 * mechanical and load components and builds the ProfilePage that generateHTML checks. generateHTML
 * then opens the output file, writes the head, the header and either the body or an
 * insufficient-data notice, and closes the file.
 */
using System;

using sellaro.sizing;
using sellaro.webcd;
using sellaro.units;

namespace quavavia.velsavan
{
	public partial class PrintPage : ResultsPage
	{
		/// <summary>
		/// Writes the hollow cylinder's three cells. With ENTRY_TYPE "1.0" the rows are outer
		/// diameter, inner diameter and mass. With "2.0" they are outer diameter, inner diameter,
		/// length, material and density. Each cell writes one line per row, so labels, values and
		/// units line up across the columns. ENTRY_TYPE is compared by object Equals against a
		/// string, so it must be stored as the string "1.0" or "2.0" to match. A missing key yields
		/// null, and the Equals call then throws a NullReferenceException.
		/// </summary>
		private void doInertiaHollowCylinder(System.Collections.Hashtable hshTempInertiaComp)
		{
			out_Renamed.println(" <td class='printNormal'>Outer Diameter <br>");
			out_Renamed.println("Inner Diameter <br>");
			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println("Mass </td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				out_Renamed.println("Length <br>");
				out_Renamed.println("Material <br>");
				out_Renamed.println("Density <br> </td>");
			}


			out_Renamed.println(" <td class='printNormal'>" + ConvertObjectToFormattedString(hshTempInertiaComp["OUTER_DIA"]) + "<br>");
			// The inner diameter is concatenated as stored, not passed through
			// ConvertObjectToFormattedString, so it prints in whatever ToString form the table
			// holds.
			out_Renamed.println(hshTempInertiaComp["INNER_DIA"] + "<br>");

			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["MASS"]) + "</td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["LENGTH"]) + "<br>");

				int intTemp;;
				intTemp = 0;
			
				// MATERIAL_ID is held as a string such as "3.0". It is parsed as a float and
				// truncated to an int, so "3.0" becomes 3 and inertia_PrintMaterialName writes
				// Bronze. A value that is not a string makes the (string) cast throw.
				intTemp =(int) float.Parse((string)hshTempInertiaComp["MATERIAL_ID"]);
				inertia_PrintMaterialName(intTemp);

				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["DENSITY"]) + "<br></td>");
			}

			// Each unit lookup calls loadData with a group number and then getUnitItem with that
			// same number. The unit keys are unboxed with (int), so they must hold boxed ints,
			// unlike MATERIAL_ID and ENTRY_TYPE, which are strings.
			m_objUnitEntity.loadData(1);
			// intUnitID is a field rather than a local, so every lookup here overwrites the value
			// left by the previous one.
			intUnitID = (int)hshTempInertiaComp["OUTER_DIA_UNIT"];
			out_Renamed.println(" <td class='printNormal'>" + m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");
			intUnitID = (int)hshTempInertiaComp["INNER_DIA_UNIT"];	
			out_Renamed.println( m_objUnitEntity.getUnitItem(intUnitID,1).UnitName + "<br>");

			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
			{
				m_objUnitEntity.loadData(8);
				intUnitID = (int)hshTempInertiaComp["MASS_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,8).UnitName + "</td>");
			}
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{					
				// The length unit comes from the same group as the diameters, which is loaded
				// again before its lookup, as in the other branches.
				m_objUnitEntity.loadData(1);
				intUnitID = (int)hshTempInertiaComp["LENGTH_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,1).UnitName + "<br>");
				// The material row has no unit, so a bare line break holds its place and keeps the
				// density unit level with the density value.
				out_Renamed.println("<br>");
												
				m_objUnitEntity.loadData(23);
				intUnitID = (int)hshTempInertiaComp["DENSITY_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,23).UnitName + "<br></td>");
			}
		}

		/// <summary>
		/// Writes the sphere's cells: diameter and mass for ENTRY_TYPE "1.0", or diameter, material
		/// and density for "2.0". The diameter value and unit are read from the OUTER_DIA keys, the
		/// same ones the hollow cylinder uses.
		/// </summary>
		private void doInertiaSphere(System.Collections.Hashtable hshTempInertiaComp)
		{
			out_Renamed.println(" <td class='printNormal'>Diameter <br>");
			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println("Mass </td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				out_Renamed.println("Material <br>");
				out_Renamed.println("Density <br> </td>");
			}


			out_Renamed.println(" <td class='printNormal'>" + ConvertObjectToFormattedString(hshTempInertiaComp["OUTER_DIA"]) + "<br>");

			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["MASS"]) + "</td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				int intTemp;;
				intTemp = 0;
			
				intTemp =(int) float.Parse((string)hshTempInertiaComp["MATERIAL_ID"]);
				inertia_PrintMaterialName(intTemp);

				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["DENSITY"]) + "<br></td>");
			}



			m_objUnitEntity.loadData(1);
			intUnitID = (int)hshTempInertiaComp["OUTER_DIA_UNIT"];
			out_Renamed.println(" <td class='printNormal'>" + m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");
				
			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
			{
				m_objUnitEntity.loadData(8);
				intUnitID = (int)hshTempInertiaComp["MASS_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,8).UnitName + "</td>");
			}
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				// This blank line stands for the material row, which has no unit. It comes
				// straight after the diameter unit because the sphere has no length row.
				out_Renamed.println("<br>");				
				m_objUnitEntity.loadData(23);
				intUnitID = (int)hshTempInertiaComp["DENSITY_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,23).UnitName + "<br></td>");
			}
		}

		/// <summary>
		/// Writes the solid rectangle's cells: length, width and height, followed by mass for
		/// ENTRY_TYPE "1.0" or by material and density for "2.0".
		/// </summary>
		private void doInertiaSolidRectangle(System.Collections.Hashtable hshTempInertiaComp)
		{
			out_Renamed.println(" <td class='printNormal'>Length <br>");
			out_Renamed.println("Width <br>");
			out_Renamed.println("Height<br>");

			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println("Mass </td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				out_Renamed.println("Material <br>");
				out_Renamed.println("Density <br> </td>");
			}

		
			out_Renamed.println(" <td class='printNormal'>" + ConvertObjectToFormattedString(hshTempInertiaComp["LENGTH"]) + "<br>");
			out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["WIDTH"]) + "<br>");
			out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["HEIGHT"]) + "<br>");

			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["MASS"]) + "</td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				int intTemp;;
				intTemp = 0;
			
				intTemp =(int) float.Parse((string)hshTempInertiaComp["MATERIAL_ID"]);
				inertia_PrintMaterialName(intTemp);

				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["DENSITY"]) + "<br></td>");
			}


			// All three dimension units are looked up in group 1, which is loaded once for the
			// three calls.
			m_objUnitEntity.loadData(1);
			intUnitID = (int)hshTempInertiaComp["LENGTH_UNIT"];
			out_Renamed.println(" <td class='printNormal'>" + m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");
			intUnitID = (int)hshTempInertiaComp["WIDTH_UNIT"];
			out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");
			intUnitID = (int)hshTempInertiaComp["HEIGHT_UNIT"];
			out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");
			
			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
			{
				m_objUnitEntity.loadData(8);
				intUnitID = (int)hshTempInertiaComp["MASS_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,8).UnitName + "</td>");
			}
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				out_Renamed.println("<br>");				
				m_objUnitEntity.loadData(23);
				intUnitID = (int)hshTempInertiaComp["DENSITY_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,23).UnitName + "<br></td>");
			}
		}

		/// <summary>
		/// Writes the cone's cells. Mass entry gives only base radius and mass. Density entry adds
		/// height before material and density, so the height label, value and unit all sit inside
		/// the "2.0" branches.
		/// </summary>
		private void doInertiaCone(System.Collections.Hashtable hshTempInertiaComp)
		{
			out_Renamed.println(" <td class='printNormal'>Base Radius<br>");
			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println("Mass </td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				out_Renamed.println("Height <br>");
				out_Renamed.println("Material <br>");
				out_Renamed.println("Density <br> </td>");
			}


			out_Renamed.println(" <td class='printNormal'>" + ConvertObjectToFormattedString(hshTempInertiaComp["BASE_RADIUS"])+ "<br>");
			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["MASS"]) + "</td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				// HEIGHT is concatenated as stored here, without ConvertObjectToFormattedString.
				out_Renamed.println(hshTempInertiaComp["HEIGHT"] + "<br>");

				int intTemp;;
				intTemp = 0;
			
				intTemp =(int) float.Parse((string)hshTempInertiaComp["MATERIAL_ID"]);
				inertia_PrintMaterialName(intTemp);

				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["DENSITY"]) + "<br></td>");
			}



			m_objUnitEntity.loadData(1);
			intUnitID = (int)hshTempInertiaComp["BASE_RADIUS_UNIT"];
			out_Renamed.println(" <td class='printNormal'>" + m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");

			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
			{
				m_objUnitEntity.loadData(8);
				intUnitID = (int)hshTempInertiaComp["MASS_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,8).UnitName + "</td>");
			}
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				// Height shares the base radius's unit group and is written before the blank
				// material line, matching the label order Height, Material, Density.
				m_objUnitEntity.loadData(1);
				intUnitID = (int)hshTempInertiaComp["HEIGHT_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,1).UnitName + "<br>");
				out_Renamed.println("<br>");
												
				m_objUnitEntity.loadData(23);
				intUnitID = (int)hshTempInertiaComp["DENSITY_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,23).UnitName + "<br></td>");
			}

		}

		/// <summary>
		/// Writes the frustum's cells, laid out like the cone with a top radius row after the base
		/// radius. Both radius units come from group 1.
		/// </summary>
		private void doInertiaFrustumOfCone(System.Collections.Hashtable hshTempInertiaComp)
		{
			out_Renamed.println(" <td class='printNormal'>Base Radius<br>");
			out_Renamed.println("Top Radius<br>");
			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println("Mass </td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				out_Renamed.println("Height <br>");
				out_Renamed.println("Material <br>");
				out_Renamed.println("Density <br> </td>");
			}


			out_Renamed.println(" <td class='printNormal'>" + ConvertObjectToFormattedString(hshTempInertiaComp["BASE_RADIUS"])+ "<br>");
			// TOP_RADIUS is concatenated as stored, without ConvertObjectToFormattedString.
			out_Renamed.println(hshTempInertiaComp["TOP_RADIUS"] + "<br>");
			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["MASS"]) + "</td>");
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["HEIGHT"]) + "<br>");

				int intTemp;;
				intTemp = 0;
			
				intTemp =(int) float.Parse((string)hshTempInertiaComp["MATERIAL_ID"]);
				inertia_PrintMaterialName(intTemp);

				out_Renamed.println(ConvertObjectToFormattedString(hshTempInertiaComp["DENSITY"]) + "<br></td>");
			}



			m_objUnitEntity.loadData(1);
			intUnitID = (int)hshTempInertiaComp["BASE_RADIUS_UNIT"];
			out_Renamed.println(" <td class='printNormal'>" + m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");
			intUnitID = (int)hshTempInertiaComp["TOP_RADIUS_UNIT"];
			out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName + "<br>");

			if(hshTempInertiaComp["ENTRY_TYPE"].Equals("1.0"))
			{
				m_objUnitEntity.loadData(8);
				intUnitID = (int)hshTempInertiaComp["MASS_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,8).UnitName + "</td>");
			}
			else if(hshTempInertiaComp["ENTRY_TYPE"].Equals("2.0"))
			{
				m_objUnitEntity.loadData(1);
				intUnitID = (int)hshTempInertiaComp["HEIGHT_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,1).UnitName + "<br>");
				out_Renamed.println("<br>");
												
				m_objUnitEntity.loadData(23);
				intUnitID = (int)hshTempInertiaComp["DENSITY_UNIT"];	
				out_Renamed.println(m_objUnitEntity.getUnitItem(intUnitID,23).UnitName + "<br></td>");
			}
		}

		/// <summary>
		/// Writes one material name line for IDs 0 to 6, where 6 prints "User Entered". Any other
		/// ID matches no case and writes nothing.
		/// </summary>
		private void inertia_PrintMaterialName(int nTempMatID)
		{
			switch(nTempMatID)
			{
				case 0:
					out_Renamed.println("Steel<br>");
					break;

				case 1:
					out_Renamed.println("Aluminium<br>");
					break;

				case 2:
					out_Renamed.println("Brass<br>");
					break;

				case 3:
					out_Renamed.println("Bronze<br>");
					break;


				case 4:
					out_Renamed.println("Plastic<br>");
					break;

				case 5:
					out_Renamed.println("Rubber<br>");
					break;
					
				case 6:
					out_Renamed.println("User Entered<br>");
					break;
			}
		}
		
		/// <summary>
		/// Turns a stored value into display text. It takes the value's ToString, parses that as a
		/// float and passes it to GetFormattedString with 0. For example, the string "2.50" parses
		/// to 2.5 before formatting. A null argument throws NullReferenceException, and text that
		/// isn't a number throws FormatException.
		/// </summary>
		private string ConvertObjectToFormattedString(object obj)
		{			
			float temp = (float)Single.Parse(obj.ToString());
			return GetFormattedString(temp,0);		
		}

		/// <summary>
		/// this function is used to set the data for the printpage to be generated
		/// </summary>
		/// <param name="SystemPageSizingString">the sizing string of the system</param>
        override public void setPageData(String SystemPageSizingString)
		{
			// The sizing string is kept and wrapped in a SizingStringFactory. That factory later
			// supplies the mechanical and load components.
			strSizingString = SystemPageSizingString;
			objString = new sellaro.sizing.SizingStringFactory(SystemPageSizingString,"");

			nReducer = 0;
			getInertiaData(SystemPageSizingString);

			base.setPageData(SystemPageSizingString);

			// These preference values are read after base.setPageData. strReducer1, strReducer2
			// and strLoad are the strings generateComponentBarForPrintPage compares, so that
			// method relies on this one having run.
			strAppName = m_objPreferences.getParameter("APPLICATION_NAME").StringValue;
			strAppType = m_objPreferences.getParameter("APPLICATION_TYPE").StringValue;
			strReducer1 = m_objPreferences.getParameter("REDUCER1_TYPE").StringValue;
			strReducer1_EntryType = m_objPreferences.getParameter("REDUCER1_ENTRYTYPE").StringValue;
			strReducer2 = m_objPreferences.getParameter("REDUCER2_TYPE").StringValue;					
			strReducer2_EntryType = m_objPreferences.getParameter("REDUCER2_ENTRYTYPE").StringValue;
			strLoad = m_objPreferences.getParameter("LOAD_TYPE").StringValue;
			
			strProfType = m_objPreferences.getParameter("PROFILE_TYPE").StringValue;

			if(m_objSelector != null)
				base.uninitializePage();

			// Components are loaded only when m_errHold is not null. Components 4, 1 and 2 come
			// from loadMechanicalComponent, and the load from loadLoadComponent(1). Any
			// application type other than "LINEAR" takes the RotaryLoad cast, so a failed cast or
			// a failed load lands in the catch.
			if(m_errHold != null)
			{
				try
				{
					m_objMechComp4 = objString.loadMechanicalComponent(1,4);
					m_objMechComp1 = objString.loadMechanicalComponent(1,1);
					m_objMechComp2 = objString.loadMechanicalComponent(1,2);

					if(strAppType.Equals("LINEAR"))
						m_objLoad = objString.loadLoadComponent(1);
					else
						m_objRotaryLoad = (RotaryLoad)objString.loadLoadComponent(1);
				}
				catch(Exception e)
				{
					// On failure, fields already assigned keep their values, a new
					// AdvancedMotionProfile is assigned and the message goes to the console. The
					// exception is not rethrown, so setPageData continues.
					m_objAMP = new quavavia.motionProfile.AdvancedMotionProfile();
					Console.Out.WriteLine(e.Message);
				}
			}
			// A new ProfilePage is built on each call. generateHTML reads its group collection, so
			// generateHTML must follow setPageData.
			objProfilePage = new ProfilePage();

			objProfilePage.setPageData(SystemPageSizingString);
		}

		override public void generateHTML()
		{
			// The output file is opened before anything is written. The cast requires out_Renamed
			// to hold a CmpFileOutputWriter, and each branch below closes the file again.
			this.OutputWriter = new CmpFileOutputWriter(this.getOutputFileName());
			((CmpFileOutputWriter)out_Renamed).openFile();

			// create HTML page
			out_Renamed.println("<html><head><title>Motion Solution - System Sizing</title>");
			generateStyleSheet();

			out_Renamed.println("</head>");

			
			// Both branches write a body tag with zero margins that calls startFloat on load.
			if(LoadPage.isValidated && ReductionPage.isValidated)
				out_Renamed.println("<body bgcolor='#FFFFFF' topmargin='0' leftmargin='0' marginwidth='0' marginheight='0' onLoad='startFloat()'>");
			else
				out_Renamed.println("<body bgcolor='#FFFFFF' topmargin='0' leftmargin='0' marginwidth='0' marginheight='0'onLoad='startFloat()'>");

			// Only template 14 gets the floating Print and Close Window bar. Its cell uses the
			// printHidden class.
			if(this.TemplatePage == 14)
			{
				out_Renamed.println("<div id='floatLayer' style='position:absolute; visibility:inherit;'>");
				out_Renamed.println("  <table cellspacing = '0' cellpadding = '0' border = '0' width= '95%' align='center' class='myBorder'>");
				out_Renamed.println("    <tr bgcolor='#D4C4E6'>");
				out_Renamed.println("      <td height=22 align='center' valign='middle' bgcolor='#FFFFC4' class='printHidden'>");
				out_Renamed.println("        <font face='Verdana, Arial, Helvetica, sans-serif' size='2'> <a href='javascript:window.print();'class='noUnderline'>Print</a>");
				out_Renamed.println("        &nbsp; | &nbsp; <a href='javascript:self.close();'>Close Window</a>");
				out_Renamed.println("        </font></td>");
				out_Renamed.println("    </tr>");
				out_Renamed.println("  </table>");
				out_Renamed.println("</div>");
			}
			
			// Header table with the logo image and title text, followed by a rule and two line
			// breaks.
			out_Renamed.println("<table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td width='7%' rowspan='2' align='center' valign='middle'><img src='Images/taldarellogo.gif'></td>");
			out_Renamed.println("<td><font size='4' face='Verdana, Arial, Helvetica, sans-serif'> <font color='#000000'>&nbsp;<font size='5'>Taldarel Motion "); 
			out_Renamed.println("Inc. </font></font></font></td>");
			out_Renamed.println("</tr>");
			out_Renamed.println("<tr> ");
			out_Renamed.println("<td></td>");
			out_Renamed.println("</tr>");
			out_Renamed.println("</table>");
			out_Renamed.println("<hr noshade>");
			out_Renamed.println("<br>");
			out_Renamed.println("<br>");

			// When the profile page has no groups, only the application info and the
			// insufficient-data notice are written, and the page is finished and closed here.
			if(objProfilePage.m_objGroupCollection.GroupCount == 0)
			{
				printAppInfo();
				out_Renamed.println("<hr noshade>");
				out_Renamed.println("<table width=100% cellpadding=0 cellspacing=0 align='center'>");
				out_Renamed.println("<tr>");
				out_Renamed.println("<td class=printHeadMixedCase>Insufficient Data to perform sizing!! Mandatory elements have not been defined!!</td></tr>");
				out_Renamed.println("<td class=printHeadMixedCase></td></tr>");
				out_Renamed.println("</table>");
				out_Renamed.println("</body></html>");
				((CmpFileOutputWriter)out_Renamed).closeFile();
			}
			else
			{
				// With groups present, the full body is written only when both
				// LoadPage.isValidated and ReductionPage.isValidated are true. Otherwise the same
				// notice follows the application info. Either way the closing tags and closeFile
				// come after.
				if(LoadPage.isValidated && ReductionPage.isValidated)
				{
					this.generateBody();
				}
				else
				{
					printAppInfo();
					out_Renamed.println("<hr noshade>");
					out_Renamed.println("<table width=100% cellpadding=0 cellspacing=0 align='center'>");
					out_Renamed.println("<tr>");
					out_Renamed.println("<td class=printHeadMixedCase>Insufficient Data to perform sizing!! Mandatory elements have not been defined!!</td></tr>");
					out_Renamed.println("</table>");
				}
				out_Renamed.println("</body></html>");
				((CmpFileOutputWriter)out_Renamed).closeFile();
			}
		}

		/// <summary>
		/// Overridden with an empty body, so a call to generateComponentBar on this page writes
		/// nothing.
		/// </summary>
		public override void generateComponentBar()
		{
			
		}
		/// <summary>
		/// Writes the system chain as a row of images: drive and motor always, then the first
		/// reducer, second reducer and load when set, each followed by the black.gif separator, and
		/// finally Index.gif. For example, SPURGEAR, NONE and LEADSCREW give drive, separator,
		/// motor, separator, spur, separator, leadscrew, separator, index.
		/// </summary>
		public virtual void generateComponentBarForPrintPage()
		{
			out_Renamed.println("<img src = 'images/drive.gif'></img>");
			out_Renamed.println("<img src = 'images/black.gif'></img>");
			out_Renamed.println("<img src = 'images/motor.gif'></img>");
			out_Renamed.println("<img src = 'images/black.gif'></img>");
	
			// A reducer is skipped when its string is empty or "NONE". An unlisted name still
			// writes the separator, but no image.
			if(!strReducer1.Equals("") && !strReducer1.Equals("NONE"))
			{
				if(strReducer1.Equals("BELTPULLEY"))
					out_Renamed.println("<img src = 'images/b&pully.gif'></img>");
				if(strReducer1.Equals("SPURGEAR"))
					out_Renamed.println("<img src = 'images/spur.gif'></img>");
				if(strReducer1.Equals("CHAINSPROCKET"))
					out_Renamed.println("<img src = 'images/Chain&SprocketSmall.gif'></img>");
				if(strReducer1.Equals("USERGEARBOX"))
					out_Renamed.println("<img src = 'images/userdefine_border.gif'></img>");
				out_Renamed.println("<img src = 'images/black.gif'></img>");
			}
		
			if(!strReducer2.Equals("") && !strReducer2.Equals("NONE"))
			{
				if(strReducer2.Equals("BELTPULLEY"))
					out_Renamed.println("<img src = 'images/b&pully.gif'></img>");
				if(strReducer2.Equals("SPURGEAR"))
					out_Renamed.println("<img src = 'images/spur.gif'></img>");
				if(strReducer2.Equals("CHAINSPROCKET"))
					out_Renamed.println("<img src = 'images/Chain&SprocketSmall.gif'></img>");
				if(strReducer2.Equals("USERGEARBOX"))
					out_Renamed.println("<img src = 'images/userdefine_border.gif'></img>");
				out_Renamed.println("<img src = 'images/black.gif'></img>");
			}

			// The load is skipped only when its string is empty; it has no "NONE" check. CONVEYOR
			// reuses the belt-and-pulley image and ROTARYINDEXER the rotary table image.
			if(!strLoad.Equals(""))
			{
				if(strLoad.Equals("LEADSCREW"))
					out_Renamed.println("<img src = 'images/loadleadscrew.gif'></img>");
				if(strLoad.Equals("ROTARYTABLE"))
					out_Renamed.println("<img src = 'images/rotarytablesmall.gif'></img>");
				if(strLoad.Equals("RACKPINION"))
					out_Renamed.println("<img src = 'images/rack&pinionSmall.gif'></img>");
				if(strLoad.Equals("CYLINDER"))
					out_Renamed.println("<img src = 'images/couplingSmall.gif'></img>");
				if(strLoad.Equals("CONVEYOR"))
					out_Renamed.println("<img src = 'images/b&pully.gif'></img>");
				if(strLoad.Equals("CHAINSPROCKET"))
					out_Renamed.println("<img src = 'images/Chain&SprocketSmall.gif'></img>");
				if(strLoad.Equals("FEEDROLL"))
					out_Renamed.println("<img src = 'images/rollfeedSmall.gif'></img>");
				if(strLoad.Equals("ROTARYINDEXER"))
					out_Renamed.println("<img src = 'images/rotarytablesmall.gif'></img>");
				out_Renamed.println("<img src = 'images/black.gif'></img>");
			}
			// Index.gif always closes the row, whichever stages were written.
			out_Renamed.println("<img src = 'images/Index.gif'></img>");
		}
	}
}
