/*
 * Converts sizing data between objects and one delimited text string. The constructor splits an
 * incoming string into named sections held in fields. Load methods parse a section back into
 * objects, creating each class by reflection from the class name stored in the text. Save methods
 * rebuild a section from an object's parameters. Each stored item is a block such as
 * SEG1='ClassName<>Name=Type~Str~Float~Unit~Entity~Entered<>...'#$@, and CurrentString joins the
 * non-empty sections as Name=data#!!#. Segments and components are found by prefix plus sequence
 * number, so save and load must agree on numbering, while inertia data uses its own count-prefixed
 * layout with different separators.
 */
using System;
using System.Collections;
using sellaro.motionprofile;
using sellaro.units;
using sellaro.exception;
using quavavia.motionProfile;
using quavavia.sizing;

namespace sellaro.sizing
{
	/// <summary>
	/// Keeps one string per section in instance fields: loads read those fields and saves replace
	/// them. One instance therefore both parses and builds a combined string, and state left by
	/// earlier calls carries into later ones. That state includes replaced segment data, cam text
	/// and lift-cam text.
	/// </summary>
	public class SizingStringFactory : SizingFactory
	{
		//delimiters order of preference for splitting
		private const string INT_DELIM = "#$@";
		/// <summary>
		/// Separates the six fields inside one parameter record: type, string value, float value,
		/// unit ID, unit entity ID and entered flag. The name is split off before them with "=". A
		/// string value containing this character would shift every later field when read back.
		/// </summary>
		private const string PARAM_INTERN_DELIM = "~";
		/// <summary>
		/// Separates the class name from the parameters, the parameters from one another, and the
		/// header fields of profile and group strings. Readers always cut at the first occurrence,
		/// so no stored value may contain it.
		/// </summary>
		private const string INTER_PARAM_DELIM = "<>";
		/// <summary>
		/// Ends each section in the combined string. splitIntoIndividualStrings reads a section
		/// from its name up to the first occurrence after it, so every section it finds must be
		/// followed by one.
		/// </summary>
		private const string INTER_OBJECT_DELIM = "#!!#";
		/// <summary>
		/// Separates a segment's parameters from its load record, which is the load type followed
		/// by four values. getSaveString writes it for segments only, and setStringToObject splits
		/// it off again.
		/// </summary>
		private const string SEG_LOAD_DELIM = "@#@#@";

		/// <summary>
		/// Component and segment blocks start with prefix, sequence number and =', such as SEG1='
		/// or COMP0='. The trailing =' keeps a search for SEG1 from matching SEG10.
		/// </summary>
		private const string SEGMENT_ID_PREFIX = "SEG";
		private const string COMP_ID_PREFIX = "COMP";
		/// <summary>
		/// Every remaining section prefix is DATA, so blocks in those sections look alike and are
		/// told apart only by which section field holds them. Each of those sections stores a
		/// single block numbered 0.
		/// </summary>
		private const string SELECTOR_PREFIX = "DATA";
		private const string PROFILE_PREFIX = "DATA";
		private const string APPLICATION_PREFIX = "DATA";
		private const string UNITS_PREFIX = "DATA";
		private const string USER_INFO_PREFIX = "DATA";
		private const string USER_DEFINED_APP_PREFIX = "DATA";

		/// <summary>
		/// Section strings hold the text between SectionName= and the following #!!# in the read
		/// string, or the output of the latest save. An empty string means the section is absent,
		/// and the load methods report that with a DataException.
		/// </summary>
		private string m_ApplicationHeaderData = "";
		private string m_MotionProfileData = "";
		private string m_MotionSegmentData = "";
		private string m_MechanicalComponentData = "";
		/// <summary>
		/// Holds only the save string of the most recently saved mechanical component or load.
		/// getIndividualString returns it for the mechanical-component request instead of the whole
		/// section.
		/// </summary>
		private string m_CurrMechComp = "";
		private string m_SelectorPrefrencesData = "";
		private string m_UnitsSelectionData = "";
		private string m_UserInfoData = "";
		private string m_UserDefinedApp = "";

		//Inertia Calc Data
		private const string NO_OF_COMPONENTS = "$$$";
		private const string NO_OF_PARAMETERS = "@@@";
		private const string PARMETER_SEPARATOR = "< >";
		private const string COMPONENT_SEPARATOR = "$@#!$@#!";
		private string m_InertiaData = "";

		//MSAdvMotionProfile Data
		private const string GROUP_DELIM = "#$G@";
		/// <summary>
		/// Group-string markers: each group is written as GRPn=&lt;&gt;...#$G@. A lift-cam block
		/// that starts with GRPCAM and ends with #$GRPCAM@ may directly follow a plain segment
		/// group.
		/// </summary>
		private const string GROUP_PREFIX = "GRP";
		private const string CAM_PREFIX = "GRPCAM";
		private const string CAM_END = "#$GRPCAM@";
		/// <summary>
		/// Marks an optional leading field of the advanced profile string. When it is absent, the
		/// displayed graph defaults to Velocity.
		/// </summary>
		private const string GRAPH_OPTION = "Graph=";
		/// <summary>
		/// Sections for the advanced profile and its groups. They are filled only by
		/// splitIntoIndividualStrings and are never written back by CurrentString, and
		/// loadGroupProfile needs both.
		/// </summary>
		private string m_MotionProfileCollectionData = "";
		private string m_MotionGroupData = "";
		/// <summary>
		/// Scratch text shared between loadGroupProfile and the helpers it calls. The group loop
		/// sets these before loadLiftcam and loadMotionCamProfileFromString read them, so those
		/// helpers see whatever the latest group that set them left behind.
		/// </summary>
		private string m_LiftCamData;
		private string m_MotionCamData;

		/// <summary>
		/// Section table: element 0 is the code that getSaveString and setStringToObject test to
		/// choose a block prefix. Element 1 is the section name used in the combined string. Codes
		/// 1, 9, 10 and 11 match no prefix branch there; those sections are built and parsed by
		/// dedicated methods.
		/// </summary>
		private static readonly string[] APPLICATION_HEADER ={"1", "CmpSizeApplicationHeader"};
		private static readonly string[] MECHANICAL_COMPONENT ={"2","CmpSizeMechanicalComponentParameters"};
		private static readonly string[] MOTION_SEGMENT ={"3","CmpSizeMotionSegmentParameters"};
		private static readonly string[] SELECTOR_PREFERENCE ={"4","CmpSizeSelectorParameters"};
		private static readonly string[] MOTION_PROFILE ={"5","CmpSizeMotionProfileParameters"};
		private static readonly string[] UNITS_SELECTION ={"6","CmpSizeUnitsSelection"};
		private static readonly string[] USER_INFO ={"7","CmpSizeUserInfo"};
		private static readonly string[] USER_DEFINED_APP ={"8","CmpSizeUserDefinedApp"};
		private static readonly string[] INERTIA_CALC_DATA={"9","CmpSizeInertiaData"};
		private static readonly string[] MOTION_PROFILE_COLLECTION={"10","CmpSizeAdvancedMotionProfileParameters"};
		private static readonly string[] MOTION_GROUP={"11","CmpSizeMotionGroupParameters"};


		//local variables for SizingInertiaData
		private int m_intInertiaCompType;
		/// <summary>
		/// Holds the component count read by the latest loadInertiaOfFieldFromString call. The type
		/// code of the component being parsed is kept in the field just above.
		/// </summary>
		private int m_intCompNumber;

		/// <summary>
		/// The read string is split once, in the constructor; the write string is only stored.
		/// </summary>
		private string m_ReadFromString;
		private string m_WriteToString;

		/// <summary>
		/// Public scratch value that most save methods and several helpers overwrite with the last
		/// string they built, or with the last class name looked up. Its content therefore depends
		/// on the most recent call.
		/// </summary>
		public string MyTemp;
		/// <summary>
		/// Rebuilds the combined string from the eight basic sections in a fixed order: header,
		/// profile, segments, mechanical, selector, units, user info, user-defined app. Empty
		/// sections are skipped and each present one ends with #!!#. With only header H and profile
		/// P the result is CmpSizeApplicationHeader=H#!!#CmpSizeMotionProfileParameters=P#!!#.
		/// Inertia, advanced-profile and group data are not included.
		/// </summary>
		public virtual string CurrentString
		{
			get
			{
				string myExtString="";

				if(m_ApplicationHeaderData!="")
					myExtString = myExtString + APPLICATION_HEADER[1] + "=" + m_ApplicationHeaderData + INTER_OBJECT_DELIM;

				if(m_MotionProfileData!="")
					myExtString = myExtString + MOTION_PROFILE[1] + "=" + m_MotionProfileData + INTER_OBJECT_DELIM;

				if(m_MotionSegmentData!="")
					myExtString = myExtString + MOTION_SEGMENT[1] + "=" + m_MotionSegmentData + INTER_OBJECT_DELIM;

				if(m_MechanicalComponentData!="")
					myExtString = myExtString + MECHANICAL_COMPONENT[1] + "=" + m_MechanicalComponentData + INTER_OBJECT_DELIM;

				if(m_SelectorPrefrencesData!="")
					myExtString = myExtString + SELECTOR_PREFERENCE[1] + "=" + m_SelectorPrefrencesData + INTER_OBJECT_DELIM;

				if(m_UnitsSelectionData!="")
					myExtString = myExtString + UNITS_SELECTION[1] + "=" + m_UnitsSelectionData + INTER_OBJECT_DELIM;

				if(m_UserInfoData!="")
					myExtString = myExtString + USER_INFO[1] + "=" + m_UserInfoData + INTER_OBJECT_DELIM;

				if(m_UserDefinedApp!="")
					myExtString = myExtString + USER_DEFINED_APP[1] + "=" + m_UserDefinedApp + INTER_OBJECT_DELIM;

				return myExtString;
			}
		}

		/// <summary>
		/// Splitting happens here, so the section fields reflect ReadFromThis from construction on.
		/// An empty read string leaves every section empty, and loads throw until a save fills
		/// them.
		/// </summary>
		public SizingStringFactory(string ReadFromThis, string WriteToThis)
		{
			m_ReadFromString = ReadFromThis;
			m_WriteToString = WriteToThis;

			splitIntoIndividualStrings();
		}

		/// <summary>
		/// Finds the block starting SEG&lt;n&gt;=' in the segment section, creates the class named
		/// there and fills its parameters and load. AppID plays no part in the lookup.
		/// </summary>
		public override MotionSegment LoadSegment(int AppID, int intSegmentNo)
		{

			DBPersistent objSegment = null;
			objSegment = internal_loadData(intSegmentNo, this.m_MotionSegmentData, SEGMENT_ID_PREFIX, MOTION_SEGMENT);
			return ((sellaro.motionprofile.MotionSegment) objSegment);
		}

		/// <summary>
		/// Expects the profile section in the form saveMotionProfile writes:
		/// DATA0='Class&lt;&gt;count&lt;&gt;type&lt;&gt;'. It creates the profile class, sets its
		/// type and then loads segments 1 to count from the segment section. That section must
		/// therefore hold SEG1 through SEGcount.
		/// </summary>
		public override MotionProfile loadMotionProfile(int intAppID)
		{
			if(m_MotionProfileData.Equals(""))
				throw new DataException("No data to load into Object");

			string strFullMPString;
			strFullMPString = m_MotionProfileData;
			int intProfileIndex;
			int intSegmentCount;
			string strSegmentCount;
			string strClassName;
			string strPrefix;
			intProfileIndex = 0;
			intSegmentCount = 0;
			strSegmentCount = "";
			strPrefix=PROFILE_PREFIX  + intProfileIndex + "='";
			// The class name starts after the 7 characters of DATA0=' and ends at the first <>, so
			// the block must begin at index 0 of the section.
			strClassName = strFullMPString.Substring(strPrefix.Length,strFullMPString.IndexOf(INTER_PARAM_DELIM)-strPrefix.Length);

			// Drops everything through the class name and its delimiter. IndexOf finds the name at
			// the start, so the remainder begins with the segment count.
			strFullMPString = strFullMPString.Substring(strFullMPString.IndexOf(strClassName) + strClassName.Length + INTER_PARAM_DELIM.Length, strFullMPString.Length - (strFullMPString.IndexOf(strClassName) + strClassName.Length + INTER_PARAM_DELIM.Length));

			strSegmentCount = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));
			// For DATA0='X.Prof<>3<>Trap<>' the count field is 3, so three segments are loaded.
			// The variable that held the count text is then reused for the profile type, here
			// Trap.
			intSegmentCount = int.Parse(strSegmentCount);
			strFullMPString = strFullMPString.Substring(strFullMPString.IndexOf(strSegmentCount) + strSegmentCount.Length + INTER_PARAM_DELIM.Length, strFullMPString.Length - (strFullMPString.IndexOf(strSegmentCount) + strSegmentCount.Length + INTER_PARAM_DELIM.Length));

			//get ProfileType (String)
			strSegmentCount = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));

			MotionProfile objProfile = null;
			// getClassInstance rejects any class name that is not assignable to MotionProfile.
			objProfile = ((MotionProfile)this.getClassInstance(strClassName, typeof(MotionProfile)));
			objProfile.ProfileType = strSegmentCount;


			// Segments are numbered from 1 and added at the same index, matching the numbering
			// saveMotionProfile uses.
			for(int i = 1; i <= intSegmentCount; i++)
			{
				MotionSegment objSegment = null;
				objSegment = LoadSegment(intAppID,i);
				objProfile.addSegment(objSegment, i);
			}

			return objProfile;
		}

		/// <summary>
		/// Parses the given profile string the same way as loadMotionProfile. First, though, it
		/// replaces this factory's segment section with strSegmentData. The segments therefore come
		/// from that string, and later segment loads and saves on this factory see it too.
		/// </summary>
		public virtual MotionProfile loadMotionProfileFromString(int intAppID, string strProfileData, string strSegmentData)
		{
			if(strProfileData.Equals(""))
				throw new DataException("No data to load into Object");

			string strFullMPString;
			strFullMPString = strProfileData;
			int intProfileIndex;
			int intSegmentCount;
			string strSegmentCount;
			string strClassName;
			string strPrefix;
			intProfileIndex = 0;
			intSegmentCount = 0;
			strSegmentCount = "";
			strPrefix=PROFILE_PREFIX  + intProfileIndex + "='";
			strClassName = strFullMPString.Substring(strPrefix.Length,strFullMPString.IndexOf(INTER_PARAM_DELIM)-strPrefix.Length);

			strFullMPString = strFullMPString.Substring(strFullMPString.IndexOf(strClassName) + strClassName.Length + INTER_PARAM_DELIM.Length, strFullMPString.Length - (strFullMPString.IndexOf(strClassName) + strClassName.Length + INTER_PARAM_DELIM.Length));

			strSegmentCount = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));
			intSegmentCount = int.Parse(strSegmentCount);
			strFullMPString = strFullMPString.Substring(strFullMPString.IndexOf(strSegmentCount) + strSegmentCount.Length + INTER_PARAM_DELIM.Length, strFullMPString.Length - (strFullMPString.IndexOf(strSegmentCount) + strSegmentCount.Length + INTER_PARAM_DELIM.Length));

			//get ProfileType (String)
			strSegmentCount = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));

			MotionProfile objProfile = null;
			objProfile = ((MotionProfile)this.getClassInstance(strClassName, typeof(MotionProfile)));
			objProfile.ProfileType = strSegmentCount;

			this.m_MotionSegmentData=strSegmentData;

			for(int i = 1; i <= intSegmentCount; i++)
			{
				MotionSegment objSegment = null;
				objSegment = LoadSegment(intAppID,i);
				objProfile.addSegment(objSegment, i);
			}

			return objProfile;
		}

		/// <summary>
		/// Builds an advanced profile from two sections. The collection string gives the class,
		/// optional graph, group count, domain, master-velocity settings and profile type. The
		/// group string holds one block per group, loaded as an automatic cam, motion cam, indexing
		/// profile or single segment. Each group is added with running start and end indexes.
		/// </summary>
		public virtual AdvancedMotionProfile loadGroupProfile(int intAppID)
		{
			// Both sections must be non-empty; otherwise the else branch throws.
			if((!m_MotionProfileCollectionData.Equals(""))&&(!m_MotionGroupData.Equals("")))
			{
				string strFullMPString=m_MotionProfileCollectionData;
				int intGroupCount=0;
				int intGroupCounterIndex=0;
				string strGroupCounterIndex="";
				string strClassName;
				string strPrefix;
				string strGraphString="";

				strPrefix=PROFILE_PREFIX  + intGroupCounterIndex + "='";
				strClassName = strFullMPString.Substring(strPrefix.Length,strFullMPString.IndexOf(INTER_PARAM_DELIM)-strPrefix.Length);
		    
				strFullMPString = strFullMPString.Substring(strFullMPString.IndexOf(strClassName) + strClassName.Length + INTER_PARAM_DELIM.Length, strFullMPString.Length - (strFullMPString.IndexOf(strClassName) + strClassName.Length + INTER_PARAM_DELIM.Length));


				// The Graph= test looks anywhere in the remainder, but the value is taken from the
				// first field, so when present it must come right after the class name. For
				// Graph=Position<>2<>..., the graphs value becomes Position.
				strGraphString="";
				if(strFullMPString.IndexOf(GRAPH_OPTION)>=0)
				{
					strGraphString = strFullMPString.Substring(0, strFullMPString.IndexOf(INTER_PARAM_DELIM));
					strFullMPString = strFullMPString.Substring(strFullMPString.IndexOf(strGraphString) + strGraphString.Length + INTER_PARAM_DELIM.Length, strFullMPString.Length - (strFullMPString.IndexOf(strGraphString) + strGraphString.Length + INTER_PARAM_DELIM.Length));
					strGraphString = strGraphString.Substring(strGraphString.IndexOf(GRAPH_OPTION) + GRAPH_OPTION.Length, strGraphString.Length - (strGraphString.IndexOf(GRAPH_OPTION) + GRAPH_OPTION.Length));
				}
				else
					strGraphString = "Velocity";

				strGroupCounterIndex = strFullMPString.Substring(0, strFullMPString.IndexOf(INTER_PARAM_DELIM));
				// The field after the optional graph field is the group count.
				intGroupCount = int.Parse(strGroupCounterIndex);

				// A count of zero or less is rejected before any group is read.
				if(intGroupCount<=0)
					throw new DataException("No Group Data to load object");
			
				strFullMPString = strFullMPString.Substring(strFullMPString.IndexOf(strGroupCounterIndex) + strGroupCounterIndex.Length + INTER_PARAM_DELIM.Length, strFullMPString.Length - (strFullMPString.IndexOf(strGroupCounterIndex) + strGroupCounterIndex.Length + INTER_PARAM_DELIM.Length));


				//get ProfileType (String)
				strGroupCounterIndex = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));

				// subIndex points one character past the delimiter that ends the profile-type
				// field. For a remainder Trap<>' of length 7, IndexOf gives 4 and subIndex is 7.
				// That equals the length, so only the closing quote follows and no master data is
				// read. Anything longer is taken as the extended layout.
				int subIndex = strFullMPString.IndexOf(INTER_PARAM_DELIM)+INTER_PARAM_DELIM.Length+1;
				int fullLength = strFullMPString.Length;
				string masterDomain="";
				string masterVelocity="";
				string masterSpacing="";
				string masterWeight="";
				string masterParam="";
				if(fullLength!=subIndex)
				{
					if(fullLength> subIndex)
					{
						// In the extended layout, the field just read is the domain. It is
						// followed by a master-velocity field and then the real profile type,
						// which replaces the earlier value.
						masterDomain=strGroupCounterIndex;
						strFullMPString = strFullMPString.Substring(strFullMPString.IndexOf(strGroupCounterIndex) + strGroupCounterIndex.Length + INTER_PARAM_DELIM.Length, strFullMPString.Length - (strFullMPString.IndexOf(strGroupCounterIndex) + strGroupCounterIndex.Length + INTER_PARAM_DELIM.Length));
					
						masterVelocity = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));
						strFullMPString = strFullMPString.Substring(strFullMPString.IndexOf(masterVelocity) + masterVelocity.Length + INTER_PARAM_DELIM.Length, strFullMPString.Length - (strFullMPString.IndexOf(masterVelocity) + masterVelocity.Length + INTER_PARAM_DELIM.Length));

						//get ProfileType (String)
						strGroupCounterIndex = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));

						// _________Start: seeting the master velocity parameters
						string velocitySegmentHeader="MASTER_VELOCITY=2~~";
						// The master-velocity field follows the parameter layout with type 2 and
						// an empty string value. After the 19-character header, the next three ~
						// fields sit in the slots for float value, unit ID and unit entity ID.
						// They become spacing, weight and the master parameter.
						string tempVelStr = masterVelocity.Substring(velocitySegmentHeader.Length,masterVelocity.Length-velocitySegmentHeader.Length);
						masterSpacing = tempVelStr.Substring(0,tempVelStr.IndexOf(PARAM_INTERN_DELIM));
						tempVelStr = tempVelStr.Substring(masterSpacing.Length+1,tempVelStr.Length-(masterSpacing.Length+1));
						masterWeight = tempVelStr.Substring(0,tempVelStr.IndexOf(PARAM_INTERN_DELIM));
						tempVelStr = tempVelStr.Substring(masterWeight.Length+1,tempVelStr.Length-(masterWeight.Length+1));
						// masterParam ends at the next ~, so the entered flag after it is not
						// read.
						masterParam=tempVelStr.Substring(0,tempVelStr.IndexOf(PARAM_INTERN_DELIM));
						// _________end: seeting the master velocity parameters
					}

				}

				AdvancedMotionProfile objProfile = null;
				objProfile = ((AdvancedMotionProfile)this.getClassInstance(strClassName, typeof(AdvancedMotionProfile)));
				objProfile.GraphsToDisplay=strGraphString;
				// Only the CAMPROFILE domain stores the master-velocity settings. Any other
				// domain, including none, is recorded as VELOCITYPROFILE.
				if(masterDomain.Equals("CAMPROFILE"))
				{
					objProfile.ProfileType = strGroupCounterIndex;
					objProfile.ProfileDomainType = masterDomain;
					objProfile.setMasterVelocity(masterSpacing,masterWeight,masterParam);
				}
				else
				{
					objProfile.ProfileType = strGroupCounterIndex;
					objProfile.ProfileDomainType = "VELOCITYPROFILE";
				}

				// The group section also starts with DATA0='Class<>. That class is read and must
				// be assignable to MotionGroup before any group is parsed.
				string strFullMGString="";
				strFullMGString=m_MotionGroupData;

				strPrefix=PROFILE_PREFIX  + intGroupCounterIndex + "='";
				strClassName = strFullMGString.Substring(strPrefix.Length,strFullMGString.IndexOf(INTER_PARAM_DELIM)-strPrefix.Length);
		    
				strFullMGString = strFullMGString.Substring(strFullMGString.IndexOf(strClassName) + strClassName.Length + INTER_PARAM_DELIM.Length, strFullMGString.Length - (strFullMGString.IndexOf(strClassName) + strClassName.Length + INTER_PARAM_DELIM.Length));

				MotionGroup mTemGroup = null;
				mTemGroup = (MotionGroup)this.getClassInstance(strClassName, typeof(MotionGroup));
			
				string newString="";
				newString = strFullMGString;
				string groupString=newString;
				int intStartIndex=0;
				bool isComactType=false;
				// Groups are numbered from 1. intStartIndex keeps a running position across
				// groups: each group starts at the running total, which then grows by the group's
				// segment count or by one.
				for(int i=1;i<= intGroupCount;i++)
				{
					isComactType=false;

					strPrefix = GROUP_PREFIX+i+"=";

					// Takes the text after GRPi=<> up to the first #$G@ in the remaining group
					// string. Because groupString is trimmed after each group, that delimiter
					// closes the current group.
					newString = groupString.Substring(groupString.IndexOf(strPrefix) + strPrefix.Length + INTER_PARAM_DELIM.Length, groupString.IndexOf(GROUP_DELIM)-(groupString.IndexOf(strPrefix) + strPrefix.Length + INTER_PARAM_DELIM.Length));
					// A SEG0 found after the start marks a group whose class name follows =SEG0='.
					// For the CAMPROFILE domain the name follows =DATA0=' instead, and the text
					// after =SEG0' is kept as the cam data. When no such SEG0 is found, the class
					// name comes from the else branch below.
					int firstMCIndex = newString.IndexOf("SEG0");
					if(firstMCIndex>0)
					{
						string segPrefix="";
						string segSecond="";
						if(masterDomain.Equals("CAMPROFILE"))
						{
							segPrefix="=DATA0='";
							segSecond="=SEG0'";
							m_MotionCamData = newString.Substring(newString.IndexOf(segSecond)+segSecond.Length,newString.Length-(newString.IndexOf(segSecond)+segSecond.Length));
						}
						else
							segPrefix="=SEG0='";											
						strClassName = newString.Substring(newString.IndexOf(segPrefix) + segPrefix.Length, newString.IndexOf(INTER_PARAM_DELIM)-(newString.IndexOf(segPrefix) + segPrefix.Length));
					}
					else
					{
						// Here the class name is the text after the first DATA0=' in the remaining
						// group string, not in newString.
						string myDataStr = PROFILE_PREFIX  + intGroupCounterIndex + "='";
						string tempWork = groupString.Substring(0,groupString.IndexOf(myDataStr)+myDataStr.Length);
						tempWork = groupString.Substring(groupString.IndexOf(tempWork)+tempWork.Length,groupString.Length-(groupString.IndexOf(tempWork)+tempWork.Length));
						strClassName = tempWork.Substring(0,tempWork.IndexOf(INTER_PARAM_DELIM));
					}

					// Branches on the fully qualified class name. Any name other than the three
					// listed is treated as a single motion segment.
					if(strClassName.Equals("quavavia.motionProfile.AutomaticCam"))
					{
						IndexingProfile indexing_Profile = null;
						indexing_Profile = this.loadIndexingProfileFromString(intAppID,newString);

						mTemGroup = new MotionGroup();
						mTemGroup.objGroupPointer=indexing_Profile;
						mTemGroup.vClassName=strClassName;
						mTemGroup.vStartIndex = intStartIndex;

						// An automatic cam whose cycle and cam master distances are equal ends at
						// start+Count-1; otherwise it ends at start+Count. Either way the running
						// index advances by Count. With start 0 and Count 4, the end is 3 or 4 and
						// the next group starts at 4.
						if(((AutomaticCam)indexing_Profile).CycleMasterDist==((AutomaticCam)indexing_Profile).CamMasterDist)
							mTemGroup.vEndIndex = intStartIndex+((MotionProfile)indexing_Profile).Count-1;
						else
							mTemGroup.vEndIndex = intStartIndex+((MotionProfile)indexing_Profile).Count;

						intStartIndex = intStartIndex + ((MotionProfile)indexing_Profile).Count;

						objProfile.addGroup(mTemGroup,i);
					}
					else if(strClassName.Equals("quavavia.motionProfile.MotionCamSegment"))
					{
						MotionCamSegment motion_Cam_Profile=null;
						// Reads m_MotionCamData, which only the CAMPROFILE path above sets, so it
						// holds the text from this group or from the latest earlier group that set
						// it.
						motion_Cam_Profile = loadMotionCamProfileFromString();

						mTemGroup = new MotionGroup();
						mTemGroup.objGroupPointer=motion_Cam_Profile;
						mTemGroup.vClassName=strClassName;
						mTemGroup.vStartIndex = intStartIndex;
						mTemGroup.vEndIndex = intStartIndex;
						intStartIndex = intStartIndex + 1;
						
						objProfile.addGroup(mTemGroup,i);
					}
					else if(strClassName.Equals("quavavia.motionProfile.MSIndexing"))
					{
						IndexingProfile indexing_Profile = null;
						indexing_Profile = this.loadIndexingProfileFromString(intAppID,newString);

						mTemGroup = new MotionGroup();
						mTemGroup.objGroupPointer=indexing_Profile;
						mTemGroup.vClassName=strClassName;
						mTemGroup.vStartIndex = intStartIndex;
						// An indexing group covers Count positions. With start 5 and Count 3 it
						// spans 5 to 7, and the next group starts at 8.
						mTemGroup.vEndIndex = intStartIndex + ((MotionProfile)indexing_Profile).Count-1;
						intStartIndex = intStartIndex + ((MotionProfile)indexing_Profile).Count;

						objProfile.addGroup(mTemGroup,i);
					}
					else
					{
						string segType="";
						string segTemp="";
						// Replaces the factory's segment section with this group's text so
						// LoadSegment can find its SEG0 block. This overwrites any segment data
						// loaded earlier.
						m_MotionSegmentData=newString;

						MotionSegment ourSeg=null;
					
						// The load type is the field after @#@#@, as written by
						// getSegmentLoadData, for example LinearLoad or RotaryLoad.
						segTemp = newString.Substring(newString.IndexOf(SEG_LOAD_DELIM),newString.Length-newString.IndexOf(SEG_LOAD_DELIM));
						segType = segTemp.Substring(SEG_LOAD_DELIM.Length,segTemp.IndexOf(INTER_PARAM_DELIM)-SEG_LOAD_DELIM.Length);

						if(segType.Equals("LinearLoad"))
						{
							// LoadSegment with 0 looks for SEG0=' in the group text. The cast
							// follows the load type, and a load type other than the two named
							// leaves ourSeg null.
							ourSeg = (LinearSegment) LoadSegment(intAppID,0);
						}
						else if(segType.Equals("RotaryLoad"))
						{
							ourSeg = (RotarySegment) LoadSegment(intAppID,0);
						}

						mTemGroup = new MotionGroup();
						

						isComactType=false;

						// Looks past the current group and its #$G@ delimiter. A block that starts
						// immediately with GRPCAM is a lift cam attached to this segment.
						string tempGroupString = groupString.Substring(groupString.IndexOf(newString)+newString.Length,groupString.Length-(groupString.IndexOf(newString)+newString.Length));
						tempGroupString = tempGroupString.Substring(tempGroupString.IndexOf(GROUP_DELIM)+GROUP_DELIM.Length,tempGroupString.Length- (tempGroupString.IndexOf(GROUP_DELIM)+GROUP_DELIM.Length));

						LiftCam objLiftCam = null;
						int tempIndex1 = tempGroupString.IndexOf(CAM_PREFIX);
						int tempIndex2 = tempGroupString.IndexOf(CAM_END);
						//if segment has cam
						if(tempIndex1==0)						
						{
							// Marks the lift-cam block as consumed so the trimming after the
							// branches skips it as well. Its peak and RMS values then replace
							// those on the segment's load.
							isComactType=true;
							this.m_LiftCamData = tempGroupString.Substring(tempIndex1,tempIndex2-tempIndex1);
							objLiftCam = this.loadLiftcam();
						
							if(segType.Equals("LinearLoad"))
							{
								LinearLoadParameter ourLoadSegment = (LinearLoadParameter) ourSeg.Load;
								// The lift cam's LIFT_PEAK_THRUST and LIFT_RMS_THRUST parameters
								// supply both value and unit. The rotary branch reads these same
								// thrust names for its torques.
								ourLoadSegment.setPeakThrust(objLiftCam.getFloatValue("LIFT_PEAK_THRUST"), objLiftCam.getUnitID("LIFT_PEAK_THRUST"));
								ourLoadSegment.setRMSThrust(objLiftCam.getFloatValue("LIFT_RMS_THRUST"), objLiftCam.getUnitID("LIFT_RMS_THRUST"));
								ourSeg.Load = ourLoadSegment;
							}
							else if(segType.Equals("RotaryLoad"))
							{
								RotaryLoadParameter ourRotarySegment = (RotaryLoadParameter) ourSeg.Load;
								ourRotarySegment.setPeakTorque(objLiftCam.getFloatValue("LIFT_PEAK_THRUST"), objLiftCam.getUnitID("LIFT_PEAK_THRUST"));
								ourRotarySegment.setRMSTorque(objLiftCam.getFloatValue("LIFT_RMS_THRUST"), objLiftCam.getUnitID("LIFT_RMS_THRUST"));
								ourSeg.Load = ourRotarySegment;
							}
						}
						else
							isComactType=false;

						if(objLiftCam!=null)
						{
							mTemGroup.setAnalysisProfilePointer(objLiftCam);
							mTemGroup.AnalysisProfileStatus=true;
						}
						else
						{
							// Without a lift cam, peak and RMS are both set to the segment's
							// constant thrust or torque, in its stored unit.
							mTemGroup.setAnalysisProfilePointer(null);
							mTemGroup.AnalysisProfileStatus=false;

							if(segType.Equals("LinearLoad"))
							{
								LinearLoadParameter ourLoadSegment = (LinearLoadParameter) ourSeg.Load;
								ourLoadSegment.setPeakThrust(ourLoadSegment.getThrust(), ourLoadSegment.ThrustUnit);
								ourLoadSegment.setRMSThrust(ourLoadSegment.getThrust(), ourLoadSegment.ThrustUnit);
								ourSeg.Load = ourLoadSegment;
							}
							else if(segType.Equals("RotaryLoad"))
							{
								RotaryLoadParameter ourRotarySegment = (RotaryLoadParameter) ourSeg.Load;
								ourRotarySegment.setPeakTorque(ourRotarySegment.getTorque(), ourRotarySegment.TorqueUnit);
								ourRotarySegment.setRMSTorque(ourRotarySegment.getTorque(), ourRotarySegment.TorqueUnit);
								ourSeg.Load = ourRotarySegment;

							}
						}

						// A single segment occupies one position, so its start and end indexes are
						// equal.
						mTemGroup.objGroupPointer=ourSeg;
						mTemGroup.vStartIndex = intStartIndex;
						mTemGroup.vEndIndex = intStartIndex;
						intStartIndex = intStartIndex + 1;
						
						objProfile.addGroup(mTemGroup,i);
					}

					// Advances past the current group and its #$G@. When a lift cam was used, it
					// also skips the lift-cam text plus #$GRPCAM@, so the next iteration starts at
					// the following GRP block.
					groupString = groupString.Substring(groupString.IndexOf(newString)+newString.Length,groupString.Length-(groupString.IndexOf(newString)+newString.Length));
					groupString = groupString.Substring(groupString.IndexOf(GROUP_DELIM)+GROUP_DELIM.Length,groupString.Length-(groupString.IndexOf(GROUP_DELIM)+GROUP_DELIM.Length));
					if(isComactType)
						groupString = groupString.Substring(groupString.IndexOf(m_LiftCamData)+m_LiftCamData.Length+CAM_END.Length,groupString.Length-(groupString.IndexOf(m_LiftCamData)+m_LiftCamData.Length+CAM_END.Length));
				}

				return objProfile;
			}
			else
			{
				throw new DataException("No data to load into Object");
			}
		}

		/// <summary>
		/// Parses m_LiftCamData: it drops the 9-character GRPCAM=&lt;&gt; header, reads the class
		/// name after DATA0=', and fills a LiftCam from the DATA0 block. The class must be
		/// assignable to LiftCam.
		/// </summary>
		private LiftCam loadLiftcam()
		{
			string strFullMPString=m_LiftCamData;
			string strSegmentClassPointer;
			int D0 = 0;
			string strDATA0 = "GRPCAM=<>";
			strFullMPString = strFullMPString.Substring(strDATA0.Length,strFullMPString.Length-strDATA0.Length);

			string strDataPrefix = PROFILE_PREFIX  + D0 + "='";
			strSegmentClassPointer = strFullMPString.Substring(strDataPrefix.Length,strFullMPString.IndexOf(INTER_PARAM_DELIM)-strDataPrefix.Length);

			LiftCam objSegment = null;
			objSegment = ((LiftCam)this.getClassInstance(strSegmentClassPointer, typeof(LiftCam)));
			objSegment = ((LiftCam)this.setStringToObject(strFullMPString, MOTION_PROFILE, 0, objSegment));
			return objSegment;
		}

		/// <summary>
		/// Expects the profile section in the form saveIndexingProfile writes:
		/// count&lt;&gt;type&lt;&gt;DATA0='Class&lt;&gt;params'#$@. The type is applied after the
		/// class is created, and the parameters are filled from the DATA0 block.
		/// </summary>
		public override IndexingProfile loadIndexingProfile(int intAppID)
		{
			if(m_MotionProfileData.Equals(""))
				throw new DataException("No data to load into Object");


			string strFullMPString;
			strFullMPString = m_MotionProfileData;


			string strSegmentClassPointer;
			int D0 = 0;
			string strDATA0 = "";
			string strDATA1 = "";
			string strDataPrefix = "";
			strDataPrefix = PROFILE_PREFIX  + D0 + "='";

			// The count field is cut off here; the type field after it becomes ProfileType.
			strDATA0 = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));
			strFullMPString = strFullMPString.Substring(strDATA0.Length+INTER_PARAM_DELIM.Length,strFullMPString.Length-(strDATA0.Length+INTER_PARAM_DELIM.Length));

			strDATA1 = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));
			strFullMPString = strFullMPString.Substring(strDATA1.Length + INTER_PARAM_DELIM.Length,strFullMPString.Length-(strDATA1.Length+INTER_PARAM_DELIM.Length));

			// After count and type are removed, the text begins with DATA0=', whose 7 characters
			// come right before the class name.
			strSegmentClassPointer = strFullMPString.Substring(strDataPrefix.Length,strFullMPString.IndexOf(INTER_PARAM_DELIM)-strDataPrefix.Length);

			IndexingProfile objSegment = null;
			objSegment = ((IndexingProfile)this.getClassInstance(strSegmentClassPointer, typeof(IndexingProfile)));
			((MotionProfile)objSegment).ProfileType = strDATA1;
			// After filling, each listed parameter's stored float value is passed to
			// setMotionParam, and then the profile is computed. MOVE_TIME is applied both first
			// and last.
			objSegment = ((IndexingProfile)this.setStringToObject(strFullMPString, MOTION_PROFILE, 0, objSegment));

			((IndexingProfile)objSegment).setMotionParam("MOVE_TIME",((IndexingProfile)objSegment).getParameter("MOVE_TIME").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("MOVE_DISPLACEMENT",((IndexingProfile)objSegment).getParameter("MOVE_DISPLACEMENT").FloatValue);

			((IndexingProfile)objSegment).setMotionParam("MAXIMUM_VELOCITY",((IndexingProfile)objSegment).getParameter("MAXIMUM_VELOCITY").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("ACCELERATION",((IndexingProfile)objSegment).getParameter("ACCELERATION").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("DECELERATION",((IndexingProfile)objSegment).getParameter("DECELERATION").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("ACCELERATION_TIME",((IndexingProfile)objSegment).getParameter("ACCELERATION_TIME").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("DECELERATION_TIME",((IndexingProfile)objSegment).getParameter("DECELERATION_TIME").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("DWELL_TIME",((IndexingProfile)objSegment).getParameter("DWELL_TIME").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("ACCELERATION_DISPLACEMENT",((IndexingProfile)objSegment).getParameter("ACCELERATION_DISPLACEMENT").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("DECELERATION_DISPLACEMENT",((IndexingProfile)objSegment).getParameter("DECELERATION_DISPLACEMENT").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("CONSTANT_DISPLACEMENT",((IndexingProfile)objSegment).getParameter("CONSTANT_DISPLACEMENT").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("CONSTANT_TIME",((IndexingProfile)objSegment).getParameter("CONSTANT_TIME").FloatValue);
			((IndexingProfile)objSegment).setMotionParam("MOVE_TIME",((IndexingProfile)objSegment).getParameter("MOVE_TIME").FloatValue);


			((IndexingProfile)objSegment).ComputeProfile();

			return objSegment;
		}


		/// <summary>
		/// Uses the same layout as loadIndexingProfile but reads the given string. It computes the
		/// profile without re-applying the motion parameters. loadGroupProfile uses it for
		/// automatic-cam and indexing groups.
		/// </summary>
		public virtual IndexingProfile loadIndexingProfileFromString(int intAppID, string strData)
		{
			if(strData.Equals(""))
				throw new DataException("No data to load into Object");

			string strFullMPString;
			strFullMPString = strData;


			string strSegmentClassPointer="";
			int D0 = 0;
			string strDATA0 = "";
			string strDataPrefix = "";
			string strDATA1="";
			strDataPrefix = PROFILE_PREFIX  + D0 + "='";

			strDATA0 = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));
			strFullMPString = strFullMPString.Substring(strDATA0.Length+INTER_PARAM_DELIM.Length,strFullMPString.Length-(strDATA0.Length+INTER_PARAM_DELIM.Length));

			strDATA1 = strFullMPString.Substring(0,strFullMPString.IndexOf(INTER_PARAM_DELIM));
			strFullMPString = strFullMPString.Substring(strDATA1.Length + INTER_PARAM_DELIM.Length,strFullMPString.Length-(strDATA1.Length+INTER_PARAM_DELIM.Length));

			strSegmentClassPointer = strFullMPString.Substring(strDataPrefix.Length,strFullMPString.IndexOf(INTER_PARAM_DELIM)-strDataPrefix.Length);

			IndexingProfile objSegment = null;
			objSegment = ((IndexingProfile)this.getClassInstance(strSegmentClassPointer, typeof(IndexingProfile)));

			((MotionProfile)objSegment).ProfileType = strDATA1;

			objSegment = ((IndexingProfile)this.setStringToObject(strFullMPString, MOTION_PROFILE, 0, objSegment));

			objSegment.ComputeProfile();
			return objSegment;
		}

		/// <summary>
		/// Reads m_MotionCamData, which loadGroupProfile sets beforehand. The class name lies
		/// between the first =DATA0=' and the first &lt;&gt; in that text. The DATA0 block supplies
		/// the parameters before ComputeProfile runs.
		/// </summary>
		public virtual MotionCamSegment loadMotionCamProfileFromString()
		{
			string strFullMPString;
			strFullMPString = m_MotionCamData;


			string strSegmentClassPointer="";
			string strDataPrefix = "";

			strDataPrefix = "=DATA0='";
			strSegmentClassPointer = strFullMPString.Substring(strFullMPString.IndexOf(strDataPrefix)+strDataPrefix.Length,strFullMPString.IndexOf(INTER_PARAM_DELIM)-(strFullMPString.IndexOf(strDataPrefix)+strDataPrefix.Length));

			MotionCamSegment motionCamProfile = null;
			motionCamProfile = ((MotionCamSegment)this.getClassInstance(strSegmentClassPointer, typeof(MotionCamSegment)));
			motionCamProfile = ((MotionCamSegment)this.setStringToObject(strFullMPString, MOTION_PROFILE, 0, motionCamProfile));

			motionCamProfile.ComputeProfile();
			return motionCamProfile;
		}
		#region "Mechanical Component : private functions"
		/// <summary>
		/// Mechanical components are looked up as COMP&lt;n&gt;=' in the mechanical section, using
		/// the same numbering saveMechanicalComponent writes.
		/// </summary>
		public override MechanicalComponent loadMechanicalComponent(int intAppID, int intSequence)
		{
			DBPersistent objComponent=null;
			objComponent = internal_loadData(intSequence, m_MechanicalComponentData, COMP_ID_PREFIX, MECHANICAL_COMPONENT);
			return ((MechanicalComponent) objComponent);
		}

		/// <summary>
		/// The given string must begin with COMP&lt;CompID&gt;='. Only that prefix's length is
		/// used, so the class name is read from that offset up to the first &lt;&gt;.
		/// </summary>
		public virtual MechanicalComponent loadMechnaicalComponentFromString(int intAppID, int CompID, string strData)
		{
			if(strData.Equals(""))
				throw new DataException("No data to load into Object");

			string strComponentTest = COMP_ID_PREFIX + CompID+ "='";
			string strClassName;
			strClassName = strData.Substring(strComponentTest.Length, strData.IndexOf(INTER_PARAM_DELIM) - strComponentTest.Length);

			DBPersistent objComponent = null;
			objComponent = ((DBPersistent)this.getClassInstance(strClassName));		
			objComponent = setStringToObject(strData, MECHANICAL_COMPONENT, CompID, objComponent);

			return ((MechanicalComponent) objComponent);

		}
		#endregion

		#region "Load methods"

		/// <summary>
		/// Selector preferences, units, user info and user-defined app data each hold one DATA0
		/// block in their own section. Each loads it through internal_loadData with sequence 0.
		/// </summary>
		public override object loadPreferences(int intAppID)
		{
			DBPersistent objPreferences = null;
			objPreferences = internal_loadData(0, m_SelectorPrefrencesData, SELECTOR_PREFIX, SELECTOR_PREFERENCE);
			return objPreferences;
		}

		public virtual UnitSelection loadUnitsSelection(int intAppID)
		{
			DBPersistent objUnits = null;
			objUnits = internal_loadData(0, m_UnitsSelectionData, UNITS_PREFIX, UNITS_SELECTION);
			return ((UnitSelection) objUnits);
		}

		public virtual MSUserInfo loadUserInfo(int intAppID)
		{
			DBPersistent objUserInfo = null;
			objUserInfo = internal_loadData(0, m_UserInfoData, USER_INFO_PREFIX, USER_INFO);
			return ((MSUserInfo) objUserInfo);
		}

		public virtual PriraTorUserDefinedApp loadUserDefinedApp(int intAppID)
		{
			DBPersistent objUserDefinedApp = null;
			objUserDefinedApp = internal_loadData(0, m_UserDefinedApp, USER_DEFINED_APP_PREFIX, USER_DEFINED_APP);
			return ((PriraTorUserDefinedApp) objUserDefinedApp);
		}

		public virtual PriraTorUserDefinedApp loadUserDefinedAppFromString(int intAppID, string strData)
		{
			if(strData.Equals(""))
				throw new DataException("No data to load into Object");

			string strClassName = "";
			string strDataPrefix = "DATA0='";
			// Expects the string to start with DATA0=' (7 characters); the class name runs from
			// there up to the first <>.
			strClassName = strData.Substring(strDataPrefix.Length, strData.IndexOf(INTER_PARAM_DELIM) - strDataPrefix.Length);

			DBPersistent objComponent = null;
			objComponent = ((DBPersistent)this.getClassInstance(strClassName));
			objComponent = setStringToObject(strData, USER_DEFINED_APP, 0, objComponent);

			return ((PriraTorUserDefinedApp) objComponent);
		}

		public virtual DBPersistent loadPreferncesFromString(int intAppID, string strData)
		{
			if(strData.Equals(""))
				throw new DataException("No data to load into Object");

			string strClassName = "";
			string strDataPrefix = "DATA0='";
			strClassName = strData.Substring(strDataPrefix.Length, strData.IndexOf(INTER_PARAM_DELIM) - strDataPrefix.Length);

			DBPersistent objComponent = null;
			objComponent = ((DBPersistent)this.getClassInstance(strClassName));
			objComponent = setStringToObject(strData, SELECTOR_PREFERENCE, 0, objComponent);

			return objComponent;
		}

		/// <summary>
		/// The header uses its own fixed-order layout rather than the parameter layout, so
		/// setApplicationFromString parses it.
		/// </summary>
		public override SizingApplication loadApplication(int intAppID)
		{
			if(m_ApplicationHeaderData.Equals(""))
				throw new DataException("No data to load into Object");

			string strAppData = "";
			strAppData = m_ApplicationHeaderData;

			SizingApplication objApp = new SizingApplication();
			objApp = setApplicationFromString(strAppData);
			return objApp;
		}

		/// <summary>
		/// The load is stored as mechanical component 0, so it shares the COMP0 slot with any
		/// component saved under sequence 0.
		/// </summary>
		public override Load loadLoadComponent(int intAppID)
		{
			DBPersistent objComponent = null;
			objComponent = internal_loadData(0, m_MechanicalComponentData, COMP_ID_PREFIX, MECHANICAL_COMPONENT);
			return ((Load) objComponent);
		}

		public virtual Load loadLoadComponentFromString(int intAppID, string strData)
		{
			if(strData.Equals(""))
				throw new DataException("No data to load into Object");

			// Reads a COMP0 block like loadLoadComponent does, but from the given string, which
			// must start with COMP0='.
			string strComponentTest = "COMP0='";
			string strClassName = strData.Substring(strComponentTest.Length, strData.IndexOf(INTER_PARAM_DELIM) - strComponentTest.Length);

			DBPersistent objComponent = null;
			objComponent = ((DBPersistent)this.getClassInstance(strClassName));
			objComponent = setStringToObject(strData, MECHANICAL_COMPONENT, 0, objComponent);

			return ((Load) objComponent);
		}

		/// <summary>
		/// Parses count$$$INC0=...$@#!$@#!INC1=.... Components are split on the separator, and the
		/// INCi= prefix and parameter count are dropped. The single digit after TYPE~2~~ selects
		/// the shape class, and the remaining records fill it. The input is kept in m_InertiaData
		/// even when it is empty and the method throws.
		/// </summary>
		public virtual InertiaOfField loadInertiaOfFieldFromString(int intAppID, string strData)
		{
			m_InertiaData = strData;

			if(strData.Equals(""))
				throw new DataException("No data to load into Object");

			InertiaOfField objInertiaOfField = new InertiaOfField();
			int intCompCount = 0;
			string strTemp = "";

			// The text before $$$ is the component count. A count of 0 returns an empty
			// InertiaOfField without reading further.
			strTemp = strData.Substring(0, strData.IndexOf(NO_OF_COMPONENTS));
			intCompCount = int.Parse(strTemp);
			m_intCompNumber = intCompCount;
			strData = strData.Substring(strData.IndexOf(NO_OF_COMPONENTS) + NO_OF_COMPONENTS.Length, strData.Length - (strData.IndexOf(NO_OF_COMPONENTS) + NO_OF_COMPONENTS.Length));

			if(intCompCount==0)
				return objInertiaOfField;

			for(int i = 0; i < intCompCount; i++)
			{
				string strComponent = "";
				// The last component has no trailing separator, so when none is found the rest of
				// the string is taken.
				if(strData.IndexOf(COMPONENT_SEPARATOR) > -1)
				{
					strComponent = strData.Substring(0, strData.IndexOf(COMPONENT_SEPARATOR));
					strData = strData.Substring(strData.IndexOf(strComponent) + strComponent.Length + COMPONENT_SEPARATOR.Length, strData.Length - (strData.IndexOf(strComponent) + strComponent.Length + COMPONENT_SEPARATOR.Length));
				}
				else
					strComponent = strData;

				// Components must appear as INC0, INC1 and so on, in order. Only the length of the
				// expected prefix is removed; its position is never searched.
				string strCompPrefix = "INC" + i + "=";
				strComponent = strComponent.Substring(strCompPrefix.Length, strComponent.Length - strCompPrefix.Length);

				//number of parameters
				strTemp = "";
				// The parameter count before @@@ is discarded. Record parsing instead stops when
				// the text runs out.
				strTemp = strComponent.Substring(0, strComponent.IndexOf(NO_OF_PARAMETERS));
				strComponent = strComponent.Substring(strComponent.IndexOf(NO_OF_PARAMETERS) + NO_OF_PARAMETERS.Length, strComponent.Length - (strComponent.IndexOf(NO_OF_PARAMETERS) + NO_OF_PARAMETERS.Length));

				//component type
				strTemp = "TYPE~2~~";
				string strCompType = "";
				// Only one character is read, so type codes must be single digits. In the sample
				// in Main, TYPE~2~~3 gives 3, which is an InertiaSolidRectangle.
				strCompType = strComponent.Substring(strComponent.IndexOf(strTemp) + strTemp.Length, 1);
				m_intInertiaCompType = int.Parse(strCompType);

				InertiaComponent objComp = null;
				// Codes 0 to 5 map, in order, to solid cylinder, hollow cylinder, sphere, solid
				// rectangle, cone and frustum of cone.
				switch(m_intInertiaCompType)
				{
					case 0:
						objComp = new InertiaSolidCylinder();
						break;
					case 1:
						objComp = new InertiaHollowCylinder();
						break;
					case 2:
						objComp = new InertiaSphere();
						break;
					case 3:
						objComp = new InertiaSolidRectangle();
						break;
					case 4:
						objComp = new InertiaCone();
						break;
					case 5:
						objComp = new InertiaFrustumOfCone();
						break;
				}

				// The inertia format separates the name and fields with ~, so it uses the ~-based
				// parser with the < > separator.
				objComp = (InertiaComponent)setInertiaObjectParameters(strComponent, 1, objComp, PARMETER_SEPARATOR);
				objInertiaOfField.addComponent(i, objComp);
				objComp = null;
			}

			return objInertiaOfField;
		}

		/// <summary>
		/// Writes paramCount@@@ followed by TYPE, DESCRIPTION and INERTIA first, each in a fixed
		/// record form. Every other parameter follows as
		/// Name~Type~String~Float~Unit~Entity~Entered. The three fixed names are skipped in the
		/// loop so they are not written twice.
		/// </summary>
		private string strGetInertiaCompParams(InertiaComponent objTempComp)
		{
			string strParams = "";
			int intParamCount = objTempComp.ParameterCount;
			strParams = intParamCount + NO_OF_PARAMETERS;

			System.Collections.IEnumerator enumParams = objTempComp.ParameterEnumerator;

			float fltType = objTempComp.getValue("TYPE");
			// TYPE is written with an empty string value, so the reader's TYPE~2~~ marker finds
			// the type digit right after it.
			strParams += "TYPE~2~~" + fltType + "~1~999~true" + PARMETER_SEPARATOR;

			string strDescription = objTempComp.getStringValue("DESCRIPTION");
			strParams += "DESCRIPTION~1~" + strDescription + "~1~1~1~true" + PARMETER_SEPARATOR;

			float fltInertia = objTempComp.getValue("INERTIA");
			int intInertiaUnit = objTempComp.getUnitID("INERTIA");
			strParams += "INERTIA~2~~" + fltInertia + "~" + intInertiaUnit + "~11~true" + PARMETER_SEPARATOR;

			while(enumParams.MoveNext())
			{
				Parameter par = (Parameter)enumParams.Current;
				string strName = par.Name;

				if(!(strName.Equals("TYPE") || strName.Equals("DESCRIPTION") || strName.Equals("INERTIA")))
				{
					strParams += par.Name + "~";
					strParams += par.Type + "~";
					strParams += par.StringValue + "~";
					strParams += par.FloatValue + "~";
					strParams += par.UnitID + "~";
					strParams += par.UnitEntityID + "~";
					strParams += par.IsEntered;
					strParams += PARMETER_SEPARATOR;
				}
			}
			// Strips the trailing < >, leaving exactly one separator between records.
			strParams = strParams.Substring(0, strParams.Length - PARMETER_SEPARATOR.Length);
			return strParams;
		}
		#endregion

		#region "Save methods"

		/// <summary>
		/// Writes DATA0='Class&lt;&gt;count&lt;&gt;type&lt;&gt;' as the profile section, then saves
		/// segments 1 to count through saveSegment, which replaces any block with the same number.
		/// loadMotionProfile uses the count field to know how many segments to read. A
		/// DataException from a segment is rethrown with the same message.
		/// </summary>
		public override bool saveMotionProfile(int intAppID, MotionProfile objProfile)
		{
			string strProfileData = "";
			int intSegmentCount = objProfile.Count;

			strProfileData = "DATA0='" + objProfile.GetType().FullName + INTER_PARAM_DELIM;
			strProfileData += intSegmentCount + INTER_PARAM_DELIM;
			strProfileData += objProfile.ProfileType + INTER_PARAM_DELIM + "'";

			MyTemp = strProfileData;
			m_MotionProfileData = strProfileData;

			for(int i = 1; i <= intSegmentCount; i++)
			{
				try
				{
					MotionSegment objSegment = objProfile.getSegment(i);
					saveSegment(intAppID, i, objSegment);
				}
				catch(DataException ex)
				{
					throw new DataException(ex.Message);
				}
			}
			return true;
		}

		/// <summary>
		/// Writes count&lt;&gt;type&lt;&gt; in front of the DATA0 block, which is the layout
		/// loadIndexingProfile expects, then saves segments 1 to Count.
		/// </summary>
		public override bool saveIndexingProfile(int intAppID, IndexingProfile objProfile)
		{
			string strProfileData = "";
			strProfileData = getSaveString(intAppID, objProfile, MOTION_PROFILE, 0);
			// For Count 2 and type Trap, the section becomes 2<>Trap<>DATA0='X.Idx<>...'#$@.
			strProfileData = ((MotionProfile)objProfile).Count + INTER_PARAM_DELIM + ((MotionProfile)objProfile).ProfileType + INTER_PARAM_DELIM + strProfileData;

			MyTemp = strProfileData;
			m_MotionProfileData = strProfileData;

			int intSegmentCount = ((MotionProfile)objProfile).Count;
			for(int i = 1; i <= intSegmentCount; i++)
			{
				MotionSegment objSegment = ((MotionProfile)objProfile).getSegment(i);
				saveSegment(intAppID, i, objSegment);
			}
			return true;
		}

		/// <summary>
		/// Removes any existing SEG&lt;n&gt; block and then appends the new one, so re-saving
		/// segment n moves its block to the end. Order does not matter, because loads search by
		/// prefix.
		/// </summary>
		public override bool saveSegment(int intAppID, int SegmentNo, MotionSegment objSegment)
		{
			string strSegmentData = "";
			strSegmentData = m_MotionSegmentData;

			// For a non-null section this test passes, so removal is attempted.
			// removeCurrentComponent leaves the text unchanged when the prefix is absent.
			if(!strSegmentData.Equals((string)null))
			{
				string strSegmentPrefix = SEGMENT_ID_PREFIX + SegmentNo + "='";
				strSegmentData = removeCurrentComponent(strSegmentData, strSegmentPrefix);
				m_MotionSegmentData = strSegmentData;
			}

			string strSaveString = "";
			strSaveString = getSaveString(intAppID, objSegment, MOTION_SEGMENT, SegmentNo);
			MyTemp = strSaveString;

			if(!m_MotionSegmentData.Equals((string)null))
				m_MotionSegmentData = m_MotionSegmentData + strSaveString;
			else
				m_MotionSegmentData = strSaveString;

			return true;
		}

		/// <summary>
		/// Builds INCi=params for every component, joins them with $@#!$@#! and prefixes count$$$.
		/// The result goes to m_InertiaData for getIndividualString; nothing is added to
		/// CurrentString. With zero components the result is 0$$$.
		/// </summary>
		public virtual bool saveInertiaComponent(int intAppID, InertiaOfField objInertiaOfField)
		{
			string strInertiaData = "";
			InertiaComponent objComp = null;
			int intCompCount = objInertiaOfField.ComponentCount;

			for(int i = 0; i < intCompCount; i++)
			{
				objComp = objInertiaOfField.getComponent(i);
				strInertiaData += "INC" + i + "=";
				strInertiaData += strGetInertiaCompParams(objComp);
				strInertiaData += COMPONENT_SEPARATOR;
			}
			// The last separator is stripped only when at least one component was written.
			if(intCompCount > 0)
				strInertiaData = strInertiaData.Substring(0, strInertiaData.Length - COMPONENT_SEPARATOR.Length);

			strInertiaData = intCompCount + NO_OF_COMPONENTS + strInertiaData;
			m_InertiaData = strInertiaData;
			return true;
		}

		/// <summary>
		/// Follows the same replace-then-append scheme as saveSegment, keyed by COMP&lt;n&gt;='.
		/// The new block is also kept on its own in m_CurrMechComp.
		/// </summary>
		public override bool saveMechanicalComponent(int intAppID, int intSequence, MechanicalComponent objComp)
		{
			string strComponentData = "";
			strComponentData = m_MechanicalComponentData;

			if(!strComponentData.Equals((string)null))
			{
				string strComponentPrefix = COMP_ID_PREFIX + intSequence + "='";
				strComponentData = removeCurrentComponent(strComponentData, strComponentPrefix);
				m_MechanicalComponentData = strComponentData;
			}

			string strSaveString = "";
			strSaveString = getSaveString(intAppID, objComp, MECHANICAL_COMPONENT, intSequence);
			MyTemp = strSaveString;
			m_CurrMechComp = strSaveString;

			if(!m_MechanicalComponentData.Equals((string)null))
				m_MechanicalComponentData = m_MechanicalComponentData + strSaveString;
			else
				m_MechanicalComponentData = strSaveString;

			return true;
		}

		/// <summary>
		/// Each of these single-block sections is replaced outright by a DATA0 block built from the
		/// given object.
		/// </summary>
		public override bool savePreferences(int intAppID, object objSelectorParameters)
		{
			string strSaveString = "";
			strSaveString = getSaveString(intAppID, (DBPersistent)objSelectorParameters, SELECTOR_PREFERENCE, 0);
			MyTemp = strSaveString;
			m_SelectorPrefrencesData = strSaveString;
			return true;
		}

		public virtual bool saveUnitsSelection(int intAppID, UnitSelection objUnitsSelection)
		{
			string strSaveString = "";
			strSaveString = getSaveString(intAppID, objUnitsSelection, UNITS_SELECTION, 0);
			MyTemp = strSaveString;
			m_UnitsSelectionData = strSaveString;
			return true;
		}

		public virtual bool saveUserInfo(int intAppID, UserInfo objUserInfo)
		{
			string strSaveString = "";
			strSaveString = getSaveString(intAppID, objUserInfo, USER_INFO, 0);
			MyTemp = strSaveString;
			m_UserInfoData = strSaveString;
			return true;
		}

		public virtual bool saveUserDefinedApp(int intAppID, PriraTorUserDefinedApp objUserDefinedApp)
		{
			string strSaveString = "";
			strSaveString = getSaveString(intAppID, objUserDefinedApp, USER_DEFINED_APP, 0);
			MyTemp = strSaveString;
			m_UserDefinedApp = strSaveString;
			return true;
		}

		/// <summary>
		/// Replaces the header section with the fixed-order layout from getApplicationString.
		/// </summary>
		public override bool saveApplication(SizingApplication objApp)
		{
			string strSaveString = "";
			strSaveString = getApplicationString(objApp);
			MyTemp = strSaveString;
			m_ApplicationHeaderData = strSaveString;
			return true;
		}

		/// <summary>
		/// Saves the load as mechanical component 0, first removing any existing COMP0 block.
		/// </summary>
		public override bool saveLoadComponent(int intAppID, Load objLoad)
		{
			string strComponentData = m_MechanicalComponentData;

			if(!strComponentData.Equals((string)null))
			{
				int intSequence = 0;
				string strComponentPrefix = COMP_ID_PREFIX + intSequence + "='";
				strComponentData = removeCurrentComponent(strComponentData, strComponentPrefix);
				m_MechanicalComponentData = strComponentData;
			}

			string strSaveString = "";
			strSaveString = getSaveString(intAppID, objLoad, MECHANICAL_COMPONENT, 0);
			MyTemp = strSaveString;
			m_CurrMechComp = strSaveString;

			if(!m_MechanicalComponentData.Equals((string)null))
				m_MechanicalComponentData = m_MechanicalComponentData + strSaveString;
			else
				m_MechanicalComponentData = strSaveString;

			return true;
		}
		#endregion

		#region "Miscellaneous methods : private"

		/// <summary>
		/// Thin wrapper that passes its arguments straight to setStringToObject.
		/// </summary>
		private DBPersistent getFilledDataObject(string strFullData, string[] strComponentIdentifier, int intSequence, DBPersistent objComp)
		{

			objComp = setStringToObject(strFullData, strComponentIdentifier, intSequence, objComp);
			return objComp;
		}

		/// <summary>
		/// Returns the text from the prefix to the end of the section. Later blocks stay attached,
		/// so callers cut at delimiters rather than at the end. The prefix must be present in the
		/// text.
		/// </summary>
		private string getCurrentComponent(string strFullData, string strStartFrom)
		{
			return strFullData.Substring(strFullData.IndexOf(strStartFrom), strFullData.Length - strFullData.IndexOf(strStartFrom));
		}


		/// <summary>
		/// Shared loader for prefix-numbered blocks. It checks that the section is non-empty and
		/// cuts from prefix+n=' onward. It then takes the class name up to the first &lt;&gt;,
		/// creates it as a DBPersistent and fills it. For example, sequence 2 with prefix COMP
		/// looks for COMP2='.
		/// </summary>
		private DBPersistent internal_loadData(int intSequence, string strComponentData, string strPrefix, string[] strComponentIdentifier)
		{

			if(strComponentData.Equals("")) throw new sellaro.exception.DataException("No data to Load - Component String empty");

			//get Component Wise Data
			string strComponentPrefix;
			strComponentPrefix = strPrefix + intSequence + "='";

			string strCurrComponentData;
			strCurrComponentData = getCurrentComponent(strComponentData, strComponentPrefix);

			string strClassName;
			// MyTemp receives the class name here as a side effect.
			strClassName = getClassName(strCurrComponentData, strComponentPrefix);
			MyTemp = strClassName;

			DBPersistent objComponent;
			// Resolved against DBPersistent, so any class name in the data must name a
			// DBPersistent subtype.
			objComponent = ((DBPersistent)this.getClassInstance(strClassName));

			objComponent = getFilledDataObject(strCurrComponentData, strComponentIdentifier, intSequence, objComponent);

			return objComponent;
		}

		//this method gives the next Class Name in a string
		private string getClassName(string strFullString, string strStartFrom)
		{
			// The class name lies between the prefix and the first <> in the string. Because
			// callers pass text that starts at the prefix, that first <> follows the class name.
			return strFullString.Substring(strFullString.IndexOf(strStartFrom) + strStartFrom.Length, strFullString.IndexOf(INTER_PARAM_DELIM) - (strFullString.IndexOf(strStartFrom) + strStartFrom.Length));
		}

		private object getClassInstance(string strClassName)
		{
			return getClassInstance(strClassName, typeof(DBPersistent));
		}

		/// <summary>
		/// Resolves a class name taken from the data: first through Type.GetType, then through each
		/// assembly loaded in the current AppDomain, stopping at the first match. The type must be
		/// assignable to objBaseType, or a DataException is thrown. It is then created through its
		/// parameterless constructor.
		/// </summary>
		private object getClassInstance(string strClassName, System.Type objBaseType)
		{
			object objInstance = null;
			System.Type objType = null;
			try
			{
				// Type.GetType with throwOnError set throws TypeLoadException for an unresolved
				// name, which sends the search into the loaded assemblies.
				objType = System.Type.GetType(strClassName, true);
			}
			catch(System.TypeLoadException)
			{
				//look for the type in the loaded assemblies
				foreach(System.Reflection.Assembly objAssembly in System.AppDomain.CurrentDomain.GetAssemblies())
				{
					try
					{
						objType = objAssembly.GetType(strClassName, true);
						break;
					}
					catch(System.TypeLoadException)
					{
					}
				}
			}
			// Limits creation to subclasses or implementations of the requested base type, and
			// turns an unresolved name into a DataException.
			if(objType == null || !objBaseType.IsAssignableFrom(objType))
				throw new sellaro.exception.DataException("Invalid class name in data: " + strClassName);
			// Activator.CreateInstance needs a public parameterless constructor on the resolved
			// type.
			objInstance = System.Activator.CreateInstance(objType);
			return objInstance;
		}

		 //this method gives the string to save for the given components
		private string getSaveString(int appID, DBPersistent objComponent, string[] strType, int intSequence)
		{
			// Builds prefix+n=', then FullName<>, then one record per parameter as
			// Name=Type~String~Float~Unit~Entity~Entered<>. The final <> is dropped, segments get
			// @#@#@ plus load data, and the block closes with '#$@. For segment 1 with parameter
			// A, that gives SEG1='X.Seg<>A=2~~1.5~3~4~True@#@#@LinearLoad<>...'#$@.
			string SaveString = "";

			// Codes 4 to 8 all produce DATA<n>='. Code 1 and codes above 8 produce no prefix.
			if(strType[0] == "2") SaveString = COMP_ID_PREFIX + intSequence + "='";
			if(strType[0] == "3") SaveString =SEGMENT_ID_PREFIX + intSequence + "='";
			if(strType[0] == "4") SaveString = PROFILE_PREFIX + intSequence + "='";
			if(strType[0] == "5") SaveString = PROFILE_PREFIX + intSequence + "='";
			if(strType[0] == "6") SaveString = PROFILE_PREFIX + intSequence + "='";
			if(strType[0] == "7") SaveString = PROFILE_PREFIX + intSequence + "='";
			if(strType[0] == "8") SaveString = PROFILE_PREFIX + intSequence + "='";

			// Loads resolve the class by this full name, so changing a class's namespace or name
			// stops earlier strings from loading.
			SaveString += objComponent.GetType().FullName + INTER_PARAM_DELIM;
			
			System.Collections.IEnumerator enum1 = objComponent.ParameterEnumerator;
			while(enum1.MoveNext())
			{
				Parameter par = (Parameter)enum1.Current;
			
				// Float values are written with the current culture's formatting, and Single.Parse
				// reads them back under the current culture. A round trip therefore assumes both
				// sides use the same culture.
				SaveString += par.Name + "=";
				SaveString += par.Type + PARAM_INTERN_DELIM;
				SaveString += par.StringValue + PARAM_INTERN_DELIM;
				SaveString += par.FloatValue + PARAM_INTERN_DELIM;
				SaveString += par.UnitID + PARAM_INTERN_DELIM;
				SaveString += par.UnitEntityID + PARAM_INTERN_DELIM;
				SaveString += par.IsEntered + INTER_PARAM_DELIM;

			}
			// Removes the trailing <> left by the last record. With no parameters, it removes the
			// <> after the class name instead.
			SaveString = SaveString.Substring(0,SaveString.Length-INTER_PARAM_DELIM.Length);

			if(strType[0] == "3")
			{
				//add HERE the segment Load + parameters
				string strSegmentLoadData;
				strSegmentLoadData = getSegmentLoadData(objComponent);
				SaveString += SEG_LOAD_DELIM + strSegmentLoadData;
			}

			// setStringToObject drops the closing quote with its -1. Both removeCurrentComponent
			// and setStringToObject use #$@ to find the end of the block.
			SaveString += "'" + INT_DELIM;

			MyTemp = SaveString;
			return SaveString;
		}


		/// <summary>
		/// Writes LoadType&lt;&gt;value&lt;&gt;unit&lt;&gt;value&lt;&gt;unit. For LinearLoad that
		/// is load and load unit, then thrust and thrust unit. For any other type it is inertia and
		/// inertia unit, then torque and torque unit. The final unit has no trailing delimiter,
		/// which setSegmentLoad relies on.
		/// </summary>
		private string getSegmentLoadData(DBPersistent objComponent)
		{
			string strStringToSend="";
			MotionSegment temSeg = (MotionSegment)objComponent;
			strStringToSend += temSeg.Load.getloadType() + INTER_PARAM_DELIM;

			// Any load type other than LinearLoad is cast to RotaryLoadParameter.
			if(temSeg.Load.getloadType().Equals("LinearLoad"))
			{
				float loadThre=0;
				int loadUnit=0;
				float temThrust=0;
				int temThrustUnit=0;
				loadThre =((LinearLoadParameter)temSeg.Load).getLoad();
				strStringToSend += loadThre + INTER_PARAM_DELIM;

				loadUnit =((LinearLoadParameter)temSeg.Load).LoadUnit;
				strStringToSend += loadUnit+ INTER_PARAM_DELIM;

				temThrust = ((LinearLoadParameter)temSeg.Load).getThrust();
				strStringToSend += temThrust+ INTER_PARAM_DELIM;

				temThrustUnit = ((LinearLoadParameter)temSeg.Load).ThrustUnit;
				strStringToSend += temThrustUnit;

			}
			else
			{
				float loadThre=0;
				int loadUnit=0;
				float temThrust=0;
				int temThrustUnit=0;
				loadThre =((RotaryLoadParameter)temSeg.Load).getInertia();
				strStringToSend += loadThre + INTER_PARAM_DELIM;

				loadUnit =((RotaryLoadParameter)temSeg.Load).InertiaUnit;
				strStringToSend += loadUnit+ INTER_PARAM_DELIM;

				temThrust = ((RotaryLoadParameter)temSeg.Load).getTorque();
				strStringToSend += temThrust+ INTER_PARAM_DELIM;

				temThrustUnit = ((RotaryLoadParameter)temSeg.Load).TorqueUnit;
				strStringToSend += temThrustUnit;
			}

			return strStringToSend;
		}

		// stores the given String into the given Component's Data
		private DBPersistent setStringToObject(string strToSplit, string[] strType, int intCompNo, DBPersistent classToFill)
		{
			// Finds the block for prefix+n and takes the parameter text between the first <> and
			// the character before #$@, or before the end when no #$@ follows. For code 3 it
			// splits off the segment load. It then fills the parameters and, for segments, the
			// load.
			int intTypeOfComponent = 0;
			if(strToSplit.Equals((string)null)) throw new sellaro.exception.DataException("Invalid Operation - No data available to split !");
			if(intCompNo==-1) 	throw new sellaro.exception.DataException("Invalid Operation - No component specified for extraction !");

			string strComponentPrefix="";
			// The code in element 0 chooses the prefix searched for; codes 4 to 8 all map to DATA.
			if(strType[0].Equals("2"))
			{
				strComponentPrefix = COMP_ID_PREFIX;
				intTypeOfComponent=2;
			}
			if(strType[0].Equals("3"))
			{
				strComponentPrefix = SEGMENT_ID_PREFIX;
				intTypeOfComponent=3;
			}
			if(strType[0].Equals("4"))
			{
				strComponentPrefix = SELECTOR_PREFIX;
				intTypeOfComponent=4;
			}
			if(strType[0].Equals("5"))
			{
				strComponentPrefix = PROFILE_PREFIX;
				intTypeOfComponent=5;
			}
			if(strType[0].Equals("6"))
			{
				strComponentPrefix = UNITS_PREFIX;
				intTypeOfComponent=6;
			}
			if(strType[0].Equals("7"))
			{
				strComponentPrefix = USER_INFO_PREFIX;
				intTypeOfComponent=7;
			}
			if(strType[0].Equals("8"))
			{
				strComponentPrefix = USER_DEFINED_APP_PREFIX;
				intTypeOfComponent=8;
			}

			string strCurrComponentData;
			// The search text has no =' suffix, so callers pass strings in which the wanted block
			// is the first match.
			strCurrComponentData = strToSplit.Substring(strToSplit.IndexOf(strComponentPrefix + intCompNo),strToSplit.Length-strToSplit.IndexOf(strComponentPrefix + intCompNo));

			string strPureData;
			// The INT_DELIM test covers blocks cut off before #$@, such as lift-cam text. Both
			// branches stop one character early to drop the closing quote. For
			// COMP1='X<>A=1~~0~0~0~True'#$@ the result is A=1~~0~0~0~True.
			if(strCurrComponentData.IndexOf(INT_DELIM)==-1)
				strPureData = strCurrComponentData.Substring(strCurrComponentData.IndexOf(INTER_PARAM_DELIM)+INTER_PARAM_DELIM.Length,strCurrComponentData.Length -1 - (strCurrComponentData.IndexOf(INTER_PARAM_DELIM)+INTER_PARAM_DELIM.Length));
			else
				strPureData = strCurrComponentData.Substring(strCurrComponentData.IndexOf(INTER_PARAM_DELIM)+INTER_PARAM_DELIM.Length,strCurrComponentData.IndexOf(INT_DELIM) -1 - (strCurrComponentData.IndexOf(INTER_PARAM_DELIM)+INTER_PARAM_DELIM.Length));

			//separate segment load and other data for SEG( segment) class
			string strSegmentLoadData="";
			// A segment's parameter text ends at @#@#@, and the rest is its load record.
			if(strType[0].Equals("3"))
			{
				strSegmentLoadData = strPureData.Substring(strPureData.IndexOf(SEG_LOAD_DELIM)+SEG_LOAD_DELIM.Length,strPureData.Length -(strPureData.IndexOf(SEG_LOAD_DELIM)+SEG_LOAD_DELIM.Length));
				strPureData = strPureData.Substring(0,strPureData.IndexOf(SEG_LOAD_DELIM));
			}
			classToFill = this.setObjectParameters(strPureData, intTypeOfComponent, classToFill);			
			if(strType[0].Equals("3"))
				classToFill = this.setSegmentLoad(strSegmentLoadData, ((MotionSegment)classToFill));
			return classToFill;
		}

		/// <summary>
		/// Rebuilds the segment's load from LoadType&lt;&gt;v1&lt;&gt;u1&lt;&gt;v2&lt;&gt;u2.
		/// LinearLoad sets load, then thrust. Any other type is read as rotary and sets inertia,
		/// then torque.
		/// </summary>
		private DBPersistent setSegmentLoad(string strSegLoadData, MotionSegment classToFill)
		{
			// The load type is the text before the first <>.
			string classType = strSegLoadData.Substring(0,strSegLoadData.IndexOf(INTER_PARAM_DELIM));
			strSegLoadData = strSegLoadData.Substring(strSegLoadData.IndexOf(INTER_PARAM_DELIM)+INTER_PARAM_DELIM.Length, strSegLoadData.Length -(strSegLoadData.IndexOf(INTER_PARAM_DELIM)+INTER_PARAM_DELIM.Length));

			float ldTemp=0;
			int ldTempUnit=0;
			
			if(classType.Equals("LinearLoad"))
			{
				LinearLoadParameter objLinear = new LinearLoadParameter();

				// For LinearLoad<>10<>1<>5<>2, this reads a load of 10 in unit 1 and a thrust of 5
				// in unit 2.
				string tempStr = strSegLoadData.Substring(0, strSegLoadData.IndexOf(INTER_PARAM_DELIM));
				System.Single sThre = Single.Parse(tempStr);
				ldTemp = (System.Single)sThre;
				strSegLoadData = strSegLoadData.Substring(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length, strSegLoadData.Length -(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length));

				tempStr = strSegLoadData.Substring(0, strSegLoadData.IndexOf(INTER_PARAM_DELIM));
				ldTempUnit = int.Parse(tempStr);
				strSegLoadData = strSegLoadData.Substring(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length, strSegLoadData.Length -(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length));

				((LinearLoadParameter)objLinear).setLoad(ldTemp, ldTempUnit);

				tempStr = strSegLoadData.Substring(0, strSegLoadData.IndexOf(INTER_PARAM_DELIM));
				sThre = Single.Parse(tempStr);
				ldTemp = (System.Single)sThre;
				strSegLoadData = strSegLoadData.Substring(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length, strSegLoadData.Length -(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length));

				// The last unit has no delimiter after it, so the whole remaining text is parsed
				// as that unit.
				tempStr = strSegLoadData;
				ldTempUnit = int.Parse(tempStr);
				strSegLoadData = strSegLoadData.Substring(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length, strSegLoadData.Length -(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length));

				((LinearLoadParameter)objLinear).setThrust(ldTemp, ldTempUnit);


				classToFill.Load = (LoadParameters) objLinear;
				return classToFill;
			}

			else 
			{
				RotaryLoadParameter objRotary = new RotaryLoadParameter();
				string tempStr = strSegLoadData.Substring(0, strSegLoadData.IndexOf(INTER_PARAM_DELIM));
				System.Single sThre = Single.Parse(tempStr);
				ldTemp = (System.Single)sThre;
				strSegLoadData = strSegLoadData.Substring(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length, strSegLoadData.Length -(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length));

				tempStr = strSegLoadData.Substring(0, strSegLoadData.IndexOf(INTER_PARAM_DELIM));
				ldTempUnit = int.Parse(tempStr);
				strSegLoadData = strSegLoadData.Substring(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length, strSegLoadData.Length -(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length));

				((RotaryLoadParameter)objRotary).setInertia(ldTemp, ldTempUnit);

				tempStr = strSegLoadData.Substring(0, strSegLoadData.IndexOf(INTER_PARAM_DELIM));
				sThre = Single.Parse(tempStr);
				ldTemp = (System.Single)sThre;
				strSegLoadData = strSegLoadData.Substring(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length, strSegLoadData.Length -(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length));

				tempStr = strSegLoadData;
				ldTempUnit = int.Parse(tempStr);
				strSegLoadData = strSegLoadData.Substring(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length, strSegLoadData.Length -(strSegLoadData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length));

				((RotaryLoadParameter)objRotary).setTorque(ldTemp, ldTempUnit);

				classToFill.Load = (LoadParameters) objRotary;
				return classToFill;
			}


		}
		// converts the String To paramters and passes it to the function to Set the Parameters to desired class
		private DBPersistent setObjectParameters(string strToSplit, int intParameterType, DBPersistent classTofill)
		{
			// Splits the parameter text on <> and builds one Parameter per record of the form
			// Name=Type~String~Float~Unit~Entity~Entered. Each is set on the object under its
			// name. The do-while reads at least one record, so the text must not be empty.
			string currParameter;
			string strName;
			int intType;
			string stringValue;
			float floatValue;
			int unitID;
			int unitEntityID;
			bool isEntered;
			string splitStr;
			do
			{
				currParameter="";
				// The last record has no trailing <>, so it takes the rest of the text, which also
				// ends the loop.
				if(strToSplit.IndexOf(INTER_PARAM_DELIM)==-1)
				{
					currParameter=strToSplit;
					strToSplit="";
				}
				else
				{
					currParameter = strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
					strToSplit= strToSplit.Substring(currParameter.Length+INTER_PARAM_DELIM.Length,strToSplit.Length-(currParameter.Length+INTER_PARAM_DELIM.Length));
				}

				strName="";
				intType=0;
				stringValue="";
				floatValue=0;
				unitID=0;
				unitEntityID=0;
				isEntered=false;

				// The name ends at the first =, so names must not contain =. The string value ends
				// at the next ~, so it must not contain ~.
				strName = currParameter.Substring(0, currParameter.IndexOf("="));

				currParameter= currParameter.Substring(currParameter.IndexOf("=")+1,currParameter.Length-(currParameter.IndexOf("=")+1));

				// Type codes other than 1, 2 and 3 become 0.
				splitStr= currParameter.Substring(0,currParameter.IndexOf(PARAM_INTERN_DELIM));
				if(splitStr.Equals("1")) intType=1;
				if(splitStr.Equals("2")) intType=2;
				if(splitStr.Equals("3")) intType=3;
				currParameter=currParameter.Substring(currParameter.IndexOf(PARAM_INTERN_DELIM)+1, currParameter.Length-(currParameter.IndexOf(PARAM_INTERN_DELIM)+1));

				stringValue=currParameter.Substring(0,currParameter.IndexOf(PARAM_INTERN_DELIM));
				currParameter=currParameter.Substring(currParameter.IndexOf(PARAM_INTERN_DELIM)+1,currParameter.Length-(currParameter.IndexOf(PARAM_INTERN_DELIM)+1));

				splitStr ="";
				splitStr = currParameter.Substring(0,currParameter.IndexOf(PARAM_INTERN_DELIM));
				// An empty float field is read as 0 rather than being passed to Single.Parse. The
				// unit and entity fields get no such default and must parse as integers.
				if(splitStr.Equals("")) splitStr="0";
				System.Single sThre = Single.Parse(splitStr);
				floatValue = (System.Single) sThre;
				currParameter=currParameter.Substring(currParameter.IndexOf(PARAM_INTERN_DELIM)+1,currParameter.Length-(currParameter.IndexOf(PARAM_INTERN_DELIM)+1));

				splitStr ="";
				splitStr=currParameter.Substring(0,currParameter.IndexOf(PARAM_INTERN_DELIM));
				unitID=int.Parse(splitStr);
				currParameter=currParameter.Substring(currParameter.IndexOf(PARAM_INTERN_DELIM)+1,currParameter.Length-(currParameter.IndexOf(PARAM_INTERN_DELIM)+1));

				splitStr ="";
				splitStr=currParameter.Substring(0,currParameter.IndexOf(PARAM_INTERN_DELIM));
				unitEntityID=int.Parse(splitStr);
				currParameter=currParameter.Substring(currParameter.IndexOf(PARAM_INTERN_DELIM)+1,currParameter.Length-(currParameter.IndexOf(PARAM_INTERN_DELIM)+1));

				splitStr ="";
				splitStr=currParameter;
				// Any text other than "false", compared without regard to case, counts as
				// entered, so "False" from bool.ToString stays false.
				if(splitStr.Equals("false", StringComparison.OrdinalIgnoreCase)) isEntered = false; else isEntered=true;
				currParameter="";

				Parameter p = new Parameter(strName, intType, stringValue, floatValue, unitID, unitEntityID, isEntered);

				classTofill.setParameter(strName,p);
			}while(strToSplit.Length>0);

			return classTofill;
		}

		/// <summary>
		/// Parses records like setObjectParameters does, but the name is also split off by ~ and
		/// records are separated by the given separator, matching the inertia layout. For
		/// TYPE~2~~3~1~999~true this gives name TYPE, type 2, empty string value, float 3, unit 1,
		/// entity 999 and entered true.
		/// </summary>
		private DBPersistent setInertiaObjectParameters(string strToSplit, int intParameterType, DBPersistent classTofill, string ParamSeparator)
		{
			string currParameter;
			string strName;
			int intType;
			string stringValue;
			float floatValue;
			int unitID;
			int unitEntityID;
			bool isEntered;
			string splitStr;
			do
			{
				currParameter="";
				if(strToSplit.IndexOf(ParamSeparator)==-1)
				{
					currParameter=strToSplit;
					strToSplit="";
				}
				else
				{
					currParameter = strToSplit.Substring(0,strToSplit.IndexOf(ParamSeparator));
					strToSplit= strToSplit.Substring(currParameter.Length+ParamSeparator.Length,strToSplit.Length-(currParameter.Length+ParamSeparator.Length));
				}

				strName="";
				intType=0;
				stringValue="";
				floatValue=0;
				unitID=0;
				unitEntityID=0;
				isEntered=false;

				// Names end at the first ~ here, unlike the = used in setObjectParameters.
				strName = currParameter.Substring(0, currParameter.IndexOf("~"));

				currParameter= currParameter.Substring(currParameter.IndexOf("~")+1,currParameter.Length-(currParameter.IndexOf("~")+1));

				splitStr= currParameter.Substring(0,currParameter.IndexOf("~"));
				if(splitStr.Equals("1")) intType=1;
				if(splitStr.Equals("2")) intType=2;
				if(splitStr.Equals("3")) intType=3;
				currParameter=currParameter.Substring(currParameter.IndexOf("~")+1, currParameter.Length-(currParameter.IndexOf("~")+1));

				stringValue=currParameter.Substring(0,currParameter.IndexOf("~"));
				currParameter=currParameter.Substring(currParameter.IndexOf("~")+1,currParameter.Length-(currParameter.IndexOf("~")+1));

				splitStr ="";
				splitStr = currParameter.Substring(0,currParameter.IndexOf("~"));
				if(splitStr.Equals("")) splitStr="0";
				System.Single sThre = Single.Parse(splitStr);
				floatValue = (System.Single) sThre;
				currParameter=currParameter.Substring(currParameter.IndexOf("~")+1,currParameter.Length-(currParameter.IndexOf("~")+1));

				splitStr ="";
				splitStr=currParameter.Substring(0,currParameter.IndexOf("~"));
				unitID=int.Parse(splitStr);
				currParameter=currParameter.Substring(currParameter.IndexOf("~")+1,currParameter.Length-(currParameter.IndexOf("~")+1));

				splitStr ="";
				splitStr=currParameter.Substring(0,currParameter.IndexOf("~"));
				unitEntityID=int.Parse(splitStr);
				currParameter=currParameter.Substring(currParameter.IndexOf("~")+1,currParameter.Length-(currParameter.IndexOf("~")+1));

				splitStr ="";
				splitStr=currParameter;
				if(splitStr.Equals("false", StringComparison.OrdinalIgnoreCase)) isEntered = false; else isEntered=true;
				currParameter="";

				Parameter p = new Parameter(strName, intType, stringValue, floatValue, unitID, unitEntityID, isEntered);

				classTofill.setParameter(strName,p);
			}while(strToSplit.Length>0);

			return classTofill;
		}
		#endregion

		private string removeCurrentComponent(string strFullDataString, string strStartFrom)
		{
			if(strFullDataString.IndexOf(strStartFrom)!=-1)
			{
				string strStringToRetain;
				strStringToRetain = strFullDataString.Substring(0, strFullDataString.IndexOf(strStartFrom));

				strFullDataString = strFullDataString.Substring(strStringToRetain.Length, strFullDataString.Length - strStringToRetain.Length);
				// #$@ is searched from the prefix onward, so the first #$@ after the prefix ends
				// the removed block.
				strFullDataString = strFullDataString.Substring(strFullDataString.IndexOf(INT_DELIM) + INT_DELIM.Length, strFullDataString.Length - (strFullDataString.IndexOf(INT_DELIM) + INT_DELIM.Length));
				strFullDataString = strStringToRetain + strFullDataString;
			}

			return strFullDataString;
		}
		#region "Application Header - Private Methods"

		/// <summary>
		/// Header layout: DATA0='Class&lt;&gt; followed by fifteen Key=value fields joined by
		/// &lt;&gt; in a fixed order, then a closing quote with no #$@. setApplicationFromString
		/// reads the fields by position, so this order and that reader must change together.
		/// </summary>
		private string getApplicationString(SizingApplication objApp)
		{
			string strem = "";
			int i = 0;

			strem =PROFILE_PREFIX  + i + "='";
			strem =strem + objApp.GetType().FullName + INTER_PARAM_DELIM;
			strem =strem + "ApplicationID=" + objApp.ApplicationID + INTER_PARAM_DELIM;
			strem =strem + "UserCreated=" + objApp.UserCreated + INTER_PARAM_DELIM;
			strem =strem + "DateCreated=" + objApp.DateCreated + INTER_PARAM_DELIM;
			strem =strem + "Name=" + objApp.Name + INTER_PARAM_DELIM;
			strem =strem + "Description=" + objApp.Description + INTER_PARAM_DELIM;
			strem =strem + "NumOfComponents=" + objApp.NumOfComponents + INTER_PARAM_DELIM;
			strem =strem + "UserLastModified=" + objApp.UserLastModified + INTER_PARAM_DELIM;
			strem =strem + "DateLastModified=" + objApp.DateLastModified + INTER_PARAM_DELIM;
			strem =strem + "EditPassword=" + objApp.EditPassword + INTER_PARAM_DELIM;
			strem =strem + "ViewPassword=" + objApp.ViewPassword + INTER_PARAM_DELIM;
			strem =strem + "IsApplicationDefined=" + objApp.IsApplicationDefined + INTER_PARAM_DELIM;
			strem =strem + "IsSearchPerformed=" + objApp.IsSearchPerformed + INTER_PARAM_DELIM;
			strem =strem + "MotorPN=" + objApp.MotorPN + INTER_PARAM_DELIM;
			strem =strem + "AmplifierPN=" + objApp.AmplifierPN + INTER_PARAM_DELIM;
			strem =strem + "GearPN=" + objApp.GearPN;
			strem =strem + "'";
			this.MyTemp = strem;
			return strem;
		}



		/// <summary>
		/// Reads the header fields in write order and ignores the keys. Fields are split on
		/// &lt;&gt;, each value is the text after the first = in its field, and the last field is
		/// whatever remains. Values therefore must not contain &lt;&gt;.
		/// </summary>
		private SizingApplication setApplicationFromString(string strToSplit)
		{
			if(strToSplit.Equals((string)null))
			{
				throw new sellaro.exception.DataException("Invalid Operation - No data available to split !");
			}

			int i = 0;
			string strTypeToLocate;
			strTypeToLocate = PROFILE_PREFIX;

			SizingApplication objApp = new SizingApplication();

			string strPureData = "";
			// Starts one character after the match of DATA0, then skips to just after the first
			// <>, which ends the class name. The -1 drops the trailing quote.
			strPureData = strToSplit.Substring(strToSplit.IndexOf(strTypeToLocate + i) + 1, strToSplit.Length - (strToSplit.IndexOf(strTypeToLocate + i) + 1));
			strPureData = strPureData.Substring(strPureData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length, strPureData.Length - 1 - (strPureData.IndexOf(INTER_PARAM_DELIM) + INTER_PARAM_DELIM.Length));

			strToSplit = strPureData;

			string strKeyValue = "";
			string strTempValue = "";

			//first comes Application ID
			strKeyValue="";
			strTempValue="";
			// Integer fields go through int.Parse, so an empty or non-numeric value throws
			// FormatException.
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.ApplicationID=int.Parse(strTempValue);

			//Secondly - User Created
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.UserCreated=int.Parse(strTempValue);

			//Third - DateCreated
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));

			//Fourth - Name
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.Name=strTempValue;

			//Fifth - Description
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.Description=strTempValue;

			//Sixth - Number of Components
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.NumOfComponents=int.Parse(strTempValue);

			//Seventh - User Last Modified
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.UserLastModified=int.Parse(strTempValue);

			//Eighth - DateLastModified
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));

			//Ninth - EditPassword
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.EditPassword=strTempValue;

			//Tenth - ViewPassword
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.ViewPassword=strTempValue;

			//Eleventh - IsApplicationDefined
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));

			//Twelfth - IsSearchPerformed
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));

			//Thirteenth - MotorPN
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.MotorPN=strTempValue;

			//Fourteenth - AmplifierPN
			strKeyValue="";
			strTempValue="";
			strKeyValue =strToSplit.Substring(0,strToSplit.IndexOf(INTER_PARAM_DELIM));
			strToSplit=strToSplit.Substring(strKeyValue.Length + INTER_PARAM_DELIM.Length,strToSplit.Length - (strKeyValue.Length + INTER_PARAM_DELIM.Length));
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.AmplifierPN=strTempValue;

			//Fifteenth - GearPN
			strKeyValue="";
			strTempValue="";
			// GearPN is the final field and has no delimiter after it, so the remaining text is
			// used whole.
			strKeyValue =strToSplit;
			strTempValue = strKeyValue.Substring(strKeyValue.IndexOf("=")+1,strKeyValue.Length-(strKeyValue.IndexOf("=")+1));
			objApp.GearPN=strTempValue;

			return objApp;
		}

		#endregion

		#region "Private methods - splitting methods"

		/// <summary>
		/// Resets the eight basic sections and fills each one whose name appears in the read string
		/// with the text between Name= and the next #!!#. Sections are found by name anywhere in
		/// the string, so their order does not matter. The advanced-profile and group sections are
		/// not reset here.
		/// </summary>
		private void splitIntoIndividualStrings()
		{
			string specificString = m_ReadFromString;

			m_ApplicationHeaderData = "";
			m_MotionProfileData = "";
			m_MotionSegmentData = "";
			m_MechanicalComponentData = "";
			m_SelectorPrefrencesData = "";
			m_UnitsSelectionData = "";
			m_UserInfoData = "";
			m_UserDefinedApp = "";
			// The read string must not be null, since Equals is called on it.
			if(!specificString.Equals((string)null))
			{
				if(specificString.IndexOf(APPLICATION_HEADER[1])!=-1)
				{
					// For CmpSizeApplicationHeader=H#!!#..., the first cut starts at the name. The
					// second skips the name plus = and stops at #!!#, giving H.
					m_ApplicationHeaderData = specificString.Substring(specificString.IndexOf(APPLICATION_HEADER[1]), specificString.Length-specificString.IndexOf(APPLICATION_HEADER[1]));
					m_ApplicationHeaderData = m_ApplicationHeaderData.Substring(APPLICATION_HEADER[1].Length + 1, m_ApplicationHeaderData.IndexOf(INTER_OBJECT_DELIM) - (APPLICATION_HEADER[1].Length + 1));
				}
				if(specificString.IndexOf(MOTION_PROFILE[1])!=-1)
				{
					m_MotionProfileData = specificString.Substring(specificString.IndexOf(MOTION_PROFILE[1]), specificString.Length-specificString.IndexOf(MOTION_PROFILE[1]));
					m_MotionProfileData = m_MotionProfileData.Substring(MOTION_PROFILE[1].Length + 1, m_MotionProfileData.IndexOf(INTER_OBJECT_DELIM) - (MOTION_PROFILE[1].Length + 1));
				}
				if(specificString.IndexOf(MOTION_SEGMENT[1])!=-1)
				{
					m_MotionSegmentData = specificString.Substring(specificString.IndexOf(MOTION_SEGMENT[1]), specificString.Length-specificString.IndexOf(MOTION_SEGMENT[1]));
					m_MotionSegmentData = m_MotionSegmentData.Substring(MOTION_SEGMENT[1].Length + 1 , m_MotionSegmentData.IndexOf(INTER_OBJECT_DELIM) - (MOTION_SEGMENT[1].Length + 1));
				}
				if(specificString.IndexOf(MECHANICAL_COMPONENT[1])!=-1)
				{
					m_MechanicalComponentData = specificString.Substring(specificString.IndexOf(MECHANICAL_COMPONENT[1]), specificString.Length-specificString.IndexOf(MECHANICAL_COMPONENT[1]));
					m_MechanicalComponentData = m_MechanicalComponentData.Substring(MECHANICAL_COMPONENT[1].Length + 1, m_MechanicalComponentData.IndexOf(INTER_OBJECT_DELIM) - (MECHANICAL_COMPONENT[1].Length + 1));
				}
				if(specificString.IndexOf(SELECTOR_PREFERENCE[1])!=-1)
				{
					m_SelectorPrefrencesData = specificString.Substring(specificString.IndexOf(SELECTOR_PREFERENCE[1]), specificString.Length-specificString.IndexOf(SELECTOR_PREFERENCE[1]));
					// Makes the same cut as the other sections, using temporaries: start after the
					// name and =, with the length running up to #!!#.
					int indexTemp1 = SELECTOR_PREFERENCE[1].Length + 1;
					int indexTemp2 = m_SelectorPrefrencesData.IndexOf(INTER_OBJECT_DELIM);
					m_SelectorPrefrencesData = m_SelectorPrefrencesData.Substring(indexTemp1,(indexTemp2 - indexTemp1));
				}
				if(specificString.IndexOf(UNITS_SELECTION[1])!=-1)
				{
					m_UnitsSelectionData = specificString.Substring(specificString.IndexOf(UNITS_SELECTION[1]), specificString.Length-specificString.IndexOf(UNITS_SELECTION[1]));
					m_UnitsSelectionData = m_UnitsSelectionData.Substring(UNITS_SELECTION[1].Length + 1, m_UnitsSelectionData.IndexOf(INTER_OBJECT_DELIM) - (UNITS_SELECTION[1].Length + 1));
				}
				if(specificString.IndexOf(USER_INFO[1])!=-1)
				{
					m_UserInfoData = specificString.Substring(specificString.IndexOf(USER_INFO[1]), specificString.Length-specificString.IndexOf(USER_INFO[1]));
					m_UserInfoData = m_UserInfoData.Substring(USER_INFO[1].Length + 1, m_UserInfoData.IndexOf(INTER_OBJECT_DELIM) - (USER_INFO[1].Length + 1));
				}
				if(specificString.IndexOf(USER_DEFINED_APP[1])!=-1)
				{
					m_UserDefinedApp = specificString.Substring(specificString.IndexOf(USER_DEFINED_APP[1]), specificString.Length-specificString.IndexOf(USER_DEFINED_APP[1]));
					m_UserDefinedApp = m_UserDefinedApp.Substring(USER_DEFINED_APP[1].Length + 1, m_UserDefinedApp.IndexOf(INTER_OBJECT_DELIM) - (USER_DEFINED_APP[1].Length + 1));
				}
				// These two are filled only when their names are present. Otherwise they keep
				// their previous value, since the reset above does not cover them.
				if(specificString.IndexOf(MOTION_PROFILE_COLLECTION[1])!=-1)
				{
					m_MotionProfileCollectionData = specificString.Substring(specificString.IndexOf(MOTION_PROFILE_COLLECTION[1]), specificString.Length-specificString.IndexOf(MOTION_PROFILE_COLLECTION[1]));
					m_MotionProfileCollectionData = m_MotionProfileCollectionData.Substring(MOTION_PROFILE_COLLECTION[1].Length + 1, m_MotionProfileCollectionData.IndexOf(INTER_OBJECT_DELIM) - (MOTION_PROFILE_COLLECTION[1].Length + 1));
				}
				if(specificString.IndexOf(MOTION_GROUP[1])!=-1)
				{
					m_MotionGroupData = specificString.Substring(specificString.IndexOf(MOTION_GROUP[1]), specificString.Length-specificString.IndexOf(MOTION_GROUP[1]));
					m_MotionGroupData = m_MotionGroupData.Substring(MOTION_GROUP[1].Length + 1, m_MotionGroupData.IndexOf(INTER_OBJECT_DELIM) - (MOTION_GROUP[1].Length + 1));
				}
			}
		}

		/// <summary>
		/// Returns one section by name. The profile request adds the segment section when segments
		/// exist, the mechanical request returns only the last saved component, and the inertia
		/// request returns m_InertiaData. Any other name yields an empty string.
		/// </summary>
		public virtual string getIndividualString(string strDataNeededFor)
		{
			string strData="";
			if(strDataNeededFor==APPLICATION_HEADER[1])
				strData = m_ApplicationHeaderData;
			if(strDataNeededFor==MOTION_PROFILE[1])
			{
				// When segments exist, they follow the profile as a second #!!#-separated section,
				// in the same Name=data form the combined string uses.
				if(m_MotionSegmentData=="")
					strData = m_MotionProfileData;
				else
					strData = m_MotionProfileData + INTER_OBJECT_DELIM + MOTION_SEGMENT[1] + "=" + m_MotionSegmentData;
			}
			// m_CurrMechComp is set only by saveMechanicalComponent and saveLoadComponent, so this
			// stays empty until one of them runs.
			if(strDataNeededFor==MECHANICAL_COMPONENT[1])
				strData = m_CurrMechComp;
			if(strDataNeededFor==SELECTOR_PREFERENCE[1])
				strData = m_SelectorPrefrencesData;
			if(strDataNeededFor==USER_DEFINED_APP[1])
				strData = m_UserDefinedApp;
			if(strDataNeededFor==INERTIA_CALC_DATA[1])
				strData = m_InertiaData;
			return strData;
		}
		#endregion

		
		/// <summary>
		/// Sample run: parses a two-component inertia string and saves it back through
		/// saveInertiaComponent.
		/// </summary>
		[STAThread]
		public static void Main(string[] args)
		{
			// The leading 2 is the component count. The first component has type code 3 and the
			// second type code 0. The number after each INCi= is a parameter count that the reader
			// discards.
			string readMC = "2$$$INC0=12@@@TYPE~2~~3~1~1~true< >DESCRIPTION~1~box~1~1~1~true< >INERTIA~2~~0.1667~1~11~true< >LENGTH~2~~1~1~1~true< >WIDTH~2~~1~1~1~true< >HEIGHT~2~~1~1~1~true< >MASS~2~~1~1~8~true< >MATERIAL_ID~2~~0~1~1~true< >DENSITY~2~~7750.37~1~23~true< >ENTRY_TYPE~2~~1~1~1~true< >EFFECT_ON_NET~2~1~1~1~1~true$@#!$@#!INC1=10@@@TYPE~2~~0~1~1~true< >DESCRIPTION~1~Untitled2~1~1~1~true< >INERTIA~2~~0.125~1~11~true< >OUTER_DIA~2~~1~1~1~true< >LENGTH~2~~0~1~1~true< >MASS~2~~1~1~8~true< >MATERIAL_ID~2~~0~1~1~true< >DENSITY~2~~7750.37~1~23~true< >ENTRY_TYPE~2~~1~1~1~true< >EFFECT_ON_NET~2~1~1~1~1~true";
		
			string WriteMC = "";
			// An empty read string leaves every section empty, so only the inertia path runs here.
			SizingStringFactory temFac = new SizingStringFactory("",WriteMC);
			InertiaOfField testData = new InertiaOfField();
			testData = temFac.loadInertiaOfFieldFromString(1,readMC);
			temFac.saveInertiaComponent(1,testData);

			Console.Out.WriteLine("Data retrived from String = <BR>"+ temFac.MyTemp);
			temFac = null;
		}
	}
}
