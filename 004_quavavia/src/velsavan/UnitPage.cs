/*
 * Builds the Define Units Setup page as HTML and JavaScript written line by line to out_Renamed,
 * for the broker host that handles the WebCDBroker: navigation links. A caller runs
 * initializePage, then setPageData with the sizing string, then the base generation, which at some
 * point calls generateBody, then uninitializePage to release the unit objects. setPageData fills
 * the fields that the painting methods read: the unit entity, the selected unit system, the raw
 * parameter string and the application name. PaintUnitPage first has populateArrays emit
 * per-system default indices, then emits one editable combo per physical quantity, then the script
 * that ties radio buttons, combos and the Apply and Cancel links together.
 */
namespace quavavia.velsavan
{
	using System;
	/// <summary>
	/// Makes the class visible to COM clients and registers it under the ProgId
	/// "Sizing_Engine.UnitPage", so a COM host can create it by that name.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(true),System.Runtime.InteropServices.ProgId("Sizing_Engine.UnitPage")]
	public class UnitPage: NordaZaTemplate
	{
	
		
		#region Class Variables

		/// <summary>
		/// Static, so it is shared by every UnitPage instance in the process: each setPageData call
		/// overwrites it, and uninitializePage on any instance sets it to null for all of them.
		/// </summary>
		public	static    sellaro.units.UnitSelection	m_objUnit;
		/// <summary>
		/// One entity object reused for every quantity; the code treats each loadData(id) call as
		/// replacing the list that Count and getItem read, so any read must follow the loadData for
		/// the quantity it is meant to describe.
		/// </summary>
		private   sellaro.units.UnitEntity	m_objUnitEntity;
		
		/// <summary>
		/// Server-side unit system name compared against "METRIC", "ENGLISH" and "CUSTOM" when the
		/// initial radio selection script is written; it is also emitted into the hidden UNITSYSTEM
		/// field.
		/// </summary>
		private	String	strUnitSystem;
		/// <summary>
		/// Full sizing string passed to setPageData; PaintUnitPage later trims it in place to the
		/// units section, so after one paint it no longer holds the whole string.
		/// </summary>
		private   String	strInitialParamString;
		
		/// <summary>
		/// Name returned by getAppName; it comes from the APPLICATION_NAME preference, or from the
		/// base class when loading fails, and stays null until setPageData runs.
		/// </summary>
		private   String m_strAppName;
		/// <summary>
		/// Preferences loaded from the sizing string; only APPLICATION_NAME is read from it here,
		/// and it may be null if loading threw before the assignment.
		/// </summary>
		quavavia.accessories.MSPreferences m_objPref;
		#endregion
		/// <summary>
		/// Does nothing; all state comes from setPageData, which must run before generateBody
		/// because painting dereferences m_objUnitEntity and strInitialParamString.
		/// </summary>
		public UnitPage()
		{
		}
		#region WebCD Methods
		/// <summary>
		/// Output path is the base PresentationPath with a SystemSizing\UnitPage.htm suffix joined
		/// by a backslash, so PresentationPath is expected to have no trailing separator.
		/// </summary>
		public override string getOutputFileName()
		{
			return (PresentationPath + @"\SystemSizing\UnitPage.htm");

		}	
		/// <summary>
		/// Only sets the base template's TemplateAttribute; the value is consumed by the base class
		/// and nothing else in this class reads it.
		/// </summary>
		public override void	initializePage()
		{
			TemplateAttribute	=	6;
		}
		/// <summary>
		/// Emits the opening BODY tag with zero margins and routes every keydown on the page to
		/// AppPageKeyPress, which generateBody defines.
		/// </summary>
		public override void    generateBodyTag()
		{
			out_Renamed.println("<BODY onkeydown=javascript:AppPageKeyPress() bgColor=#ffffff text='#000000' marginwidth='0' marginheight='0' topMargin=0 leftmargin=0>");
		}
		/// <summary>
		/// Writes the page body in a fixed order: shared script includes, page-level globals and
		/// the key handler, then the form with the painted unit controls, and finally the call that
		/// creates the interface handle once the form markup exists.
		/// </summary>
		public override void generateBody()
		{
			// These includes must come before any inline script that calls EditCombo,
			// InitializeComponentArrays, AddToComboArray or CreateWebCDIntfHandle, since those
			// names are used later on this page but not defined by any script written here.
			out_Renamed.println("<script language=JavaScript src='CreateEditComboObject.js'></script>");
			out_Renamed.println("<script language=JavaScript src='webcdintf.js'></script>");
			out_Renamed.println("<SCRIPT language=javascript>");
			// Client-side globals: strParamString is filled by GetUnitString, and strUnitSystem
			// starts empty and is set only when a radio button handler runs, which decides which
			// branch ApplyUnitSystem takes.
			out_Renamed.println("        var strParamString='';");
			out_Renamed.println("        var strUnitSystem='';");
			out_Renamed.println("        var bUnitFlag=false;");
			// Runs before any combo is created, so the component arrays exist by the time each
			// combo script calls AddToComboArray.
			out_Renamed.println("        InitializeComponentArrays(1,'UNIT');");		
			out_Renamed.println("");
			// Client key handler: standard key codes 8 is Backspace, 65 A, 78 N, 79 O, 83 S and 80
			// P; with Ctrl held, each letter cancels the default action and navigates to the
			// matching WebCDBroker file command.
			out_Renamed.println("function AppPageKeyPress()");
			out_Renamed.println("{");
			out_Renamed.println("	var key = window.event.keyCode;");
			// Backspace has its keyCode cleared to 0; unlike the Ctrl and Alt cases, returnValue
			// is not set to false here.
			out_Renamed.println("	if(key == 8)");
			out_Renamed.println("	{");
			out_Renamed.println("		window.event.keyCode = 0;");
			out_Renamed.println("	}");
			out_Renamed.println("	if(event.ctrlKey)");
			out_Renamed.println("	{");
			out_Renamed.println("		if(event.keyCode == 65)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileAbout()';");
			out_Renamed.println("		}");
			out_Renamed.println("		if(event.keyCode == 78)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileNew()';");
			out_Renamed.println("		}");
			out_Renamed.println("		if(event.keyCode == 79)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileOpen()';");
			out_Renamed.println("		}");
			out_Renamed.println("		if(event.keyCode == 83)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileSave()';");
			out_Renamed.println("		}");
			out_Renamed.println("		if(event.keyCode == 80)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFilePrint()';");
			out_Renamed.println("		}");
			out_Renamed.println("	 }");
			// Alt+A maps to Save As, while Ctrl+A maps to About; the two checks are independent,
			// so a key with both modifiers held runs both branches and the later href assignment
			// is the one left set.
			out_Renamed.println("	if(event.altKey)");
			out_Renamed.println("	{");
			out_Renamed.println("		if(event.keyCode == 65)");
			out_Renamed.println("		{");
			out_Renamed.println("			window.event.keyCode = 0;");
			out_Renamed.println("			window.event.returnValue = false;");
			out_Renamed.println("			document.location.href='WebCDBroker:CallFileSaveAs()';");
			out_Renamed.println("		}");
			out_Renamed.println("	 }");
			out_Renamed.println("}");
		    
			out_Renamed.println("</SCRIPT>");
			
			// The form name frmUnit is hard-coded in every EditCombo call and every
			// document.frmUnit reference below, so renaming it means changing all of them
			// together.
			out_Renamed.println("<form name='frmUnit'>");
			out_Renamed.println("<CENTER>");
			// Everything PaintUnitPage writes, including its scripts, lands inside this form and
			// CENTER block.
			PaintUnitPage();
			out_Renamed.println("<script>");
			// Placed after PaintUnitPage so the interface handle is created only once all combos
			// and hidden fields are in the document.
			out_Renamed.println("   CreateWebCDIntfHandle();");
			out_Renamed.println("</script>");
			out_Renamed.println("</CENTER>");
			out_Renamed.println("</form>");
		}
		/// <summary>
		/// Parses the sizing string and sets every field the painting methods need; if loading
		/// units or preferences throws, it falls back to a new empty UnitSelection and the base
		/// class's application name instead of failing.
		/// </summary>
		public override void setPageData(String LoadPageSizingString)
		{
			strInitialParamString	=	LoadPageSizingString;
			// A fresh entity is created on every call, so data loaded by an earlier paint is not
			// reused.
			m_objUnitEntity         =	new sellaro.units.UnitEntity();
			// The factory is built from the whole string with an empty second argument; both load
			// calls below read from it with the argument 1.
			sellaro.sizing.SizingStringFactory	tempString	=	new sellaro.sizing.SizingStringFactory(LoadPageSizingString, "");
			try			
			{		
				//Get the units
				m_objUnit		=	tempString.loadUnitsSelection(1);
				// This cast throws InvalidCastException if the loaded object is some other
				// preferences type; like a missing APPLICATION_NAME parameter, that lands in the
				// catch block below.
				m_objPref               =       (quavavia.accessories.MSPreferences)tempString.loadPreferences(1);
				m_strAppName = m_objPref.getParameter("APPLICATION_NAME").StringValue;
			}
			catch(System.Exception )
			{
				// Any exception in the try block, including one after m_objUnit was already
				// assigned, replaces m_objUnit with a new default UnitSelection, so it is never
				// left null by this method.
				m_objUnit	=	new sellaro.units.UnitSelection();
				// Falls back to the base implementation explicitly, since this class's own
				// getAppName override would just return the still-unset field.
				m_strAppName = base.getAppName();
			}
			//Get the UnitSelection Information.
			strUnitSystem		= 	sellaro.units.UnitSelection.DefaultUnitSystem;
			// Drops the local factory reference; nothing else keeps it, so the factory is only
			// used during this call.
			tempString			=	null;
		}
		/// <summary>
		/// Page parameters are ignored; all input comes through setPageData.
		/// </summary>
		public override void setPageParam(String Param)
		{
		}
		/// <summary>
		/// Emits the unit system radio buttons, the sixteen unit combos laid out as labelled cells
		/// in a nested table, the Apply and Cancel links, the hidden fields and the script that
		/// wires them together. Script order matters: the default arrays come first, each combo
		/// object is created in its own cell, and the closing script runs UpdateUnitSystem only
		/// after all the combo objects and hidden fields exist.
		/// </summary>
		private void	PaintUnitPage()
		{
			// Must run first because UpdateUnitSystem, called at the end of this method's output,
			// reads JSArrayMetric and JSArrayEnglish by combo number.
			populateArrays();
			out_Renamed.println("      <table width='95%' border='0' cellpadding='0' cellspacing='0'>");
			out_Renamed.println("<script language='javascript'>");
			// Custom radio handler: unlocks all combos and records CUSTOM without calling
			// UpdateUnitSystem, so the combos keep whatever units they showed before the switch.
			out_Renamed.println("function CustomHandle()");
			out_Renamed.println("{");
			out_Renamed.println("             SetComboReadOnly(false);");
			out_Renamed.println("				bUnitFlag=false;");
			out_Renamed.println("				strUnitSystem='CUSTOM';");
			out_Renamed.println("}");
			// Handler for the Metric (1) and English (2) radio buttons: UpdateUnitSystem reads the
			// radio state that the click has just changed, then the matching system name is stored
			// for ApplyUnitSystem.
			out_Renamed.println("function HandleUnitChange(intflag)");
			out_Renamed.println("{");
			out_Renamed.println("	  UpdateUnitSystem();");
			out_Renamed.println("	  if (intflag==1)");
			out_Renamed.println("{");
			out_Renamed.println("		bUnitFlag=false;");
			out_Renamed.println("	        strUnitSystem='METRIC';");
			out_Renamed.println("}");
			out_Renamed.println("	  if (intflag==2)");
			out_Renamed.println("{");
			out_Renamed.println("		bUnitFlag=false;");
			out_Renamed.println("	        strUnitSystem='ENGLISH';");
			out_Renamed.println("}");
			out_Renamed.println("	  if (intflag==3)");
			out_Renamed.println("{");
			out_Renamed.println("		bUnitFlag=false;");
			out_Renamed.println("	        strUnitSystem='CUSTOM';");
			out_Renamed.println("}");
			out_Renamed.println("}");
			out_Renamed.println("</script>");
			
			out_Renamed.println("        <br>");
			out_Renamed.println("        <tr>");
			out_Renamed.println("          <td><b><font color='#000000' face='Verdana, Arial, Helvetica, sans-serif' size='1'>Define Units Setup</font></b></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr align='center'>");
			out_Renamed.println("          <td colspan='6'>");
			out_Renamed.println("            <table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("              <tr>");
			out_Renamed.println("                <td width='24'> <font face='Arial, Helvetica, sans-serif' size='2'> ");
			// Metric is item(0) of the UnitSystem radio group, English item(1) and Custom item(2);
			// UpdateUnitSystem, ApplyUnitSystem and the initial selection script all rely on this
			// position order.
			out_Renamed.println("                  <input type='radio' name='UnitSystem' value='Metric' checked onClick=HandleUnitChange(1)>");
			out_Renamed.println("                  </font></td>");
			out_Renamed.println("                <td width='167'><font color='#000000' face='Arial, Helvetica, sans-serif' size='2'>Metric</font></td>");
			out_Renamed.println("                <td width='14'> <font face='Arial, Helvetica, sans-serif' size='2' color='#000000'> ");
			out_Renamed.println("                  <input type='radio' name='UnitSystem' value='English' onClick=HandleUnitChange(2) >");
			out_Renamed.println("                  </font></td>");
			out_Renamed.println("                <td width='202'><font color='#000000' face='Arial, Helvetica, sans-serif' size='2'>U.S.English</font></td>");
			out_Renamed.println("                <td width='24'> <font face='Arial, Helvetica, sans-serif' size='2' color='#000000'> ");
			out_Renamed.println("                  <input type='radio' name='UnitSystem' value='Custom' onClick=CustomHandle()>");
			out_Renamed.println("                  </font></td>");
			out_Renamed.println("                <td width='168'><font color='#000000' face='Arial, Helvetica, sans-serif' size='2'>Custom</font></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("            </table>");
			out_Renamed.println("          </td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			out_Renamed.println("          <td colspan='6'> ");
			out_Renamed.println("            <table width='95%' border='0' cellpadding='0' cellspacing='0'>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td colspan='6' height='8'></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td colspan='6'><b><font color='#000000' face='Verdana, Arial, Helvetica, sans-serif' size='1'>Select Custom Units</font></b></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td colspan='6' height='8'></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td width='14%'><b><font face='Arial, Helvetica, sans-serif' size='1'>Distance:</font></b></td>");
			out_Renamed.println("                <td width='18%'><script>");
			// Every combo below repeats the same steps: load one quantity by its entity id, emit
			// one quoted UnitID, UnitName, Conversion triple per unit into a UnitInfo, then build
			// an EditCombo from it right away, before LengthUnitData is reassigned for the next
			// quantity.
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Distance Units			
			m_objUnitEntity.loadData(1);
			// One loop counter shared by all sixteen quantity loops; each loop resets it to 1.
			int i;
			// Items are 1-based, running from 1 through Count inclusive; with Count of 0 no
			// triples are written and the UnitInfo receives only the trailing values.
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				// Values are wrapped in single quotes without escaping, so a unit name containing
				// a quote would change the emitted script. For a unit with id 3, name m and
				// conversion 1 the line is '3', 'm', '1', followed by a comma.
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			// Closes the argument list with three values and the entity id; the final number
			// matches the id given to loadData above, here 1 for Distance.
			out_Renamed.println("0,0,0,1);");
			// The field names embed the entity id (EntityID1, unit1), which also appears as
			// EntityIDn keys in the units section of the sizing string.
			out_Renamed.println("			LoadObjCombo11 = new EditCombo( 'frmUnit', 'EntityID1', 'unit1', LengthUnitData, '1', '', '');");
			// Registers the combo in the component arrays set up by InitializeComponentArrays
			// before it is painted.
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo11');");
			out_Renamed.println("			LoadObjCombo11.PaintComboOnly('LoadObjCombo11');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("                <td width='14%'><b><font face='Arial, Helvetica, sans-serif' size='1'>Velocity:</font></b></td>");
			out_Renamed.println("                <td width='19%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Velocity Units	
			m_objUnitEntity.loadData(3);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,3);");
			out_Renamed.println("			LoadObjCombo14 = new EditCombo( 'frmUnit', 'EntityID3', 'unit3', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo14');");
			out_Renamed.println("			LoadObjCombo14.PaintComboOnly('LoadObjCombo14');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("                <td width='14%'> <b><font size='1'><font face='Arial, Helvetica, sans-serif'>Acceleration:</font></font></b></td>");
			out_Renamed.println("                <td width='15%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Acceleration Units			
			m_objUnitEntity.loadData(5);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			// Acceleration is the only quantity whose third trailing value is not 0: it is the
			// SI_Default of getUnitItem(1, 5), read from the entity data for id 5 while it is
			// loaded.
			out_Renamed.println("0,0," + m_objUnitEntity.getUnitItem(1, 5).SI_Default +
				",5);");
			out_Renamed.println("			LoadObjCombo1 = new EditCombo( 'frmUnit', 'EntityID5', 'unit5', LengthUnitData, '1', '', '');");
			out_Renamed.println("	                AddToComboArray(0,'LoadObjCombo1');");
			out_Renamed.println("			LoadObjCombo1.PaintComboOnly('LoadObjCombo1');");
			out_Renamed.println("		      </script></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td colspan='6' height='8'></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td width='14%'><b><font face='Arial, Helvetica, sans-serif' size='1'>Angular Distance:</font></b></td>");
			out_Renamed.println("                <td width='19%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Angular Distance Units		
			m_objUnitEntity.loadData(2);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,2);");
			out_Renamed.println("			LoadObjCombo17 = new EditCombo( 'frmUnit', 'EntityID2', 'unit2', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo17');");
			out_Renamed.println("			LoadObjCombo17.PaintComboOnly('LoadObjCombo17');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("                <td width='12%'><font face='Arial, Helvetica, sans-serif' size='1'>Angular Velocity:</font></td>");
			out_Renamed.println("                <td width='23%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Angular Velocity Units		
			m_objUnitEntity.loadData(4);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,4);");
			out_Renamed.println("			LoadObjCombo18 = new EditCombo( 'frmUnit', 'EntityID4', 'unit4', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo18');");
			out_Renamed.println("			LoadObjCombo18.PaintComboOnly('LoadObjCombo18');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("                <td width='12%'><font face='Arial, Helvetica, sans-serif' size='1'>Angular Acceleration:</font></td>");
			out_Renamed.println("                <td width='23%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Angular Acceleration Units		
			m_objUnitEntity.loadData(6);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,6);");
			out_Renamed.println("			LoadObjCombo19 = new EditCombo( 'frmUnit', 'EntityID6', 'unit6', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo19');");
			out_Renamed.println("			LoadObjCombo19.PaintComboOnly('LoadObjCombo19');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td colspan='6' height='8'></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td width='14%'><b><font face='Arial, Helvetica, sans-serif' size='1'>Mass:</font></b></td>");
			out_Renamed.println("                <td width='19%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Mass Units		
			m_objUnitEntity.loadData(8);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,8);");
			out_Renamed.println("			LoadObjCombo4 = new EditCombo( 'frmUnit', 'EntityID8', 'unit8', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo4');");
			out_Renamed.println("			LoadObjCombo4.PaintComboOnly('LoadObjCombo4');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("                <td width='12%'><font face='Arial, Helvetica, sans-serif' size='1'>Torque:</font></td>");
			out_Renamed.println("                <td width='23%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Torque Units		
			m_objUnitEntity.loadData(10);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,10);");
			out_Renamed.println("			LoadObjCombo6 = new EditCombo( 'frmUnit', 'EntityID10', 'unit10', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo6');");
			out_Renamed.println("			LoadObjCombo6.PaintComboOnly('LoadObjCombo6');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("                <td width='12%'><b><font face='Arial, Helvetica, sans-serif' size='1'>Inertia:</font></b></td>");
			out_Renamed.println("                <td width='23%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Inertia Units					
			m_objUnitEntity.loadData(11);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,11);");
			out_Renamed.println("			LoadObjCombo3 = new EditCombo( 'frmUnit', 'EntityID11', 'unit11', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo3');");
			out_Renamed.println("			LoadObjCombo3.PaintComboOnly('LoadObjCombo3');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td colspan='6' height='8'></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td width='14%'><b><font face='Arial, Helvetica, sans-serif' size='1'>Force:</font></b></td>");
			out_Renamed.println("                <td width='19%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Force Units				
			m_objUnitEntity.loadData(9);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,9);");
			out_Renamed.println("			LoadObjCombo10 = new EditCombo( 'frmUnit', 'EntityID9', 'unit9', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo10');");
			out_Renamed.println("			LoadObjCombo10.PaintComboOnly('LoadObjCombo10');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("                <td width='14%'><b><font face='Arial, Helvetica, sans-serif' size='1'>Density:</font><font size='1'></font></b></td>");
			out_Renamed.println("                <td width='15%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			//Update the Density Combo
			m_objUnitEntity.loadData(23);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,23);");
			// Density is the only combo whose unit field name does not repeat its entity id: it is
			// unitDENSITY, while its entity field is EntityID23.
			out_Renamed.println("			LoadObjCombo2 = new EditCombo( 'frmUnit',  'EntityID23', 'unitDENSITY', LengthUnitData, '1', '', '');");
			out_Renamed.println("	                AddToComboArray(0,'LoadObjCombo2');");
			out_Renamed.println("			LoadObjCombo2.PaintComboOnly('LoadObjCombo2');");
			out_Renamed.println("		      </script></td>");
			out_Renamed.println("                <td width='14%'><b><font size='1'><font face='Arial, Helvetica, sans-serif'>Pitch: ");
			out_Renamed.println("                <td width='19%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Pitch Units				
			m_objUnitEntity.loadData(26);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,26);");
			out_Renamed.println("			LoadObjCombo16 = new EditCombo( 'frmUnit', 'EntityID26', 'unit26', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo16');");
			out_Renamed.println("			LoadObjCombo16.PaintComboOnly('LoadObjCombo16');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td colspan='6' height='8'></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td width='12%'><font face='Arial, Helvetica, sans-serif' size='1'>Orientation:</font></td>");
			out_Renamed.println("                <td width='23%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Orientation Units		
			m_objUnitEntity.loadData(27);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,27);");
			out_Renamed.println("			LoadObjCombo15 = new EditCombo( 'frmUnit', 'EntityID27', 'unit27', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo15');");
			out_Renamed.println("			LoadObjCombo15.PaintComboOnly('LoadObjCombo15');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("                <td width='14%'><b><font face='Arial, Helvetica, sans-serif' size='1'>Voltage:</font></b></td>");
			out_Renamed.println("                <td width='23%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Voltage Units		
			m_objUnitEntity.loadData(22);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,22);");
			out_Renamed.println("			LoadObjCombo7 = new EditCombo( 'frmUnit', 'EntityID22', 'unit22', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo7');");
			out_Renamed.println("			LoadObjCombo7.PaintComboOnly('LoadObjCombo7');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("                <td width='14%'><b><font size='1'><font face='Arial, Helvetica, sans-serif'>Time: ");
			out_Renamed.println("                <td width='19%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Time Units					
			m_objUnitEntity.loadData(7);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,7);");
			out_Renamed.println("			LoadObjCombo13 = new EditCombo( 'frmUnit', 'EntityID7', 'unit7', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo13');");
			out_Renamed.println("			LoadObjCombo13.PaintComboOnly('LoadObjCombo13');");
			out_Renamed.println("		   </script></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td colspan='6' height='8'></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr> ");
			out_Renamed.println("                <td width='12%'><b><font face='Arial, Helvetica, sans-serif' size='1'>Power:</font></b></td>");
			out_Renamed.println("                <td width='23%'><script>");
			out_Renamed.println("LengthUnitData = new UnitInfo(");
			
			// Populate the Power Units		
			m_objUnitEntity.loadData(12);
			for(i = 1; i <= m_objUnitEntity.Count; i++)
			{
				out_Renamed.println("'"+ m_objUnitEntity.getItem(i).UnitID +"', '"+ m_objUnitEntity.getItem(i).UnitName +"', '"+ m_objUnitEntity.getItem(i).Conversion +"',");
			}
			out_Renamed.println("0,0,0,12);");
			out_Renamed.println("			LoadObjCombo12 = new EditCombo( 'frmUnit', 'EntityID12', 'unit12', LengthUnitData, '1', '', '');");
			out_Renamed.println("			AddToComboArray(0,'LoadObjCombo12');");
			out_Renamed.println("			LoadObjCombo12.PaintComboOnly('LoadObjCombo12');");
			out_Renamed.println("		   </script></td>");
			// Fills the rest of the row, since Power is the only quantity on the last row.
			out_Renamed.println("                <td colspan='4' height='8'></td>");
			out_Renamed.println("              </tr>");
			out_Renamed.println("              <tr align=center>");
			out_Renamed.println("                 <td colspan=6>");
			out_Renamed.println("                    <br>");
			out_Renamed.println("                    <table width='100%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("                      <tr>");
			// Apply and Cancel call the script functions ApplyUnitSystem and ReturnToApplication,
			// which are defined further down in this same output.
			out_Renamed.println("                           <td align=right><b><font size='2' face='Arial, Helvetica, sans-serif'><a href=javascript:ApplyUnitSystem();>Apply</a></font></b></td>");
			out_Renamed.println("                           <td align=right width='12%'><b><a href=javascript:ReturnToApplication();><font face='Arial, Helvetica, sans-serif' size='2'>Cancel</font></a></b></td>");
			out_Renamed.println("                      </tr>");
			out_Renamed.println("                      <tr>");
			out_Renamed.println("                        <td height=7></td>");
			out_Renamed.println("                        <td></td>");
			out_Renamed.println("                      </tr>");
			out_Renamed.println("                    </table>");
			out_Renamed.println("                 </td> ");
			out_Renamed.println("              </tr>");
			out_Renamed.println("            </table>");
			out_Renamed.println("          </td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("      </table>");
			out_Renamed.println("      <table width='95%' border='0' cellspacing='0' cellpadding='0'>");
			out_Renamed.println("        <tr> ");
			// Carries the server-side unit system into the page; ApplyUnitSystem overwrites it
			// before navigating to the broker.
			out_Renamed.println("          <td><input type=hidden name='UNITSYSTEM' value='" + strUnitSystem + "'></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("        <tr> ");
			// Empty until GetUnitString copies the trimmed parameter string into it.
			out_Renamed.println("          <td><input type=hidden name=UnitHandler></td>");
			out_Renamed.println("        </tr>");
			out_Renamed.println("      </table>");
			out_Renamed.println("<script>");
			// Moves every combo to the default unit of the checked system. Combo numbers match
			// array indices (LoadObjCombo1 is entity 5, LoadObjCombo11 is entity 1, and so on),
			// and numbers 5, 8 and 9 do not occur, so the arrays have no entries at those
			// positions.
			out_Renamed.println("    function UpdateUnitSystem()");
			out_Renamed.println("    {");
			out_Renamed.println("        if(document.frmUnit.UnitSystem.item(0).checked==true)");
			out_Renamed.println("        {");
			// Each value is a 1-based position from ReturnUnitDefault, or -1 when no unit in that
			// quantity has a Metric_Default of 1.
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
			// Metric and English lock every combo to the preset units; only the Custom branch
			// unlocks them.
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
			// Custom defaults come from UnitSelection.getDefaultUnitID for each entity id,
			// evaluated when the page is written, so the values are baked into the script as
			// literals.
			out_Renamed.println("             LoadObjCombo1.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(5) + ");");
			out_Renamed.println("             LoadObjCombo2.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(23) + ");");
			out_Renamed.println("             LoadObjCombo3.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(11) + ");");
			out_Renamed.println("             LoadObjCombo4.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(8) + ");");
			out_Renamed.println("             LoadObjCombo6.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(10) + ");");
			out_Renamed.println("             LoadObjCombo7.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(22) + ");");
			out_Renamed.println("             LoadObjCombo10.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(9) + ");");
			out_Renamed.println("             LoadObjCombo11.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(1) + ");");
			out_Renamed.println("             LoadObjCombo12.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(12) + ");");
			out_Renamed.println("             LoadObjCombo13.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(7) + ");");
			out_Renamed.println("             LoadObjCombo14.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(3) + ");");
			out_Renamed.println("             LoadObjCombo15.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(27) + ");");
			out_Renamed.println("             LoadObjCombo16.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(26) + ");");
			out_Renamed.println("             LoadObjCombo17.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(2) + ");");
			out_Renamed.println("             LoadObjCombo18.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(4) + ");");
			out_Renamed.println("             LoadObjCombo19.SetCurrentUnitIndex(" + sellaro.units.UnitSelection.getDefaultUnitID(6) + ");");
			out_Renamed.println("             SetComboReadOnly(false);");
			out_Renamed.println("        }");
			out_Renamed.println("    }");
			// Sets the read-only state of all sixteen combos at once; a combo created above but
			// left out here would stay editable under Metric and English.
			out_Renamed.println("    function SetComboReadOnly(bFlag)");
			out_Renamed.println("    {");
			out_Renamed.println("             LoadObjCombo1.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo2.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo3.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo4.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo6.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo7.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo10.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo11.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo12.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo13.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo14.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo15.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo16.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo17.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo18.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("             LoadObjCombo19.SetReadOnlyUnitCombo(bFlag);");
			out_Renamed.println("    }");

			// Emits a script function whose body is a string literal computed now on the server,
			// so calling it in the browser always yields the same value.
			out_Renamed.println("    function GetUnitString()");
			out_Renamed.println("    {");
			int i1	=	0;
			// Uses the last occurrence of the section name; for the sample string in Main, the
			// leading CmpSizeSelectorParameters section is dropped and the result begins at
			// CmpSizeUnitsSelection=. If the name is absent, the whole string is kept.
			i1	=	strInitialParamString.LastIndexOf("CmpSizeUnitsSelection");
			if(i1 >= 0)
				strInitialParamString	=	strInitialParamString.Substring(i1);
			// The value is escaped because it is placed inside a double-quoted script literal
			// within a script element.
			out_Renamed.println("           strParamString=\"" + EncodeJsString(strInitialParamString) + "\";");
			out_Renamed.println("           document.frmUnit.UnitHandler.value=strParamString;");
			out_Renamed.println("    }");

			// Copies the client-side strUnitSystem into the hidden field and navigates to the
			// broker with that system name. When strUnitSystem is still empty, as it is after load
			// until a radio handler runs, the checked radio button decides the value instead.
			out_Renamed.println("    function ApplyUnitSystem()");
			out_Renamed.println("    {");
			out_Renamed.println("         document.frmUnit.UNITSYSTEM.value=strUnitSystem");
			out_Renamed.println("	        if (strUnitSystem=='METRIC') document.location.href='WebCDBroker:UpdateAppUnitSystem(METRIC)';");
			out_Renamed.println("	        if (strUnitSystem=='ENGLISH') document.location.href='WebCDBroker:UpdateAppUnitSystem(ENGLISH)';");
			out_Renamed.println("	        if (strUnitSystem=='CUSTOM') document.location.href='WebCDBroker:UpdateAppUnitSystem(CUSTOM)';");
			// Only used while no radio handler has set strUnitSystem; this branch writes the
			// system name into UNITSYSTEM itself.
			out_Renamed.println("	        if (strUnitSystem=='') ");
			out_Renamed.println("	        { ");
			out_Renamed.println("	                if (document.frmUnit.UnitSystem.item(0).checked==true)");
			out_Renamed.println("	                { ");
			out_Renamed.println("	                        document.frmUnit.UNITSYSTEM.value='METRIC'");
			out_Renamed.println("	                        document.location.href='WebCDBroker:UpdateAppUnitSystem(METRIC)';");
			out_Renamed.println("	                } ");
			out_Renamed.println("	                if (document.frmUnit.UnitSystem.item(1).checked==true)");
			out_Renamed.println("	                { ");
			out_Renamed.println("	                        document.frmUnit.UNITSYSTEM.value='ENGLISH'");
			out_Renamed.println("	                        document.location.href='WebCDBroker:UpdateAppUnitSystem(ENGLISH)';");
			out_Renamed.println("	                } ");
			out_Renamed.println("	                if (document.frmUnit.UnitSystem.item(2).checked==true)");
			out_Renamed.println("	                { ");
			out_Renamed.println("	                        document.frmUnit.UNITSYSTEM.value='CUSTOM'");
			out_Renamed.println("	                        document.location.href='WebCDBroker:UpdateAppUnitSystem(CUSTOM)';");
			out_Renamed.println("	                } ");
			out_Renamed.println("	        } ");
			out_Renamed.println("    }");
			
			// Cancel goes back to the application through the broker without applying any unit
			// change.
			out_Renamed.println("    function ReturnToApplication()");
			out_Renamed.println("    {");
			out_Renamed.println("         document.location.href='WebCDBroker:ChangePreftoApp()';");
			out_Renamed.println("    }");
			// Checks the radio that matches the server-side system and runs UpdateUnitSystem once,
			// so the combos open on that system's defaults. If strUnitSystem matches none of the
			// three names, no radio is changed and the Metric button stays checked from its
			// markup.
			if(strUnitSystem.Equals("METRIC"))
			{
				out_Renamed.println("document.frmUnit.UnitSystem.item(0).checked=true");
				out_Renamed.println("document.frmUnit.UNITSYSTEM.value='METRIC'");
				out_Renamed.println("UpdateUnitSystem();");
			}
			if(strUnitSystem.Equals("ENGLISH"))
			{
				out_Renamed.println("document.frmUnit.UnitSystem.item(1).checked=true");
				out_Renamed.println("document.frmUnit.UnitSystem.value='ENGLISH'");
				out_Renamed.println("UpdateUnitSystem();");
			}
			if(strUnitSystem.Equals("CUSTOM"))
			{
				out_Renamed.println("document.frmUnit.UnitSystem.item(2).checked=true");
				out_Renamed.println("document.frmUnit.UnitSystem.value='CUSTOM'");
				out_Renamed.println("UpdateUnitSystem();");
			}


			// Closes the script block that began with UpdateUnitSystem, so every function defined
			// since then, plus the initial selection code, sits in one block.
			out_Renamed.println("</script>");
		}
		/// <summary>
		/// Writes three script arrays of default unit positions, one per system and indexed by
		/// combo number. For every combo it reloads the matching entity and asks ReturnUnitDefault
		/// for that system's default position, so this method costs three loadData calls per combo.
		/// </summary>
		private  void populateArrays()
		{
			
			out_Renamed.println("<SCRIPT Language='JavaScript'>");
			out_Renamed.println("var JSArrayMetric = new Array();");
			out_Renamed.println("var JSArrayEnglish = new Array();");
			out_Renamed.println("var JSArrayCustom = new Array();");
			
			// Populate the javascript array variable for downloading the units.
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

			// The page's English system reads the Imperial_Default flags, so the name passed here
			// is "IMPERIAL", not "ENGLISH".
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

			// JSArrayCustom is filled from the SI_Default flags; the Custom branch of
			// UpdateUnitSystem uses getDefaultUnitID instead of this array.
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
		/// <summary>
		/// Scans the entity list most recently loaded and returns the 1-based position of the
		/// flagged default unit for the named system. When several items are flagged the last one
		/// wins: with flags 0, 1, 1 on items 1 to 3 the result is 3. An unknown system name, no
		/// flagged item or any exception all give -1.
		/// </summary>
		private int ReturnUnitDefault(String UnitSystem)
		{
			// Stays -1 unless a flagged item is found, which is what the page receives for a
			// quantity that has no default.
			int unitDefault = -1;
			int index = -1;
			try
			{	
				// The three system checks are separate ifs; only one can match a given name, so at
				// most one loop runs.
				if(UnitSystem.Equals("METRIC"))
					for(index = 1;index <= m_objUnitEntity.Count;index++)
						if(m_objUnitEntity.getItem(index).Metric_Default == 1)
							unitDefault = index;
				// Uses Imperial_Default, which the page treats as the English system.
				if(UnitSystem.Equals("IMPERIAL"))
					for(index = 1;index <= m_objUnitEntity.Count;index++)
						if(m_objUnitEntity.getItem(index).Imperial_Default == 1)
							unitDefault = index;
				// CUSTOM reads the SI_Default flag.
				if(UnitSystem.Equals("CUSTOM"))
					for(index = 1;index <= m_objUnitEntity.Count;index++)
						if(m_objUnitEntity.getItem(index).SI_Default == 1)
							unitDefault = index;
				
			}
			catch(System.Exception)
			{
				// Any failure while reading items yields -1, the same result as finding no
				// default, so callers cannot tell the two apart.
				return -1;
			}
			return unitDefault;
		}

		private static String EncodeJsString(String value)
		{
			// Capacity is the input length; escaped characters grow from one to six characters, so
			// the builder may still need to expand.
			System.Text.StringBuilder sb = new System.Text.StringBuilder(value.Length);
			foreach (char c in value)
			{
				// Covers characters that could end the literal or the script element, or break the
				// line in some script engines; all other characters, non-ASCII included, are
				// copied unchanged.
				if (c == '\\' || c == '"' || c == '\'' || c == '<' || c == '>' || c == '&' || c < 0x20 || c == '\u2028' || c == '\u2029')
					sb.Append("\\u").Append(((int)c).ToString("x4"));
				else
					sb.Append(c);
			}
			// Returns the escaped text without surrounding quotes; the caller adds them.
			return sb.ToString();
		}
		
		/// <summary>
		/// Returns the name set by setPageData, from preferences or from the base fallback; before
		/// setPageData runs it is null.
		/// </summary>
		public override String getAppName()
		{
			return m_strAppName;
		}
		/// <summary>
		/// Releases the unit and preference objects once generation is done; the static m_objUnit
		/// is cleared for every instance, and the string fields are left as they are.
		/// </summary>
		public override void uninitializePage()
		{
			m_objUnit	=	null;
			m_objUnitEntity = null;
			m_objPref = null;
		}

		#endregion
		/// <summary>
		/// Runs the page by hand: initialize, load a sample sizing string, generate the HTML and
		/// uninitialize, in the same order a host would use.
		/// </summary>
		[STAThread]
		public static void  Main(System.String[] args)
		{
			// A new instance starts with null fields, so initializePage and setPageData must both
			// run before generateHTML.
			UnitPage objUnitPage  =  new UnitPage();

			objUnitPage.initializePage();
			 
			// The sample holds a preferences section and a units section, each ending with the
			// same marker sequence; setPageData reads both sections through SizingStringFactory.
			System.String strTemplateString = "CmpSizeSelectorParameters=DATA0='sellaro.sizing.MSPreferences<>APPLICATION_NAME=1~Harp.siz~0~0~0~true<>VOLTAGE=1~230~0~0~0~true<>MOTOR_TYPE=1~SERVO~0~0~0~true<>REDUCER1_TYPE=1~NONE~0~0~0~true<>REDUCER2_TYPE=1~NONE~0~0~0~true<>REDUCER3_TYPE=1~NONE~0~0~0~true<>LOAD_TYPE=1~LEADSCREW~0~0~0~true<>PROFILE_TYPE=1~INDEXING~0~0~0~true<>APPLICATION_TYPE=1~LINEAR~0~0~0~true<>SHOW_IN_APPLICATION=1~HIDE~0~0~0~true<>SELECTION_TYPE=1~DATABASE~0~0~0~true<>MOTOR_FILTER=1~ALL~0~0~0~true<>DRIVE_FILTER=1~ALL~0~0~0~true'#$@#!!#";
			// Units section with one EntityIDn entry per quantity, plus a UNITSYSTEM entry of
			// ENGLISH.
			strTemplateString = strTemplateString + "CmpSizeUnitsSelection=DATA0='sellaro.units.UnitSelection<>EntityID5=2~~0.0~4~5~true<>EntityID23=2~~0.0~4~23~true<>EntityID11=2~~0.0~4~11~true<>EntityID8=2~~0.0~4~8~true<>EntityID10=2~~0.0~4~10~true<>EntityID22=2~~0.0~1~22~true<>EntityID9=2~~0.0~3~9~true<>EntityID1=2~~0.0~4~1~true<>EntityID12=2~~0.0~2~12~true<>EntityID7=2~~0.0~1~7~true<>EntityID3=2~~0.0~4~3~true<>EntityID27=2~~0.0~1~27~true<>UNITSYSTEM=1~ENGLISH~0~0~0~true<>'#$@#!!#";
			// Supplies the data that the painting methods depend on; without it, generateBody
			// would dereference null fields.
			objUnitPage.setPageData(strTemplateString);

			// generateHTML belongs to the base class and produces the output named by
			// getOutputFileName.
			objUnitPage.generateHTML();
			
			// Clears the unit objects after output, including the static m_objUnit.
			objUnitPage.uninitializePage();
		}
	}
}
