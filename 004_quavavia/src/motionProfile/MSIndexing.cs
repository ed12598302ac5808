/*
 * Holds the parameters of an indexing move: maximum velocity, acceleration and deceleration with
 * their times and displacements, and constant-phase displacement and time. setMotionParam passes
 * some parameter codes to the base profile and stores the others itself, recording each locally
 * stored entry in the rolling m_strParamEntered history. ComputeProfile runs an optional validator
 * around the indexing step and then resolves the profile into segments. setProfileType switches
 * the unit entities of the motion parameters between rotary and linear.
 */
using System;

namespace quavavia.motionProfile
{
	using sellaro.exception;
	using DataException = sellaro.exception.DataException;
	using sellaro.motionprofile;
	using IndexingProfile = sellaro.motionprofile.IndexingProfile;
	using MotionProfile = sellaro.motionprofile.MotionProfile;
	using SizingFactory = sellaro.sizing.SizingFactory;
	using Parameter = sellaro.sizing.Parameter;
	using UnitEntity = sellaro.units.UnitEntity;
	using UnitSelection = sellaro.units.UnitSelection;
	
	public class MSIndexing:IndexingProfile
	{
		/// <summary>
		/// Name constant exposed by this class; the flag it names is held in bLiftCamPresent.
		/// </summary>
		public const System.String LIFTCAM_PRESENT = "LIFTCAM_PRESENT";
		
		/// <summary>
		/// Plain accessor over bLiftCamPresent; setting it triggers no validation or recomputation.
		/// </summary>
		public virtual bool LiftCamStatus
		{
			get
			{
				return bLiftCamPresent;
			} //get
			
			set
			{
				bLiftCamPresent = value;
			} //set
			
		}
		/// <summary>
		/// Starts false, because initialize sets it after registering the parameters.
		/// </summary>
		private bool bLiftCamPresent;
		/// <summary>
		/// Created with each instance and not read by the methods shown here.
		/// </summary>
		private UnitEntity m_objEntity = new UnitEntity();
		
		/// <summary>
		/// Constructors of MSIndexing
		/// </summary>
		public MSIndexing()
		{
			// Registers every indexing parameter so that later setValue and getParameter calls in
			// this class can find them by name.
			initialize();
		} //MSIndexing
		
		
		/// <summary>
		/// Method to initialize this table of parameters of this class
		/// </summary>
		private void  initialize()
		{
			// All nine are user inputs defaulting to 0, in the default unit of a linear entity.
			// setProfileType may later switch the entity for rotary motion.
			Parameter MAXIMUM_VELOCITY = new Parameter("MAXIMUM_VELOCITY", Parameter.TYPE_USERINPUT, "", 0.0f, UnitSelection.getDefaultUnitID(UnitEntity.VELOCITY_ID), UnitEntity.VELOCITY_ID, false);
			Parameter ACCELERATION = new Parameter("ACCELERATION", Parameter.TYPE_USERINPUT, "", 0.0f, UnitSelection.getDefaultUnitID(UnitEntity.ACCELERATION_ID), UnitEntity.ACCELERATION_ID, false);
			Parameter ACCELERATION_TIME = new Parameter("ACCELERATION_TIME", Parameter.TYPE_USERINPUT, "", 0.0f, UnitSelection.getDefaultUnitID(UnitEntity.TIME_ID), UnitEntity.TIME_ID, false);
			Parameter DECELERATION = new Parameter("DECELERATION", Parameter.TYPE_USERINPUT, "", 0.0f, UnitSelection.getDefaultUnitID(UnitEntity.ACCELERATION_ID), UnitEntity.ACCELERATION_ID, false);
			Parameter DECELERATION_TIME = new Parameter("DECELERATION_TIME", Parameter.TYPE_USERINPUT, "", 0.0f, UnitSelection.getDefaultUnitID(UnitEntity.TIME_ID), UnitEntity.TIME_ID, false);
			Parameter ACCELERATION_DISPLACEMENT = new Parameter("ACCELERATION_DISPLACEMENT", Parameter.TYPE_USERINPUT, "", 0.0f, UnitSelection.getDefaultUnitID(UnitEntity.DISPLACEMENT_ID), UnitEntity.DISPLACEMENT_ID, false);
			Parameter DECELERATION_DISPLACEMENT = new Parameter("DECELERATION_DISPLACEMENT", Parameter.TYPE_USERINPUT, "", 0.0f, UnitSelection.getDefaultUnitID(UnitEntity.DISPLACEMENT_ID), UnitEntity.DISPLACEMENT_ID, false);
			Parameter CONSTANT_DISPLACEMENT = new Parameter("CONSTANT_DISPLACEMENT", Parameter.TYPE_USERINPUT, "", 0.0f, UnitSelection.getDefaultUnitID(UnitEntity.DISPLACEMENT_ID), UnitEntity.DISPLACEMENT_ID, false);
			Parameter CONSTANT_TIME = new Parameter("CONSTANT_TIME", Parameter.TYPE_USERINPUT, "", 0.0f, UnitSelection.getDefaultUnitID(UnitEntity.TIME_ID), UnitEntity.TIME_ID, false);
			
			setParameter("MAXIMUM_VELOCITY", MAXIMUM_VELOCITY);
			setParameter("ACCELERATION", ACCELERATION);
			setParameter("ACCELERATION_TIME", ACCELERATION_TIME);
			setParameter("DECELERATION", DECELERATION);
			setParameter("DECELERATION_TIME", DECELERATION_TIME);
			setParameter("ACCELERATION_DISPLACEMENT", ACCELERATION_DISPLACEMENT);
			setParameter("DECELERATION_DISPLACEMENT", DECELERATION_DISPLACEMENT);
			setParameter("CONSTANT_DISPLACEMENT", CONSTANT_DISPLACEMENT);
			setParameter("CONSTANT_TIME", CONSTANT_TIME);
			
			MAXIMUM_VELOCITY = null;
			ACCELERATION = null;
			ACCELERATION_TIME = null;
			DECELERATION = null;
			DECELERATION_TIME = null;
			ACCELERATION_DISPLACEMENT = null;
			DECELERATION_DISPLACEMENT = null;
			CONSTANT_DISPLACEMENT = null;
			CONSTANT_TIME = null;
			bLiftCamPresent = false;
		} //initialize
		
		
		/// <summary>
		/// Method to calculate the state of indexing 
		/// </summary>
		public override void  ComputeProfile()
		{
			// With a validator, beforeCalculateIndexing must return true for computeIndexing to
			// run, and a false from either hook throws DataException carrying LastMessage.
			// resolveintosegments is therefore reached only when both checks pass. Without a
			// validator, the computation runs unchecked.
			if (IndexingProfileValidator != null)
			{
				if (IndexingProfileValidator.beforeCalculateIndexing(this))
				{
					computeIndexing();
				}
				else
				{
					throw new sellaro.exception.DataException(IndexingProfileValidator.LastMessage);
				} //if
				if (!IndexingProfileValidator.afterCalculateIndexing(this))
				{
					throw new sellaro.exception.DataException(IndexingProfileValidator.LastMessage);
				} //if
			}
			else
			{
				computeIndexing();
			} //if
			// Runs after computeIndexing in both branches, so the segments are built from whatever
			// the indexing step left in the parameters.
			resolveintosegments();
		} //ComputeProfile
		
		
		/// <summary>
		/// Method to set the motion parameter to a particular motion profile
		/// i.e. segment, indexing, etc
		/// </summary>
		public override void  setMotionParam(System.String strMotionParamConst, float fltMotionParam)
		{
			// Codes 8 to 12 go to the base profile unchanged. Codes 13, 14, 15, 19 and 20 are
			// stored here. Any other code matches no case and is ignored.
			switch (parameterType(strMotionParamConst))
			{
				
				case 8: 
					//TIME
					//Parameter.TOTAL_TIME
					base.setMotionParam(strMotionParamConst, fltMotionParam);
					break;
				
				case 9: 
					//VELOCITY
					//Parameter.INTIAL_VELOCITY
					base.setMotionParam(strMotionParamConst, fltMotionParam);
					break;
				
				case 10: 
					//VELOCITY
					//Parameter.FINAL_VELOCITY
					base.setMotionParam(strMotionParamConst, fltMotionParam);
					break;
				
				case 11: 
					//DISPLACEMENT
					//Parameter.TOTAL_DISPLACEMENT
					base.setMotionParam(strMotionParamConst, fltMotionParam);
					break;
				
				case 12: 
					//ACCELERATION
					//Parameter.DESIRED_ACCELERATION
					base.setMotionParam(strMotionParamConst, fltMotionParam);
					break;
				
				case 13: 
					//VELOCITY
					//Parameter.MAXIMUM_VELOCITY
					setValue("MAXIMUM_VELOCITY", fltMotionParam);
					// m_strParamEntered holds three-character entries, so 18 characters means six
					// entries. The new entry is appended and the oldest dropped:
					// "MV,AC,DC,AT,DT,MV," plus "MV," becomes "AC,DC,AT,DT,MV,MV,". Any other
					// length simply grows.
					if (m_strParamEntered.Length == 3 * 6)
					{
						m_strParamEntered += "MV,";
						m_strParamEntered = m_strParamEntered.Substring(3);
					}
					else
					{
						m_strParamEntered += "MV,";
					} //if
					break;
				
				case 14: 
					//ACCELERATION
					//Parameter.ACCELERATION
					setValue("ACCELERATION", fltMotionParam);
					// Same six-entry window as for maximum velocity, recording "AC,".
					if (m_strParamEntered.Length == 3 * 6)
					{
						m_strParamEntered += "AC,";
						m_strParamEntered = m_strParamEntered.Substring(3);
					}
					else
					{
						m_strParamEntered += "AC,";
					} //if
					break;
				
				case 15: 
					//ACCELERATION
					//Parameter.DECELERATION
					setValue("DECELERATION", fltMotionParam);
					// Same window, recording "DC,".
					if (m_strParamEntered.Length == 3 * 6)
					{
						m_strParamEntered += "DC,";
						m_strParamEntered = m_strParamEntered.Substring(3);
					}
					else
					{
						m_strParamEntered += "DC,";
					} //if
					break;
				
				case 19: 
					//TIME
					//Parameter.ACCELERATION_TIME
					setValue("ACCELERATION_TIME", fltMotionParam);
					// Same window, recording "AT,".
					if (m_strParamEntered.Length == 3 * 6)
					{
						m_strParamEntered += "AT,";
						m_strParamEntered = m_strParamEntered.Substring(3);
					}
					else
					{
						m_strParamEntered += "AT,";
					} //if
					break;
				
				case 20: 
					//TIME
					//Parameter.DECELERATION_TIME
					setValue("DECELERATION_TIME", fltMotionParam);
					// Same window, recording "DT,".
					if (m_strParamEntered.Length == 3 * 6)
					{
						m_strParamEntered += "DT,";
						m_strParamEntered = m_strParamEntered.Substring(3);
					}
					else
					{
						m_strParamEntered += "DT,";
					} //if
					break;
				} //switch
		} //setMotionParam
		
		
		/// <summary>
		/// Method to set the profile type of the motion profile
		/// </summary>
		/// <remarks>Every call to setProfileType() should follow an unloadProfile() 
		/// call, as all ' user defined ' / ' non-default' parameters
		/// related to the older profiletype are lost</remarks>
		public override void  setProfileType(System.String strProfile)
		{
			base.setProfileType(strProfile);
			
			//set UnitEntity objects based on new profile type
			if (MotionProfile.m_strProfileType.Equals("ROTARYPROFILE"))
			{
				// For rotary profiles, displacement-type parameters switch to angle and
				// acceleration-type parameters to angular acceleration. Only the entity changes;
				// the stored value and UnitID are not touched. Time parameters keep their entity
				// in both branches.
				Parameter temp_param = getParameter("MOVE_DISPLACEMENT");
				temp_param.UnitEntityID = UnitEntity.ANGLE_ID;
				
				temp_param = getParameter("ACCELERATION");
				temp_param.UnitEntityID = UnitEntity.ANG_ACCELERATION_ID;
				
				temp_param = getParameter("MAXIMUM_VELOCITY");
				temp_param.UnitEntityID = 4;
				
				temp_param = getParameter("ACCELERATION_DISPLACEMENT");
				temp_param.UnitEntityID = UnitEntity.ANGLE_ID;
				
				temp_param = getParameter("DECELERATION_DISPLACEMENT");
				temp_param.UnitEntityID = UnitEntity.ANGLE_ID;
				
				temp_param = getParameter("DECELERATION");
				temp_param.UnitEntityID = UnitEntity.ANG_ACCELERATION_ID;
				
				temp_param = getParameter("CONSTANT_DISPLACEMENT");
				temp_param.UnitEntityID = UnitEntity.ANGLE_ID;
			}
			else if (MotionProfile.m_strProfileType.Equals("LINEARPROFILE"))
			{
				// For linear profiles, the parameters initialize registered get back the same
				// linear entities it gave them. A profile type matching neither string leaves
				// every entity as it was.
				Parameter temp_param = getParameter("MOVE_DISPLACEMENT");
				temp_param.UnitEntityID = UnitEntity.DISPLACEMENT_ID;
				
				temp_param = getParameter("ACCELERATION");
				temp_param.UnitEntityID = UnitEntity.ACCELERATION_ID;
				
				temp_param = getParameter("MAXIMUM_VELOCITY");
				temp_param.UnitEntityID = UnitEntity.VELOCITY_ID;
				
				temp_param = getParameter("ACCELERATION_DISPLACEMENT");
				temp_param.UnitEntityID = UnitEntity.DISPLACEMENT_ID;
				
				temp_param = getParameter("DECELERATION_DISPLACEMENT");
				temp_param.UnitEntityID = UnitEntity.DISPLACEMENT_ID;
				
				temp_param = getParameter("DECELERATION");
				temp_param.UnitEntityID = UnitEntity.ACCELERATION_ID;
				
				temp_param = getParameter("CONSTANT_DISPLACEMENT");
				temp_param.UnitEntityID = UnitEntity.DISPLACEMENT_ID;
			} //if
		} //setProfileType
		
		
		private void  computeIndexing()
		{
		} //computeIndexing
		
		
		/// <summary>
		/// Clears the shared memory by clearing the variables of this class instance
		/// </summary>
		public override void  unLoad()
		{
			// Only the base clearing runs, so bLiftCamPresent keeps its value across an unload.
			base.unLoad();
		} //unLoad
	} //MSIndexing
} //namespace quavavia.motionProfile
