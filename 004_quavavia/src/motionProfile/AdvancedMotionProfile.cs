using System;
using System.Collections ;
using sellaro.sizing;
using sellaro.exception;
using sellaro.units;
using sellaro.motionprofile;


namespace quavavia.motionProfile
{

	/// <summary>
	///Motion profile which allows to specify complex speed/time traces to be sent to interpolating drives. 
	/// </summary>
	public class AdvancedMotionProfile : MotionProfile
	{
		/// <summary>
		/// Constant to hold the type of motion cam
		/// </summary>
		public const string MOTIONCAM_CLASSNAME ="quavavia.motionProfile.MotionCamSegment";
		
		//Motion Profile Var Type
		// Variable to hold the count of the motion group
		private int m_intGroupCount;
		private float m_AutoTotalSlaveDist = 0;
		private float m_AutoCycleMasterDist = 0;
		private float m_AutoCamMasterDist = 0;
		private int m_AutoTotalSlaveDistUnitID = 0;
		private int m_AutoCycleMasterDistUnitID = 0;        
		private int m_AutoCamMasterDistUnitID = 0  ;
		private int m_AutoTotalSlaveDistEntityID = 0;
		private int m_AutoCycleMasterDistEntityID = 0;        
		private int m_AutoCamMasterDistEntityID = 0  ;

		/// <summary>
		/// Master velocity defaults to 1 with unit ID 1 and entity ID 3 until setMasterVelocity
		/// replaces all three.
		/// </summary>
		private float m_MasterVel = 1;
		private int m_MasterVelUnitID = 1 ;
		private int m_MasterVelEntityID = 3 ;

		/// <summary>
		/// Gets the number of segments in this Advance Profile
		/// </summary>
		public override int Count
		{
			get
			{
				int intCount = 0;
				int intGroupCount = GroupCount;
				for(int intIndex=0;intIndex<intGroupCount;intIndex++)
				{
					MotionGroup objMotionGroup = this.getGroup(intIndex+1);
					// The range is inclusive, so a group from 3 to 5 adds 3 segments and a group
					// with equal ends adds 1.
					intCount +=objMotionGroup.vEndIndex-objMotionGroup.vStartIndex+1;
				}
				return intCount;
			}
		}
		
		/// <summary>
		/// Gets the number of groups in this Advance Profile
		/// </summary>
		public virtual int GroupCount
		{
			get
			{
				// Recomputed from the list on every read. The field only keeps the last value.
				m_intGroupCount = m_vectGroupCollection.Count;
				return m_intGroupCount;
			}
		}		
		
		/// <summary>
		/// Gets the total time for the Advanced Profile
		/// </summary>
		public virtual float TotalTime
		{
			get
			{
				// Each getSegment call scans the groups, so this total costs about segments ×
				// groups lookups.
				int intSegments = this.Count;
				float fltTotalTime = 0;
				MotionSegment objMotionSegment = null;
				for( int intIndex =0 ; intIndex < intSegments; intIndex++)
				{
					objMotionSegment = this.getSegment(intIndex+1);
					fltTotalTime += objMotionSegment.getSIValue("TIME");
				}
				return fltTotalTime;
			}
		}

		/// <summary>
		/// Gets the max velocity for the Advanced Profile
		/// </summary>
		public virtual float MaxVelocity
		{
			get
			{
				int intSegments = this.Count;
				float fltMaxVelocity = 0;
				float fltVel = 0;
				MotionSegment objMotionSegment = null;
				for( int intIndex =0 ; intIndex < intSegments; intIndex++)
				{
					objMotionSegment = this.getSegment(intIndex+1);
					fltVel = objMotionSegment.getSIValue("FINAL_VELOCITY");
					// Starts from 0 and compares signed values. If every velocity is negative, the
					// result is 0, not the largest magnitude.
					if ( fltMaxVelocity < fltVel)
						fltMaxVelocity = fltVel ;
					fltVel = objMotionSegment.getSIValue("INITIAL_VELOCITY");
					if ( fltMaxVelocity < fltVel)
						fltMaxVelocity = fltVel ;
				}
				return fltMaxVelocity;
			}
		}

		/// <summary>
		/// Gets the max Acceleration for the Advanced Profile
		/// </summary>
		public virtual float MaxAccel
		{
			get
			{
				int intSegments = this.Count;
				float fltMaxAccel = 0;
				float fltTemp = 0;
				MotionSegment objMotionSegment = null;
				for( int intIndex =0 ; intIndex < intSegments; intIndex++)
				{
					objMotionSegment = this.getSegment(intIndex+1);
					fltTemp = objMotionSegment.getSIValue("ACCELERATION");
					// Zero counts as acceleration. With no positive values the result is 0.
					if ( fltTemp >= 0)
					{
						if ( fltMaxAccel < fltTemp)
							fltMaxAccel = fltTemp ;

					}
				}
				return fltMaxAccel;
			}
		}

		/// <summary>
		/// Gets the max Deceleration for the Advanced Profile
		/// </summary>
		public virtual float MaxDecel
		{
			get
			{
				int intSegments = this.Count;
				float fltMaxDecl = 0;
				float fltTemp = 0;
				MotionSegment objMotionSegment = null;
				for( int intIndex =0 ; intIndex < intSegments; intIndex++)
				{
					objMotionSegment = this.getSegment(intIndex+1);
					fltTemp = objMotionSegment.getSIValue("ACCELERATION");
					if ( fltTemp < 0)
					{
						// Keeps the most negative value, so the result is negative, or 0 when no
						// segment decelerates.
						if ( fltMaxDecl > fltTemp)
							fltMaxDecl = fltTemp ;
					}
				}
				return fltMaxDecl;
			}
		}

		/// <summary>
		/// Gets the total Displacement for the Advanced Profile
		/// </summary>
		public virtual float TotDisp
		{
			get
			{
				int intSegments = this.Count;
				float fltTotDisp = 0;
				MotionSegment objMotionSegment = null;
				for( int intIndex =0 ; intIndex < intSegments; intIndex++)
				{
					objMotionSegment = this.getSegment(intIndex+1);
					fltTotDisp += objMotionSegment.getSIValue("DISPLACEMENT");
				}
				return fltTotDisp;
			}
		}

		/// <summary>
		/// Gets /Sets the Profile Type
		/// </summary>
		public override string ProfileType
		{
			get
			{
				return MotionProfile.m_strProfileType ;
			}
			set 
			{
				// changing the base class variable
				MotionProfile.m_strProfileType = value ;
			}
		}

		private string m_strProfileDomainType = "";
		/// <summary>
		/// Gets /Sets the Profile Domain Type
		/// </summary>
		public virtual string ProfileDomainType
		{
			get
			{
				return m_strProfileDomainType ;
			}
			set 
			{
				m_strProfileDomainType = value ;
			}
		}

		/// <summary>
		/// Gets the validity of the Advanced Profile. Returns true if valid
		/// </summary> 
		public override bool Valid
		{
			get
			{
				return true;
			}
		}

		public virtual float MasterCurrVel
		{
			get
			{
				return m_MasterVel;
			}
		}
		
		public virtual float MasterVelCurrUnitID
		{
			get
			{
				return m_MasterVelUnitID;
			}
		}
		
		public virtual float MasterVelEntityID
		{
			get
			{
				return m_MasterVelEntityID;
			}
		}

		public virtual float MasterVel_SI
		{
			get
			{
				UnitConverter objUnitConverter = new UnitConverter() ;
				float fltValue = objUnitConverter.ConvertToSI(m_MasterVel,m_MasterVelEntityID,m_MasterVelUnitID);
				return fltValue;
			}
		}

		public virtual float AutoSlaveDist_SI
		{
			get
			{
				UnitConverter objUnitConverter = new UnitConverter() ;
				float fltValue = objUnitConverter.ConvertToSI(m_AutoTotalSlaveDist,m_AutoTotalSlaveDistEntityID,m_AutoTotalSlaveDistUnitID);
				return fltValue;
			}
		}

		public virtual float AutoCycleMastDistance_SI
		{
			get
			{
				UnitConverter objUnitConverter = new UnitConverter() ;
				float fltValue = objUnitConverter.ConvertToSI(m_AutoCycleMasterDist,m_AutoCycleMasterDistEntityID,m_AutoCycleMasterDistUnitID);
				return fltValue;
			}
		}

		public virtual float AutoCamMastDistance_SI
		{
			get
			{
				UnitConverter objUnitConverter = new UnitConverter() ;
				float fltValue = objUnitConverter.ConvertToSI(m_AutoCamMasterDist,m_AutoCamMasterDistEntityID,m_AutoCamMasterDistUnitID);
				return fltValue;
			}
		}
		private string m_strGraphsToDisplay="";
		
		public virtual string GraphsToDisplay
		{
			set 
			{
				m_strGraphsToDisplay = value;
			}
		}
		
		public virtual string GraphDisplayOption
		{
			get
			{
				return m_strGraphsToDisplay;
			}
		}
		
		//arraylist to store the motion group object
		private System.Collections.ArrayList m_vectGroupCollection
			= System.Collections.ArrayList.Synchronized(new System.Collections.ArrayList(10));
		
		/// <summary>
		/// Holds the Group Type
		/// </summary>
		protected static string m_GroupType="" ;


		/// <summary>
		/// Constructor for the <see cref="AdvancedMotionProfile" /> class.
		/// </summary>
		public AdvancedMotionProfile():base()
		{
			m_intGroupCount = 0 ;
		}

		/// <summary>
		/// Gets the Object of the <see cref="sellaro.motionprofile.MotionSegment"/> reference
		/// from the index intIndex </summary>
		/// <param name="intIndex">The index of the <see cref="sellaro.motionprofile.MotionSegment"/> </param>
		public override sellaro.motionprofile.MotionSegment getSegment(int intIndex)
		{
			MotionSegment objMotionSegment = null;
			// Segment numbers are 1-based. Zero passes this check and is rejected just below.
			if((intIndex > this.Count) || (intIndex < 0))
				throw new DataException("The segment number is not a vaild one.");
			
			if(intIndex == 0)
				throw new DataException("The segment number cannot be zero");
			
			int intGroupCount = this.GroupCount;
			MotionGroup objMotionGroup = new MotionGroup();
			for( int intGroupIndex = 0 ; intGroupIndex < intGroupCount ; intGroupIndex++)
			{
				objMotionGroup = this.getGroup(intGroupIndex+1);
				// Group ranges are 0-based while intIndex is 1-based, hence the −1.
				if((intIndex-1 <= objMotionGroup.vEndIndex ) 
					&& (intIndex-1 >= objMotionGroup.vStartIndex))
				{
					// For a group starting at 3, segment 5 (0-based 4) is the second in the group,
					// and 5 − 3 = 2 is passed as a 1-based index.
					int relIndex = intIndex - objMotionGroup.vStartIndex;
					if(objMotionGroup.vStartIndex != objMotionGroup.vEndIndex)
						objMotionSegment = ((IndexingProfile)objMotionGroup.objGroupPointer).getSegment(relIndex);
					else
					{
							// A one-segment group holds either a cam, whose resolved segment is
							// fetched, or the segment itself.
							if (objMotionGroup.vClassName.Equals(MOTIONCAM_CLASSNAME))
								objMotionSegment = ((MotionCamSegment)(objMotionGroup.objGroupPointer)).getSegment(1);
							else
							objMotionSegment = (MotionSegment)objMotionGroup.objGroupPointer;
						}
					break;
				}
			}//end for
			// Null when no group range contains the index.
			return objMotionSegment;
		}

		/// <summary>
		/// This method gets the <see cref="MotionGroup"/> Object , at the 
		/// specified index.
		/// </summary>
		/// <param name="intIndex">The index of the <see cref="MotionGroup"/> object</param>
		/// <returns> The referenece to the <see cref="MotionGroup"/> object </returns>
		public virtual MotionGroup getGroup(int intIndex)
		{
			MotionGroup objMotionGroup = null;
			if( (intIndex > m_vectGroupCollection.Count ) || (intIndex < 0))
			{
				throw new DataException("The group number is not a valid one.");
			}
			if (intIndex == 0)
			{
				throw new DataException("The No: of the group should not be zero.");
			}

			objMotionGroup = (MotionGroup)m_vectGroupCollection[intIndex-1];
			return objMotionGroup;
		}

		/// <summary>
		/// This method is used to Add MotionSegment  at the specified intIndex 
		/// in the AdvancedMotionProfile group
		/// </summary>
		/// <param name="objMotionSegment">The <see cref="MotionSegment"/> object to be added </param>
		/// <param name="intIndex">The index at which the <see cref="MotionSegment"/> 
		/// object should be added </param>
		public override void addSegment(MotionSegment objMotionSegment, int intIndex)
		{
			MotionGroup objSegGrp = new MotionGroup();
			// Only the pointer is set here. The index range and class name keep whatever
			// MotionGroup's constructor gives them.
			objSegGrp.objGroupPointer = objMotionSegment;
			addGroup(objSegGrp,intIndex);
		}

		/// <summary>
		/// This methos is used to Add MotionGroup in the Index specified by the intIndex 
		/// in the AdvancedMotionProfile group
		/// </summary>
		/// <param name="objMotionGroup">The <see cref="MotionGroup"/> object to be added</param>
		/// <param name="intIndex">The intde at which the <see cref="MotionGroup"/> object 
		/// should be added</param>
		public virtual void addGroup(MotionGroup objMotionGroup,int intIndex)
		{
			if (objMotionGroup == null)
			{
				throw new DataException("The Motion Group object does not exist.Cannot add the Group to the Profile.");
			}
			if (intIndex <= 0)
			{
				throw new DataException("The Group no: should be a number greater than 0.");
			}
			// Count + 1 is allowed so a group can be appended at the end.
			if (intIndex > m_vectGroupCollection.Count + 1)
			{
				throw new DataException("The Group number is not a valid one.");
			}
			if (intIndex > 999)
			{
				throw new DataException("The Motion Group No: cannot exceed 999.");
			}

			// The group is inserted only when no validator is returned. Otherwise the call returns
			// without adding anything.
			if (getMotionProfileValidator() == null)
			{
				// this.Count is the segment total, not the group total, so this bound differs from
				// the group check above.
				if ((intIndex <= this.Count + 1) && (intIndex > 0))
				{
					// Insert shifts later groups up by one, but their stored segment ranges are
					// not changed here.
					m_vectGroupCollection.Insert(intIndex-1, objMotionGroup);
				}
				else
				{
					throw new DataException("The Group no: is not valid");
				}
			}
		}

		/// <summary>
		/// This method is used to delete a particular group
		/// </summary> 
		/// <param name="intIndex">Index of the object to be deleted</param>
		public virtual void deleteGroup(int intIndex)
		{
			throw new DataException("Method is not implemented.");
		}

		/// <summary>
		/// this method is used to replace a Group in the Index specified by the intIndex 
		/// in the AdvancedMotionProfile group
		/// </summary>
		/// <param name="objMotionGroup">The <see cref="MotionGroup"/> object to be replaced</param>
		/// <param name="intIndex">The index at which the <see cref="MotionGroup"/> object
		/// should be replaced</param>
		public virtual void replaceGroup(MotionGroup objMotionGroup, int intIndex)
		{
			throw new sellaro.exception.DataException("Method is not implemented.");
		}

		/// <summary>
		/// This method is used to Insert a profile at a particular index
		/// </summary>
		/// <param name="objMotionProfile">The <see cref="MotionProfile"/> 
		/// object </param>
		/// <param name="intIndex">The index at which the object should be added </param>
		/// <exception cref="DataException"></exception>
		public override void insertProfile(sellaro.motionprofile.MotionProfile objMotionProfile,int intIndex)
		{
			throw new DataException("Method is not implemented.");
		}

		/// <summary>
		/// This method is used to repeat a profile at a particular index
		/// </summary>
		/// <param name="intIndex">The index of the profile to repeat </param>
		/// <exception cref="DataException"></exception>
		public override void repeatProfile(int intIndex)
		{
			throw new DataException("Method is not implemented.");
		}

		/// <summary>
		/// This method is used to set the Units inside the motion profile
		/// </summary>
		public override void setUnit( int intUnitID , string strMotionParamConst)
		{
			throw new DataException("Method is not implemented.");
		}

		/// <summary>
		/// this method is used to set the motionprofileValidator
		/// </summary>
		public override void setMotionProfileValidator(MotionProfileValidator objMotionProfileValidator)
		{
			throw new DataException("Method is not implemented.");
		}

		/// <summary>
		/// this method is used to unload the list of Motion profiles 
		/// from the Vector & Validator
		/// </summary>
		public override void unLoad()
		{
			throw new DataException("Method is not implemented.");
		}

		/// <summary>
		/// Sets the master velocity 
		/// </summary> 
		public virtual void setMasterVelocity(string mVel,string mVelUnitID,string mVelEntityID)
		{
			// Parsing uses the current culture. If a later Parse throws, the fields already
			// assigned keep their new values.
			m_MasterVel =   (float) float.Parse(mVel);
			m_MasterVelUnitID = int.Parse(mVelUnitID);
			m_MasterVelEntityID = int.Parse(mVelEntityID);
		}
	}
}
