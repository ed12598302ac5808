namespace sellaro.motionprofile
{
	
	using System;
	using System.Collections;
	using DataException = sellaro.exception.DataException;
	
	
	/// <summary> A MotionProfile is a motion path that can be used to move an object.
	/// A motion path is broken down into portions called Motion Segments. MotionProfile
	/// class is the class that stores and operates on various MotionSegments that
	/// are necessary to constitute a Profile.Every Motion Segment in a Profile belongs
	/// to a subclass of Segment depending on the type of Segment.MotionProfile is
	/// a generic class which is used irrespective of the type of Segment being used.
	/// Hence the segmentType becomes a crucial information.Also a Profile has a
	/// ProfileType that specifies the type of Profile which can have two values -
	/// LINEARPROFILE or ROTARYPROFILE.
	/// 
	/// Any UI component that uses the MotionProfile must first set the ProfileType
	/// prior to performing any operations on the MotionSegments that constitute the
	/// Profile.The ProfileType is a String defined as a constant within MotionProfile and
	/// can have the following values -
	/// 
	/// LINEARPROFILE
	/// ROTARYPROFILE
	/// </summary>
	/// <seealso cref="Segment">
	/// </seealso>
	public class MotionProfile
	{
		/// <summary>static string constants for ProfileType are defined them **</summary>
		protected internal static string m_strProfileType = "";
		/// <summary>LINEAR_PROFILE will be used by all Segments of type Linear **</summary>
		public const string LINEARPROFILE = "LINEARPROFILE";
		/// <summary>ROTARY_PROFILE will be used by all Segments of type Rotational **</summary>
		public const string ROTARYPROFILE = "ROTARYPROFILE";
		
		/// <summary>the no: of segments in an object of Profile **</summary>
		private int m_intSegmentCount;
		/// <summary>the UnitID for velocity for an object of Motion Profile **</summary>
		private int m_intInitialVelocityUnitID;
		/// <summary>the unitID for final velocity for an object of Motion Profile **</summary>
		private int m_intFinalVelocityUnitID;
		/// <summary>the UnitID for the Time for an object of Motion Profile **</summary>
		private int m_intTimeUnitID;
		/// <summary>the UnitID for displacement for an object of Motion Profile **</summary>
		private int m_intDisplacementUnitID;
		/// <summary>the UnitID for accleration for an object of Motion profile **</summary>
		private int m_intAccelerationUnitID;
		/// <summary>the object of validator that will be used to perform certain operation
		/// eg add,delete,replace,insert a particular Motion Segment and Profile **</summary>
		internal MotionProfileValidator m_objMotionProfileValidator;
		/// <summary>the vector that contains the set of Motion Segments that equal a Profile **</summary>
		internal System.Collections.ArrayList m_vectProfile;


        public virtual int Count
		{
			// The field is refreshed on every read so that it tracks list changes made by
			// validators as well as by this class.
			get 
			{
				m_intSegmentCount = m_vectProfile.Count;
				return m_intSegmentCount;
			}
			
		}
		/// <returns> String
		/// 
		/// </returns>
		/// <summary> This method is used to set the ProfileType.A Profile type is needed to newly
		/// create an object of Profile which will finally be used by a UI component</summary>
        public virtual string ProfileType
		{
			get 
			{
				return m_strProfileType;
			}
			
			set 
			{
				m_strProfileType = value;
				return ;
			}
			
		}
		/// <returns> True if valid False if not
		/// @
		/// </returns>
        public virtual bool Valid
		{
			// Valid means there is at least one segment and the last one ends at rest. The &&
			// stops getSegment from running on an empty profile, where it would throw.
			get
			{
				bool blnResult = false;
				
				blnResult = Count > 0;
				
				// Segment numbers are 1-based, so getSegment(Count) returns the last segment.
				blnResult = blnResult && (getSegment(Count).getSIValue("FINAL_VELOCITY") == 0);
				return blnResult;
			}
		}
		
		public MotionProfile()
		{
            // The list is wrapped so that each single call is synchronized; a sequence of calls
            // such as a check followed by an insert is still not atomic.
            m_vectProfile = ArrayList.Synchronized(new ArrayList(10));
			m_intSegmentCount = 0;
			m_objMotionProfileValidator = null;
		}
		
		
		/// <summary> This method will return the Segment that exists at the index subscript of the
		/// vector after validating the existence of the object and verifying
		/// if the intIndex value is a valid one.
		/// 
		/// </summary>
		/// <param name="MotionProfile">Returns the existing Segment from the vector at the specified subscript.
		/// </param>
		public virtual MotionSegment getSegment(int intIndex)
		{
			MotionSegment objSegment = null;
			if (intIndex > m_vectProfile.Count || intIndex < 0)
			{
				throw new DataException("The segment number is not a valid one.");
			}
			
			if (intIndex == 0)
			{
				throw new DataException("The No: of the segment should not be zero.");
			}
			
			objSegment = (MotionSegment) m_vectProfile[intIndex - 1];
			return objSegment;
		}
		
		/// <summary> This method has to be used prior to any UI component re-calculates Profile in the
		/// memory.This method takes the following as its parameters.
		/// 
		/// a)a valid Segment object
		/// b)Position where the object is to be inserted.
		/// 
		/// This method will perform specific operations after validating the existence of the
		/// Valdiator object and then proceed to add the segment object in the
		/// vector at the specified location if the location has a valid value</summary>
		/// <param name="MotionProfile">Result = void
		/// </param>
		public virtual void  addSegment(MotionSegment objMotionSegment, int intIndex)
		{
			if (objMotionSegment == null)
			{
				throw new DataException("The Motion Segment object does not exist.Cannot add the Segment to the Profile.");
			}
			
			// The segment number must be between 1 and Count+1, where Count+1 means append, and it
			// may not exceed 999. For example, with 3 segments the numbers 1 to 4 are accepted.
			if (intIndex <= 0)
			{
				throw new DataException("The segment no: should be a number greater than 0.");
			}
			
			if (intIndex > m_vectProfile.Count + 1)
			{
				throw new DataException("The Segment number is not a valid one.");
			}
			
			if (intIndex > 999)
			{
				throw new DataException("The Motion Segment No: cannot exceed 999.");
			}
			
			// When no validator is set, the segment is inserted directly. When a validator is set,
			// this class does not insert anything; the validator's after-hook is expected to
			// change the list, and a false before-hook throws with the validator's LastMessage.
			if (getMotionProfileValidator() == null)
			{
				// add it anyway you want,if valdiator is not set
				//otherwise add it the way your validator wants to
				
				if (intIndex > Count + 1 || intIndex <= 0)
				{
					throw new DataException("The Segment no: is not valid");
				}
				// Insert shifts the existing segment at that position and all later ones back by
				// one.
				m_vectProfile.Insert(intIndex - 1, objMotionSegment);
			}
			else
			{
				//Call member functions only on the support of MotionProfileValidator interface
				//to check for the correctness and perform logging activities.
				
				if (getMotionProfileValidator().beforeAddSegment(objMotionSegment, intIndex, this) == true)
				{
					getMotionProfileValidator().afterAddSegment(objMotionSegment, intIndex, this);
				}
				else
				{
					//throw the exception with a useful user message taken from the validator class.
					throw new DataException(getMotionProfileValidator().LastMessage);
				}
			}
			return ;
		}
		
		/// <summary> This method has to be used prior to any UI component re-calculates Profile in the memory.
		/// This method takes a the following as its parameters.
		/// 
		/// a)Valid ID of the Segment that has to be deleted.
		/// 
		/// This method will perform specific operations after validating the existence of the Valdiator
		/// object and then proceed to delete the segment object in the vector at the specified
		/// location if the location has a valid value.</summary>
		/// <param name="MotionProfile">Result = void
		/// @
		/// </param>
		public virtual void  deleteSegment(int intIndex)
		{
			// The number must name an existing segment, so Count+1 is rejected here, unlike in
			// addSegment.
			if (intIndex > m_vectProfile.Count || intIndex <= 0)
			{
				throw new DataException("The segment no: is not a valid one.");
			}
			
			if (getMotionProfileValidator() == null)
			{
				// delete it anyway you want,if valdiator is not set
				//otherwise delete it the way your validator wants to
				
				if (intIndex > Count || intIndex <= 0)
				{
					throw new DataException("The Segment no: is not valid");
				}
				m_vectProfile.RemoveAt(intIndex - 1);
			}
			else
			{
				//Call member functions only on the support of MotionProfileValidator interface
				//to check for the correctness and perform logging activities.
				
				if (getMotionProfileValidator().beforeDeleteSegment(intIndex, this) == true)
				{
					getMotionProfileValidator().afterDeleteSegment(intIndex, this);
				}
				else
				{
					//throw the exception with a useful user message taken from the validator class.
					throw new DataException(getMotionProfileValidator().LastMessage);
				}
			}
			return ;
		}
		
		/// <summary> This method has to be used prior to any UI component re-calculates Profile in the memory.
		/// This method takes a the following as its parameters.
		/// 
		/// a)a valid Segment object
		/// b)Position where the object is to be replaced at.
		/// 
		/// This method will perform specific operations after validating the existence of the Valdiator
		/// object and then proceed to replace the old segment object in the vector at the specified
		/// location if the location has a valid value.</summary>
		/// <param name="MotionProfile">Result = void
		/// @
		/// </param>
		public virtual void  replaceSegment(MotionSegment objMotionSegment, int intIndex)
		{
			if (intIndex > m_vectProfile.Count || intIndex <= 0)
			{
				throw new DataException("The segment no: is not a valid one.");
			}
			
			if (objMotionSegment == null)
			{
				throw new DataException("The Motion Segment object does not exist.Cannot replace Segment in the Profile");
			}
			
			if (getMotionProfileValidator() == null)
			{
				// replace it anyway you want,if valdiator is not set
				//otherwise replace it the way your validator wants to
				if (intIndex > Count || intIndex <= 0)
				{
					throw new DataException("The Segment no: is not valid");
				}
				// Replacement keeps the count and the order of all other segments.
				m_vectProfile[intIndex - 1] = objMotionSegment;
			}
			else
			{
				//Call member functions only on the support of MotionProfileValidator interface
				//to check for the correctness and perform logging activities.
				
				if (getMotionProfileValidator().beforeReplaceSegment(objMotionSegment, intIndex, this) == true)
				{
					getMotionProfileValidator().afterReplaceSegment(objMotionSegment, intIndex, this);
				}
				else
				{
					//throw the exception with a useful user message taken from the validator class.
					throw new DataException(getMotionProfileValidator().LastMessage);
				}
			}
			return ;
		}
		
		/// <summary> This method has to be used prior to any UI component re-calculates Profile in the
		/// memory.This method takes the following as its parameters.
		/// 
		/// a)a valid Segment object
		/// b)Position where the Profile has to be inserted at.
		/// 
		/// This method will perform specific operations after validating the existence of the
		/// Valdiator object and then proceed to insert the old profile object in the vector
		/// at the specified location if the location has a valid value</summary>
		/// <param name="MotionProfile">Result = void
		/// @
		/// </param>
		public virtual void  insertProfile(MotionProfile objMotionProfile, int intIndex)
		{
			// The position must be an existing segment, so a profile cannot be appended after the
			// last segment this way.
			if (intIndex > m_vectProfile.Count || intIndex <= 0)
			{
				throw new DataException("The segment no: is not a valid one.");
			}
			
			if (objMotionProfile == null)
			{
				throw new DataException("The Motion Segment object does not exist.Cannot Insert segment in the Profile.");
			}
			
			if (getMotionProfileValidator() == null)
			{
				// insert it anyway you want,if valdiator is not set
				//otherwise insert it the way your validator wants to
				if (intIndex > Count || intIndex <= 0)
				{
					throw new DataException("The Segment no: is not valid");
				}
				// Each insert moves intIndex forward so the source segments keep their order. For
				// example, inserting A and B at position 2 gives S1, A, B, S2. The segment objects
				// are shared with the source profile, not copied, and no 999 limit is checked.
				System.Collections.ArrayList vectSource = new ArrayList(objMotionProfile.m_vectProfile);
				for (int i = 1; i <= vectSource.Count; i++)
				{
					m_vectProfile.Insert(intIndex - 1, vectSource[i - 1]);
					intIndex++;
				}
			}
			else
			{
				//Call member functions only on the support of MotionProfileValidator interface
				//to check for the correctness and perform logging activities.
				
				if (getMotionProfileValidator().beforeAddProfile(objMotionProfile, intIndex, this) == true)
				{
					getMotionProfileValidator().afterAddProfile(objMotionProfile, intIndex, this);
				}
				else
				{
					//throw the exception with a useful user message taken from the validator class.
					throw new DataException(getMotionProfileValidator().LastMessage);
				}
			}
			return ;
		}
		
		/// <summary> This method has to be used prior to any UI component re-calculates Profile in the memory.
		/// This method takes a the following as its parameters.
		/// 
		/// a)a valid Segment object
		/// b)Position where the Profile has to be inserted at.
		/// 
		/// This method will perform specific operations after validating the existence of the Valdiator
		/// object and then proceed to insert the old profile object in the vector at the specified
		/// location if the location has a valid value</summary>
		/// <param name="MotionProfile">Result = void
		/// @
		/// </param>
		public virtual void  repeatProfile(int intIndex)
		{
			int intCount = 0;
			int intMaximum = 0;
			
			if (intIndex < 0)
			{
				throw new DataException("The no: of times the Profile has to be repeated has to be a positive number.");
			}
			
			// The total is the current count times the repeat count plus one. For example, 10
			// segments repeated twice gives 30.
			intCount = m_vectProfile.Count * (intIndex + 1);
			// This value only feeds the error message; a repeat count of 0 reports 999.
			intMaximum = intIndex == 0 ? 999 : 999 / intIndex;
			
			// This method only checks the limit and does not add any segments.
			if (intCount > 999)
			{
				throw new DataException("The number of segments exceeds 999." + "Enter a number less than or equal to " + System.Convert.ToString(System.Convert.ToString(intMaximum)));
			}
		}
		
		/// <summary> This method sets the UnitID of a physical quantity as defined by
		/// the MotionSegmentConstants for the entire profile.Once a Profile is
		/// set with a particular unit,the UnitConversionUtil class can be used to
		/// convert the unit for the entire profile if the Profile has already been
		/// set to a UnitID.</summary>
		/// <param name="strMotionParamConst">can any valid parameter name for MotionProfile</param>
		/// <param name="intUnitID">the UnitID of the physical quantity.
		/// </param>
		public virtual void  setUnit(int intUnitID, System.String strMotionParamConst)
		{
			// Parameter names must match exactly, for example "FINALVELOCITY". Any other name maps
			// to 0 and falls through to the default case, unless a MotionSegmentConstants member
			// also equals 0.
			switch (parameterType(strMotionParamConst))
			{
				
				case (int) MotionSegmentConstants.initialVelocity: 
					m_intInitialVelocityUnitID = intUnitID;
					break;
				
				case (int) MotionSegmentConstants.finalVelocity: 
					m_intFinalVelocityUnitID = intUnitID;
					break;
				
				case (int) MotionSegmentConstants.time: 
					m_intTimeUnitID = intUnitID;
					break;
				
				case (int) MotionSegmentConstants.displacement: 
					m_intDisplacementUnitID = intUnitID;
					break;
				
				case (int) MotionSegmentConstants.acceleration: 
					m_intAccelerationUnitID = intUnitID;
					break;
				
				default: 
					
					throw new DataException("Invalid Parameter");
				
			}
		}
		
		/// <summary> This method is used to deactive the existing profile units.</summary>
		/// <param name="MotionProfile">Result = void
		/// </param>
		public virtual void  deactivateProfileUnits()
		{
		}
		
		/// <summary> This method is used to set the Profile validator which the component has
		/// to set.The no: of profile Validators could be many eg. FreeProfileValidator,
		/// JerkProfileValidator etc but the user has only a choice of setting one
		/// at a time.</summary>
		/// <param name="MotionProfile">Result = void
		/// </param>
		public virtual void  setMotionProfileValidator(MotionProfileValidator objMotionProfileValidator)
		{
			if (objMotionProfileValidator == null)
			{
				throw new DataException("The Profile Validator object does not exist");
			}
			// A null validator is rejected, so once a validator is set it cannot be cleared
			// through this method.
			m_objMotionProfileValidator = objMotionProfileValidator;
		}
		
		/// <summary> This method is used to return the existing Profile Validator object
		/// that has already been set.</summary>
		/// <param name="MotionProfile">Result = MotionProfileValidator
		/// </param>
		public virtual MotionProfileValidator getMotionProfileValidator()
		{
			return m_objMotionProfileValidator;
		}
		
		/// <summary> This method is invoked to make the component release all resources held by it.</summary>
		/// <param name="void">Result = void
		/// </param>
		public virtual void  unLoad()
		{
			// After this call, any segment operation or Count throws NullReferenceException.
			m_vectProfile = null;
			m_objMotionProfileValidator = null;
		}
		
		/// <summary> This method sets the ProfileType.
		/// The ProfileType can either be LINEARPROFILE or ROTARYPROFILE</summary>
		public virtual void  setProfileType(System.String strProfile)
		{
			m_strProfileType = strProfile;
		}
		
		public System.String getProfileType()
		{
			return m_strProfileType;
		}
		
		/// <summary> This method checks the unit which has to be setUnit(U.S.Cust)</summary>
		/// <returns> int,int returns if no: as which unit has to be set for the param.
		/// @
		/// </returns>
		private int parameterType(System.String param)
		{
			int param_int = 0;
			
			// On .NET strings, == compares values, so this is an exact, case-sensitive match.
			if (param == "INITIALVELOCITY")
			{
				param_int = (int) MotionSegmentConstants.initialVelocity;
			}
			else if (param == "FINALVELOCITY")
			{
				param_int = (int) MotionSegmentConstants.finalVelocity;
			}
			else if (param == "TIME")
			{
				param_int = (int) MotionSegmentConstants.time;
			}
			else if (param == "DISPLACEMENT")
			{
				param_int = (int) MotionSegmentConstants.displacement;
			}
			else if (param == "ACCELERATION")
			{
				param_int = (int) MotionSegmentConstants.acceleration;
			}
			
			return param_int;
		}
    }
}
