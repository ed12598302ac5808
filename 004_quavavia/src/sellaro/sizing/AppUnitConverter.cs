/*
 * Converts serialized sizing data strings so that the numeric parameters they carry are expressed
 * in the default unit of their unit entity. convertStringData works out the kind of record from
 * the marker names the string contains, and PerformConversionForStringData hands it to one
 * Convert*FromString method. Except for application and inertia data, each method cuts off a
 * header ending just past the marker and a trailer starting at an object delimiter. It then
 * rebuilds the objects through a SizingStringFactory, converts them, saves them back and joins
 * header, regenerated text and trailer.
 */
using System;
using System.Runtime.InteropServices;

namespace sellaro.sizing
{
	
	using MSPreferences = quavavia.accessories.MSPreferences;
	using sellaro.motionprofile;
	using MotionProfile = sellaro.motionprofile.MotionProfile;
	using MotionSegment = sellaro.motionprofile.MotionSegment;
	using IndexingProfile = sellaro.motionprofile.IndexingProfile;
	using UnitConverter = sellaro.units.UnitConverter;
	using UnitSelection = sellaro.units.UnitSelection;
	
	[ProgId("Sizing_Engine.AppUnitConverter"), ComVisible(true)]
	public class AppUnitConverter
	{
		
		/// <summary>
		/// Marker names searched for in incoming strings. The text up to one character past the
		/// matching marker is kept as the header.
		/// </summary>
		private const System.String APPLICATION_HEADER = "CmpSizeApplicationHeader";
		private const System.String MECHANICAL_COMPONENT = "CmpSizeMechanicalComponentParameters";
		private const System.String MOTION_SEGMENT = "CmpSizeMotionSegmentParameters";
		private const System.String SELECTOR_PREFERENCE = "CmpSizeSelectorParameters";
		private const System.String MOTION_PROFILE = "CmpSizeMotionProfileParameters";
		private const System.String USER_DEFINED_APP = "CmpSizeUserDefinedApp";
		private const System.String INERTIA_DATA = "CmpSizeInertiaData";
		/// <summary>
		/// Type codes returned by DetectComponentType. APPLICATION_ID, whose value is 1, is also
		/// the application index passed to the factory loads and saves.
		/// </summary>
		private const int APPLICATION_ID = 1;
		private const int MECH_COMP_ID = 2;
		private const int SEGMENT_ID = 3;
		private const int PREFERENCE_ID = 4;
		private const int MULTISEG_ID = 5;
		private const int USERAPP_ID = 8;
		private const int INERTIA_DATA_ID = 9;
		private const int INDEXING_ID = 99;
		private const System.String COMP_PREFIX = "COMP";
		/// <summary>
		/// INT_DELIM ends each COMPn component in mechanical-component data, and INTER_OBJECT_DELIM
		/// marks where a record's trailer begins. INTER_PARAM_DELIM ends the class name inside a
		/// component.
		/// </summary>
		private const System.String INT_DELIM = "#$@";
		private const System.String INTER_OBJECT_DELIM = "#!!#";
		private const System.String INTER_PARAM_DELIM = "<>";
		/// <summary>
		/// Single converter instance, used by convertObject and by the per-segment load
		/// conversions.
		/// </summary>
		internal UnitConverter objUnitConverter = new UnitConverter();
		
		public AppUnitConverter()
		{
		} //AppUnitConverter
		
		public virtual System.String convertStringData(System.String strData)
		{
			System.String strRetData = "";
			
			int intComponentType = DetectComponentType(strData);
			// Only a zero code aborts here; any other detected type proceeds to conversion.
			if (intComponentType == 0)
			{
				throw new sellaro.exception.DataException("Un-identified Data String - cannot be converted !");
			} //if
			
			strRetData = PerformConversionForStringData(strData, intComponentType);
			
			return strRetData;
		} //convertStringData
		
		
		public virtual DBPersistent convertObject(DBPersistent objToConvert, UnitSelection objUnitSelection)
		{
			// Walks the object's parameters and changes them in place. The same instance is
			// returned, so callers' casts back to the concrete type hold.
			System.Collections.IEnumerator objParamEnum = objToConvert.ParameterEnumerator;
			
			while (objParamEnum.MoveNext())
			{
				Parameter objParam = (Parameter) objParamEnum.Current;
				// String parameters and those with no unit entity are left alone. Every other
				// value is converted from its current UnitID to the entity's default unit and then
				// relabelled with that unit, so a second pass converts default to default.
				if (objParam.Type != Parameter.TYPE_STRING)
				{
					if (objParam.UnitEntityID != sellaro.units.UnitEntity.NON_ENTITY_ID)
					{
						objParam.FloatValue = objUnitConverter.ConvertUnit(objParam.FloatValue, objParam.UnitEntityID, objParam.UnitID, objParam.UnitEntityID, UnitSelection.getDefaultUnitID(objParam.UnitEntityID));
						objParam.UnitID = UnitSelection.getDefaultUnitID(objParam.UnitEntityID);
					} //if
				} //if
			} //while
			return objToConvert;
		} //convertObject
		
		
		public virtual System.String convertStringData(System.String strData, UnitSelection objUnitSelection)
		{
			System.String strRetData = "";
			return strRetData;
		} //convertStringData#2
		
		public virtual bool convertApplication(SizingFactory objFactory, UnitSelection objUnitSelection)
		{
			return false;
		} //convertApplication
		
		public virtual bool convertApplication(SizingFactory objFactory)
		{
			return false;
		} //convertApplication#2
		
		
		private int DetectComponentType(System.String strData)
		{
			int intType = 0;
			if (!strData.Equals((System.String) null))
			{
				// The order of the checks decides overlaps. An application header wins over
				// everything, and a motion profile counts as multi-segment only if a segment
				// marker is also present. A string containing none of the markers is treated as
				// inertia data.
				if (strData.IndexOf(APPLICATION_HEADER) != - 1)
				{
					intType = APPLICATION_ID;
				} //if
				else if (strData.IndexOf(MOTION_PROFILE) != - 1)
				{
					if (strData.IndexOf(MOTION_SEGMENT) != - 1)
					{
						intType = MULTISEG_ID;
					} //if
					else
					{
						intType = INDEXING_ID;
					} //if
				} //if
				else if (strData.IndexOf(MECHANICAL_COMPONENT) != - 1)
				{
					intType = MECH_COMP_ID;
				} //if
				else if (strData.IndexOf(SELECTOR_PREFERENCE) != - 1)
				{
					intType = PREFERENCE_ID;
				} //if
				else if (strData.IndexOf(USER_DEFINED_APP) != - 1)
				{
					intType = USERAPP_ID;
				} //if
				else
				{
					intType = INERTIA_DATA_ID;
				} //if
			} //if
			return intType;
		} //DetectComponentType
		
		
		private System.String PerformConversionForStringData(System.String strData, int ComponentType)
		{
			System.String strRetData = "";
			SizingStringFactory objSFactory = new SizingStringFactory("", "");
			UnitSelection objUnitSelection = null;
			
			objUnitSelection = new UnitSelection();
			
			//Conversion Of Application String
			if (ComponentType == APPLICATION_ID)
			{
				// Application strings are returned unchanged. The type codes are distinct, so at
				// most one of the independent branches below runs, and an unmatched code yields an
				// empty string.
				strRetData = strData;
				//Conversion For Multi-Segment
			} //if
			if (ComponentType == MULTISEG_ID)
			{
				strRetData = ConvertMultiSegmentFromString(strData, objSFactory, objUnitSelection);
				//Conversion For Indexing
			} //if
			if (ComponentType == INDEXING_ID)
			{
				strRetData = ConvertIndexingFromString(strData, objSFactory, objUnitSelection);
				//Conversion For Mechanical Components
			} //if
			if (ComponentType == MECH_COMP_ID)
			{
				strRetData = ConvertMechCompFromString(strData, objSFactory, objUnitSelection);
				//Conversion For Preferences
			} //if
			if (ComponentType == PREFERENCE_ID)
			{
				strRetData = ConvertPrefrencesFromString(strData, objSFactory, objUnitSelection);
				//Conversion For UserDefined Application
			} //if
			if (ComponentType == USERAPP_ID)
			{
				strRetData = ConvertUserAppFromString(strData, objSFactory, objUnitSelection);
				//Conversion For Inertia Fields
			} //if
			if (ComponentType == INERTIA_DATA_ID)
			{
				strRetData = ConvertInertiaDataFromString(strData, objSFactory, objUnitSelection);
			} //if
			return strRetData;
		} //PerformConversionForStringData
		
		
		private System.String ConvertMultiSegmentFromString(System.String strData, SizingStringFactory objStringFactory, UnitSelection objUnitSelection)
		{
			System.String strRetData = "";
			System.String strHeader = "";
			System.String strSegment = "";
			System.String strTrailer = "";
			
			//get motion profile header string
			strHeader = strData.Substring(0, (strData.IndexOf(MOTION_PROFILE) + MOTION_PROFILE.Length + 1) - (0));
			strData = strData.Substring(strData.IndexOf(strHeader) + strHeader.Length, (strData.Length) - (strData.IndexOf(strHeader) + strHeader.Length));
			
			//get motion profile parameters String
			System.String strMotionProfile = strData.Substring(0, (strData.IndexOf(MOTION_SEGMENT)));
			strTrailer = strMotionProfile.Substring(strMotionProfile.IndexOf(INTER_OBJECT_DELIM));
			strMotionProfile = strMotionProfile.Substring(0, (strMotionProfile.IndexOf(strTrailer)));
			
			
			//get motion segment parameters string
			strData = strData.Substring(strData.IndexOf(strMotionProfile) + strMotionProfile.Length + INTER_OBJECT_DELIM.Length);
			System.String strMotionSegment = "CmpSizeMotionSegmentParameters=";
			strData = strData.Substring(strData.IndexOf(strMotionSegment) + strMotionSegment.Length);
			strTrailer = strData.Substring(strData.IndexOf(INTER_OBJECT_DELIM));
			strData = strData.Substring(0, (strData.IndexOf(strTrailer)));
			
			//Load motion profile from motion profile string
			MotionProfile objMProfile = new MotionProfile();
			objMProfile = objStringFactory.loadMotionProfileFromString(APPLICATION_ID, strMotionProfile, strData);
			
			// Segments are addressed from 1 through objMProfile.Count inclusive.
			int Count = 1;
			while (Count <= objMProfile.Count)
			{
				MotionSegment objMSeg = objMProfile.getSegment(Count);
				objMSeg = (MotionSegment) convertObject(objMSeg, objUnitSelection);
				// After the generic conversion, linear loads also convert thrust as a force and
				// load as a mass. Any other profile type is cast to a rotary load and converts
				// torque and inertia instead.
				if ("LINEARPROFILE".Equals(objMSeg.ProfileType))
				{
					LinearLoadParameter loadObj = (LinearLoadParameter) objMSeg.Load;
					float fltVal;
					fltVal = loadObj.getThrust();
					fltVal = (float) objUnitConverter.ConvertUnit(fltVal, sellaro.units.UnitEntity.FORCE_ID, loadObj.ThrustUnit, sellaro.units.UnitEntity.FORCE_ID, UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.FORCE_ID));
					loadObj.setThrust(fltVal, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.FORCE_ID));
					fltVal = loadObj.getLoad();
					fltVal = (float) objUnitConverter.ConvertUnit(fltVal, sellaro.units.UnitEntity.MASS_ID, loadObj.LoadUnit, sellaro.units.UnitEntity.MASS_ID, UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.MASS_ID));
					loadObj.setLoad(fltVal, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.MASS_ID));
				}
				else
				{
					RotaryLoadParameter loadObj = (RotaryLoadParameter) objMSeg.Load;
					float fltVal;
					fltVal = loadObj.getTorque();
					fltVal = (float) objUnitConverter.ConvertUnit(fltVal, sellaro.units.UnitEntity.TORQUE_ID, loadObj.TorqueUnit, sellaro.units.UnitEntity.TORQUE_ID, UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.TORQUE_ID));
					loadObj.setTorque(fltVal, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.TORQUE_ID));
					fltVal = loadObj.getInertia();
					fltVal = (float) objUnitConverter.ConvertUnit(fltVal, sellaro.units.UnitEntity.INERTIA_ID, loadObj.InertiaUnit, sellaro.units.UnitEntity.INERTIA_ID, UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.INERTIA_ID));
					loadObj.setInertia(fltVal, sellaro.units.UnitSelection.getDefaultUnitID(sellaro.units.UnitEntity.INERTIA_ID));
				} //if
				Count++;
			} //while
			// The converted profile is saved to the factory and read back as text under the motion
			// profile key for reassembly.
			objStringFactory.saveMotionProfile(AppUnitConverter.APPLICATION_ID, objMProfile);
			strSegment = objStringFactory.getIndividualString(MOTION_PROFILE);
			
			//generate string with converted parameter in common format
			strRetData = strHeader + strSegment + strTrailer;
			
			return strRetData;
		} //ConvertMultiSegmentFromString
		
		
		private System.String ConvertIndexingFromString(System.String strData, SizingStringFactory objStringFactory, UnitSelection objUnitSelection)
		{
			System.String strRetData = "";
			System.String strHeader = "";
			System.String strMotionProfile = "";
			System.String strTrailer = "";
			
			//get motion profile header string
			strHeader = strData.Substring(0, (strData.IndexOf(MOTION_PROFILE) + MOTION_PROFILE.Length + 1) - (0));
			// Same header cut as for multi-segment data. Here the trailer starts at the first
			// object delimiter, which must be present, otherwise Substring throws
			// ArgumentOutOfRangeException.
			strData = strData.Substring(strData.IndexOf(strHeader) + strHeader.Length, (strData.Length) - (strData.IndexOf(strHeader) + strHeader.Length));
			strTrailer = strData.Substring(strData.IndexOf(INTER_OBJECT_DELIM), strData.Length - strData.IndexOf(INTER_OBJECT_DELIM));
			strData = strData.Substring(0, (strData.IndexOf(strTrailer)));
			
			//Load motion profile from motion profile string
			IndexingProfile objIndex = new IndexingProfile();
			
			objIndex = objStringFactory.loadIndexingProfileFromString(APPLICATION_ID, strData);
			
			// The indexing profile itself is the only object converted; this path has no
			// per-segment loads.
			objIndex = (IndexingProfile) convertObject(objIndex, objUnitSelection);
			
			objStringFactory.saveIndexingProfile(APPLICATION_ID, objIndex);
			strMotionProfile = objStringFactory.getIndividualString(MOTION_PROFILE);
			
			//generate string with converted parameter in common format
			strRetData = strHeader + strMotionProfile + strTrailer;
			
			return strRetData;
		} //ConvertIndexingFromString
		
		
		private System.String ConvertMechCompFromString(System.String strData, SizingStringFactory objStringFactory, UnitSelection objUnitSelection)
		{
			// The loop tries the keys COMP0 through COMP4, five in total; keys absent from the
			// data are skipped.
			int intLoadCount = 3;
			int intMechCount = 1;
			int total = intLoadCount + intMechCount;
			System.String strRetData = "";
			System.String strHeader = "";
			System.String strSplitString = "";
			System.String strTrailer = "";
			strHeader = strData.Substring(0, (strData.IndexOf(MECHANICAL_COMPONENT) + MECHANICAL_COMPONENT.Length + 1) - (0));
			strData = strData.Substring(strData.IndexOf(strHeader) + strHeader.Length, (strData.Length) - (strData.IndexOf(strHeader) + strHeader.Length));
			// Mechanical data may have no trailer. In that case all remaining text is component
			// data and strTrailer stays empty.
			if (strData.IndexOf(INTER_OBJECT_DELIM) != - 1)
			{
				strTrailer = strData.Substring(strData.IndexOf(INTER_OBJECT_DELIM), strData.Length - strData.IndexOf(INTER_OBJECT_DELIM));
				strData = strData.Substring(0, (strData.IndexOf(strTrailer)));
			} //if
			System.String strParams = "";
			System.String strComp = "";
			System.String strMech = "";
			System.String strDestClass = "";
			strMech += strHeader;
			int Count = 0;
			while (Count <= total)
			{
				strParams = "";
				strComp = COMP_PREFIX + Count;
				if (strData.IndexOf(strComp) != - 1)
				{
					// Each component runs from its key to the first INT_DELIM in the remaining
					// text, and strData is then advanced past that delimiter. Components must
					// therefore appear in ascending key order for each cut to end at its own
					// delimiter.
					strParams = strData.Substring(strData.IndexOf(strComp), (strData.IndexOf(INT_DELIM)) - (strData.IndexOf(strComp)));
					strData = strData.Substring(strData.IndexOf(strParams) + strParams.Length + INT_DELIM.Length);
					// The class name lies between the first apostrophe and the first
					// INTER_PARAM_DELIM of the component.
					strDestClass = strParams.Substring(strParams.IndexOf("'") + 1, (strParams.IndexOf(INTER_PARAM_DELIM)) - (strParams.IndexOf("'") + 1));
					
					DBPersistent objDB = null;
					System.Type objType;
					// Looked up first by the name as given, then in DBPersistent's assembly with
					// throwOnError set. An unknown name throws TypeLoadException, and a type not
					// derived from DBPersistent throws InvalidCastException, both before any
					// factory work.
					objType = System.Type.GetType(strDestClass, false) ?? typeof(DBPersistent).Assembly.GetType(strDestClass, true);
					if (!typeof(DBPersistent).IsAssignableFrom(objType))
					{
						throw new System.InvalidCastException("Type " + objType.FullName + " is not a DBPersistent type.");
					} //if
					objDB = (DBPersistent) System.Activator.CreateInstance(objType);
					
					// COMP0 is the load. Keys 1 to 4 are mechanical components, loaded and saved
					// under their own key number.
					if (Count == 0)
					{
						objDB = (Load) objStringFactory.loadLoadComponentFromString(APPLICATION_ID, strParams);
						objDB = (Load) convertObject(objDB, objUnitSelection);
						objStringFactory.saveLoadComponent(AppUnitConverter.APPLICATION_ID, (sellaro.sizing.Load) objDB);
					}
					else
					{
						objDB = (MechanicalComponent) objStringFactory.loadMechnaicalComponentFromString(APPLICATION_ID, Count, strParams);
						objDB = (MechanicalComponent) convertObject(objDB, objUnitSelection);
						objStringFactory.saveMechanicalComponent(APPLICATION_ID, Count, (MechanicalComponent) objDB);
					} //if
					
					//get string of converted object
					strSplitString = objStringFactory.getIndividualString(MECHANICAL_COMPONENT);
					
					strMech += strSplitString;
					
					
				} //if
				Count++;
			} //while
			//generate string with converted object
			strRetData = strMech + strTrailer;
			
			return strRetData;
		} //ConvertMechCompFromString
		
		
		private System.String ConvertUserAppFromString(System.String strData, SizingStringFactory objStringFactory, UnitSelection objUnitSelection)
		{
			System.String strRetData = "";
			System.String strHeader = "";
			System.String strSplitString = "";
			System.String strTrailer = "";
			
			// Same header, body and trailer split as the other records, keyed on the user-defined
			// application marker.
			strHeader = strData.Substring(0, (strData.IndexOf(USER_DEFINED_APP) + USER_DEFINED_APP.Length + 1) - (0));
			strData = strData.Substring(strData.IndexOf(strHeader) + strHeader.Length, (strData.Length) - (strData.IndexOf(strHeader) + strHeader.Length));
			strTrailer = strData.Substring(strData.IndexOf(INTER_OBJECT_DELIM), strData.Length - strData.IndexOf(INTER_OBJECT_DELIM));
			strData = strData.Substring(0, (strData.IndexOf(strTrailer)));
			
			PriraTorUserDefinedApp objUserApp = new PriraTorUserDefinedApp();
			objUserApp = objStringFactory.loadUserDefinedAppFromString(1, strData);
			objUserApp = (PriraTorUserDefinedApp) convertObject(objUserApp, objUnitSelection);
			
			objStringFactory.saveUserDefinedApp(AppUnitConverter.APPLICATION_ID, objUserApp);
			
			strSplitString = objStringFactory.getIndividualString(USER_DEFINED_APP);
			strRetData = strHeader + strSplitString + strTrailer;
			
			return strRetData;
		} //ConvertUserAppFromString
		
		
		private System.String ConvertInertiaDataFromString(System.String strData, SizingStringFactory objStringFactory, UnitSelection objUnitSelection)
		{
			System.String strRetData = "";
			
			// Inertia data gets no header or trailer cut. The whole string is parsed, each
			// component is converted by a 0-based index, and the result is only the factory's
			// regenerated inertia text.
			InertiaOfField objInertiaField = new InertiaOfField();
			objInertiaField = objStringFactory.loadInertiaOfFieldFromString(1, strData);
			InertiaComponent objComponent = null;
			for (int i = 0; i < objInertiaField.ComponentCount; i++)
			{
				objComponent = objInertiaField.getComponent(i);
				objComponent = (InertiaComponent) convertObject(objComponent, objUnitSelection);
			} //for	
			objStringFactory.saveInertiaComponent(AppUnitConverter.APPLICATION_ID, objInertiaField);
			
			strRetData = objStringFactory.getIndividualString(INERTIA_DATA);
			return strRetData;
		} //ConvertInertiaDataFromString
		
		
		private System.String ConvertPrefrencesFromString(System.String strData, SizingStringFactory objStringFactory, UnitSelection objUnitSelection)
		{
			System.String strRetData = "";
			System.String strHeader = "";
			System.String strSplitString = "";
			System.String strTrailer = "";
			
			// Preferences use the same split. The body is loaded as MSPreferences, converted and
			// saved back before the pieces are rejoined.
			strHeader = strData.Substring(0, (strData.IndexOf(SELECTOR_PREFERENCE) + SELECTOR_PREFERENCE.Length + 1) - (0));
			strData = strData.Substring(strData.IndexOf(strHeader) + strHeader.Length, (strData.Length) - (strData.IndexOf(strHeader) + strHeader.Length));
			strTrailer = strData.Substring(strData.IndexOf(INTER_OBJECT_DELIM), strData.Length - strData.IndexOf(INTER_OBJECT_DELIM));
			strData = strData.Substring(0, (strData.IndexOf(strTrailer)));
			
			quavavia.accessories.MSPreferences objPrefs = new quavavia.accessories.MSPreferences();
			objPrefs = (MSPreferences) objStringFactory.loadPreferncesFromString(AppUnitConverter.APPLICATION_ID, strData);
			objPrefs = (MSPreferences) convertObject(objPrefs, objUnitSelection);
			
			objStringFactory.savePreferences(AppUnitConverter.APPLICATION_ID, (System.Object) objPrefs);
			strSplitString = objStringFactory.getIndividualString(SELECTOR_PREFERENCE);
			
			strRetData = strHeader + strSplitString + strTrailer;
			
			return strRetData;
		} //ConvertPrefrencesFromString
	} //AppUnitConverter
} //namespace sellaro.sizing
